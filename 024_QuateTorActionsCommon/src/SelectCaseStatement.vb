Imports System.ComponentModel
Imports QuateTor.Interfaces

''' <summary>
''' Aktion: Case - branch of SelectCase. Reads the parent's "type|0|value" from RunInfo, compares
''' it with its own value by the comparison operator and runs its sub-steps on a match.
''' </summary>
<ActionAttribute("{C73B22D2-BCC7-4BEC-B0E9-B629CE5DC7BE}", Name:="Case", Title:=NameOf(My.Resources.Language.SelectCase_Statement_Titel), Description:=NameOf(My.Resources.Language.Statement_Description2), Category:=NameOf(My.Resources.Language.Global_Category_Commands), Position:=4, AllowSubAction:=True)>
Public Class SelectCaseStatement
    Implements IAction

    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_Input), 1)>
    <DisplayName(NameOf(My.Resources.Language.IfThenElse_ComparisonOperator_DisplayName))>
    <Description(NameOf(My.Resources.Language.Statement_ComparisonOperator_Discription))>
    <DefaultValue("=")>
    <PropertyOrder(1)>
    <List(False, False, "=", ">", ">=", "<", "<=", "<>", "Like")>
    Public Property Vergleichsoperator As String = "="

    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_Input), 1)>
    <DisplayName(NameOf(My.Resources.Language.Statement_Value_DisplayName))>
    <Description(NameOf(My.Resources.Language.Statement_Value_Description2))>
    <PropertyOrder(2)>
    <Variable()>
    Public Property Wert As String = ""

    ''' <summary>
    ''' Each step below can throw: a missing part, a failed conversion or an unknown type letter.
    ''' The Catch turns any of these into one ApplicationException that names the resolved Case
    ''' value.
    ''' </summary>
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Dim value As String = context.Variable.Resolve(Wert)
        ' The trailing & "" turns a missing RunInfo entry into an empty string, which then fails
        ' at the type check. The count 3 keeps every further "|" in the value, so "s|0|a|b" gives
        ' parts(2) = "a|b".
        Dim parts() As String = CStr(context.RunInfo(options.Parent) & "").Split({"|"c}, 3)
        Dim test As Boolean
        Try
            Dim v1, v2 As Object
            Select Case parts(0)
                Case "d"
                    v1 = CDbl(parts(2)) : v2 = CDbl(value)
                Case "b"
                    v1 = CBool(parts(2))
                    ' Yes and no words match in English and German, ignoring case. Any other text
                    ' goes through CBool.
                    Select Case value.ToLower()
                        Case "false", "falsch", "nein", "no" : v2 = False
                        Case "true", "wahr", "ja", "yes" : v2 = True
                        Case Else : v2 = CBool(value)
                    End Select
                Case "s"
                    v1 = parts(2) : v2 = value
                Case Else
                    Throw New InvalidCastException()
            End Select
            ' v1 and v2 are Object, so the operators are late bound. Under "d", 10 > 9 is True;
            ' under "s", "10" > "9" is False. An operator not listed here leaves test False.
            Select Case Vergleichsoperator
                Case "=" : test = (v1 = v2)
                Case "<>" : test = (v1 <> v2)
                Case ">" : test = (v1 > v2)
                Case "<" : test = (v1 < v2)
                Case "<=" : test = (v1 <= v2)
                Case ">=" : test = (v1 >= v2)
                ' Both sides are lowercased, so the Case value is a pattern that ignores case.
                Case "Like" : test = (CStr(v1).ToLower() Like CStr(v2).ToLower())
            End Select
        Catch ex As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.SelectCase_Msg_Comparedfailed, value))
        End Try

        ' This line is reached only after parts(2) was read, so parts.Last() is the parent's
        ' value.
        context.Log(IRunContext.LogLevel.Info, String.Format("{0}: {1} {2} {3} := {4}", My.Resources.Language.SelectCase_Statement_Titel, parts.Last(), Vergleichsoperator, value, test))
        If test Then options.SubJob.Run()
    End Sub
End Class
