' Runs its sub-job only when the resolved value equals the result recorded for the parent action,
' logging the comparison either way. Run reads the parent's result from RunInfo, turns a Boolean
' into the same localized True/False texts the property's list offers, and compares strings.
Imports System.ComponentModel
Imports QuateTor.Interfaces

<ActionAttribute("{07A683C1-B731-46D2-8CA8-80947FCADED6}", Name:="Statement", Title:="Statement_Title", Description:="Statement_Description", Category:="Global_Category_Commands", Position:=4, AllowSubAction:=True)>
<Obsolete("Nicht sichtbar, aber aktiv")>
Public Class Statement
    Implements IAction

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Statement_Value_DisplayName")>
    <Description("Statement_Value_Description")>
    <PropertyOrder(0)>
    <List(True, True, "Statement_True_DisplayName", "Statement_False_DisplayName", "")>
    Public Property Wert As String = ""

    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run
        Dim value As String = context.Variable.Resolve(Wert)
        Dim runwert As String

        ' Cases are tested in order and the first true one wins: Nothing becomes an empty string,
        ' a Boolean its localized display name, anything else is converted to String.
        Select Case True
            Case context.RunInfo(options.Parent) Is Nothing : runwert = String.Empty
            Case TypeOf context.RunInfo(options.Parent) Is Boolean : runwert = If(context.RunInfo(options.Parent) = True, My.Resources.Language.Statement_True_DisplayName, My.Resources.Language.Statement_False_DisplayName)
            Case Else : runwert = context.RunInfo(options.Parent)
        End Select

        If value Is Nothing Then value = String.Empty
        If runwert Is Nothing Then value = String.Empty

        ' On a match, for example a chosen True text against a parent result of True,
        ' options.SubJob.Run executes the nested actions; otherwise only the mismatch is logged.
        If value = runwert Then
            context.Log(IRunContext.LogLevel.Info, String.Format("{0}: {1} = {2} ", My.Resources.Language.Statement_Title, value, runwert))
            options.SubJob.Run()
        Else
            context.Log(IRunContext.LogLevel.Info, String.Format("{0}: {1} <> {2} ", My.Resources.Language.Statement_Title, value, runwert))
        End If
    End Sub
End Class
