Imports QuateTor.Interfaces

Namespace QuateTor
    Public Class DummyAction
        Implements IAction

        Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

        End Sub
    End Class
End Namespace
