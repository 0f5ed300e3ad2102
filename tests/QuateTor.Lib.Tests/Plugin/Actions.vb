Imports QuateTor.Interfaces

''' <summary>Sets the variable Name to Value with its variables resolved.</summary>
<Action("{0E5D1C2A-7B11-4C55-9A57-3C1D2E4F5A01}", Name:="SetText", Title:="SetText_Title", Category:="<3>Test\Values")>
Public Class SetText
    Implements IAction
    ''' <summary>
    ''' Name is passed to Set exactly as written, e.g. "%A%", while only Value is resolved.
    ''' Variable(True) marks a property that holds just a variable name; such properties get their %
    ''' signs restored on version-4 files.
    ''' </summary>
    <Variable(True)> Public Property Name As String = ""
    <Variable> Public Property Value As String = ""
    ''' <summary>
    ''' A password property; the round-trip test checks that it is saved and loaded back.
    ''' </summary>
    <ComponentModel.PasswordPropertyText(True)> Public Property Secret As String = ""
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        context.Variable.Set(Name, context.Variable.Resolve(Value))
    End Sub
End Class

''' <summary>Fails with Message.</summary>
<Action("{0E5D1C2A-7B11-4C55-9A57-3C1D2E4F5A02}", Name:="Fail", Title:="Fail_Title", Category:="<3>Test")>
Public Class Fail
    Implements IAction
    <Variable> Public Property Message As String = ""
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        ' The resolved text becomes the step's message and the job's error, e.g. "bad %A%" becomes
        ' "bad T1!".
        Throw New ApplicationException(context.Variable.Resolve(Message))
    End Sub
End Class

''' <summary>Sleeps Milliseconds.</summary>
<Action("{0E5D1C2A-7B11-4C55-9A57-3C1D2E4F5A03}", Name:="Wait", Title:="Wait", Category:="<3>Test", UseTimeout:=True)>
Public Class Wait
    Implements IAction
    ''' <summary>
    ''' No Variable attribute, so this is read as a plain Integer.
    ''' </summary>
    Public Property Milliseconds As Integer
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        ' A blocking sleep. UseTimeout:=True on the class lets a step's UseTimeout flag cut this
        ' short after GlobalTimeout.
        Threading.Thread.Sleep(Milliseconds)
    End Sub
End Class
