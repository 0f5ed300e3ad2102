''' <summary>
''' Carries a single message string to event handlers.
''' </summary>
Public Class MessageEventArgs
    Inherits System.EventArgs


    Friend Sub New(message As String)
        Me.Message = message
    End Sub

    Public Property Message() As String

End Class
