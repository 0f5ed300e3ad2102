' Always fails the running flow with an ApplicationException whose message is the resolved Message
' text.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports QuateTor.Interfaces.ActionAttribute
Imports QuateTor.Interfaces.PropertyOrderAttribute
Imports QuateTor.Interfaces.VariableAttribute

''' <summary>
''' Wenn dieser Action läuft wird ein Fehler in QuateTor ausgelöst. Der Name dk_abortOnError.
''' </summary>
<Action("{76B06198-314F-4D6A-AA22-057EBDE72ADE}", Name:="ThrowError", Title:="ThrowError_Title", Description:="ThrowError_Description", Category:="Global_Category_Message", Position:=3, AllowSubAction:=False)>
Public Class ThrowError
    Implements IAction


    <CategoryOrder("Global_Category_Input", 1)> <DisplayName("ThrowError_Message_DisplayName")> <Description("ThrowError_Message_Description")>
    <PropertyOrder(1), Variable(False), Required()>
    Public Property Message() As String = ""


    Public Sub Run(context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run

        ' Variables in Message are resolved first, so the error text can carry run values. No
        ' other work happens in Run.
        Throw New ApplicationException(context.Variable.Resolve(Me.Message))

    End Sub
End Class
