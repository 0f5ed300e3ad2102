''' <summary>
''' Carries the TopMost flag given when a job is started.
''' </summary>
Public Class JobStartEventArgs
    Inherits System.EventArgs


    Friend Sub New(topMost As Boolean)
        Me.TopMost = topMost
    End Sub

    Public Property TopMost() As Boolean

End Class
