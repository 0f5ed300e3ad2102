Imports QuateTor.Interfaces
Imports System.ComponentModel

<ActionAttribute("{5077BA17-C750-4C98-A439-96A6A4522602}", Name:="GenerateGUID", Title:="GenerateGUID_Title", Description:="GenerateGUID_Description",
                 Category:="Global_Category_Commands", Position:=12, AllowSubAction:=False)>
Public Class GenerateGUID
    Implements IAction

    ''' <summary>
    ''' Holds the name of the run-time variable that receives the generated text, not the GUID
    ''' itself.
    ''' </summary>
    <CategoryOrder("Global_Category_Output", 1)>
    <PropertyOrder(1)>
    <DisplayName("GenerateGUID_Variable_DisplayName")>
    <Description("GenerateGUID_Variable_Description")>
    <DefaultValue("GenerateGUID_Variable_DefaultValue")>
    <VariableAttribute(True)>
    <Required>
    Public Property Variable As String = My.Resources.Language.GenerateGUID_Variable_DefaultValue

    ''' <summary>
    ''' Each run stores a fresh GUID in the default 36-character hyphenated form, replacing any
    ''' earlier value of that variable.
    ''' </summary>
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Dim guidText = Guid.NewGuid.ToString
        context.Variable.Set(Variable, guidText)
    End Sub
End Class
