' Reads a Windows environment variable and stores its expanded value in the run context, under the
' variable name given by Variable. Run first checks that both properties are filled. It then
' brings the name into the %NAME% form and expands it with Environment.ExpandEnvironmentVariables.
' A result that comes back unchanged is treated as an unknown variable. Each failure is raised as
' an ApplicationException with a localised message that quotes the name as the user entered it.
Imports System.ComponentModel
Imports QuateTor.Interfaces
<ActionAttribute("{B3EB062A-59A7-4CBF-B578-E77A4169D7A2}", Name:="EnvironmentVariable", Title:=NameOf(My.Resources.Language.EnvironmentVariable_Title), Description:=NameOf(My.Resources.Language.EnvironmentVariable_Description), Category:=NameOf(My.Resources.Language.Global_Category_Commands), Position:=11, AllowSubAction:=False, UseTimeout:=False)>
Public Class EnvironmentVariable
    Implements IAction
    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_Input), 1)>
    <DisplayName(NameOf(My.Resources.Language.EnvironmentVariable_EnvironmentVariable_DisplayName))>
    <Description(NameOf(My.Resources.Language.EnvironmentVariable_EnvironmentVariable_Description))>
    <PropertyOrder(0)>
    <Required()>
    <List(True, False, {"%APPDATA%", "%PROGRAMDATA%", "%PROGRAMFILES%", "%PROGRAMFILES(x86)%", "%COMMONPROGRAMFILES%", "%COMMONPROGRAMFILES(x86)%", "%COMPUTERNAME%", "%HOMEDRIVE%", "%HOMEPATH%", "%LOCALAPPDATA%", "%LOGONSERVER%", "%PUBLIC%", "%SystemDrive%", "%SystemRoot%", "%TEMP%", "%USERNAME%", "%USERDOMAIN%", "%USERPROFILE%", "%WINDIR%"})>
    Public Property EnvironmentVariable As String = "%TEMP%"

    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_Output), 2)>
    <DisplayName(NameOf(My.Resources.Language.EnvironmentVariable_Variable_DisplayName))>
    <Description(NameOf(My.Resources.Language.EnvironmentVariable_Variable_Description))>
    <PropertyOrder(0)>
    <Variable(True)>
    <Required()>
    Public Property Variable As String = "%Variable%"

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        ' Alle benötigten Variablen erst einmal auslesen und prüfen ob diese angegeben sind.
        If String.IsNullOrEmpty(Variable) Then
            Throw New ApplicationException(My.Resources.Language.EnvironmentVariable_Msg_NoVariable)
        End If
        If String.IsNullOrEmpty(EnvironmentVariable) Then
            Throw New ApplicationException(My.Resources.Language.EnvironmentVariable_Msg_NoEnvironmentVariable)
        End If

        Dim envVarPath As String = EnvironmentVariable
        Dim envVarValue As String

        ' Wenn es eine Umgebungsvariable ist, dann korrektes Format sicherstellen
        If envVarPath.StartsWith("%") OrElse envVarPath.EndsWith("%") Then
            ' Names that start or end with a percent sign are passed on as written, but more than
            ' two signs fail. For example, "%A%%B%" has four and is rejected. A one-sided "%TEMP"
            ' passes here, is left unchanged by expansion and then fails at the unchanged-result
            ' check.
            If envVarPath.Where(Function(c) c = "%").Count > 2 Then
                Throw New ApplicationException(String.Format(My.Resources.Language.EnvironmentVariable_Msg_InvalidEnvironmentVariable, EnvironmentVariable))
            End If
        Else
            ' A bare name must contain no percent sign at all, so "TE%MP" is rejected while "TEMP"
            ' is wrapped below into "%TEMP%".
            If InStr(envVarPath, "%") > 0 Then
                Throw New ApplicationException(String.Format(My.Resources.Language.EnvironmentVariable_Msg_InvalidEnvironmentVariable, EnvironmentVariable))
            End If
            envVarPath = $"%{envVarPath}%"
        End If

        ' Wert aus Umgebungsvariable abrufen
        envVarValue = Environment.ExpandEnvironmentVariables(envVarPath)

        ' Wenn die Umgebungsvariable nicht expandiert wurde, ist es keine gültige Umgebungsvariable
        If envVarPath.Equals(envVarValue) Then
            ' ExpandEnvironmentVariables leaves names it doesn't know untouched, so "%NOPE%" comes
            ' back as "%NOPE%". The equal strings then lead to this exception.
            Throw New ApplicationException(String.Format(My.Resources.Language.EnvironmentVariable_Msg_InvalidEnvironmentVariable, EnvironmentVariable))
        End If

        ' Wert der Umgebungsvariable der Variable zuweisen
        context.Variable.Set(Variable, envVarValue)

    End Sub

End Class
