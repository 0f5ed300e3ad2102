''' <summary>
''' Carries one job file path to event handlers.
''' </summary>
Public Class JobFileEventArgs
    Inherits System.EventArgs


    Friend Sub New(file As String)
        Me.File = file
    End Sub

    Public Property File() As String

End Class
