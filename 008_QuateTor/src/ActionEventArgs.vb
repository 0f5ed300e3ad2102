Namespace QuateTor
''' <summary>
''' Carries the item that is currently being run.
''' </summary>
Public Class ActionEventArgs
    Inherits EventArgs

    Public Sub New(actionItem As ActionItem)
        Me.ActionItem = actionItem
    End Sub

    ''' <summary>
    ''' Die aktuelle Aktion
    ''' </summary>
    Public ReadOnly ActionItem As ActionItem
End Class

Public Class CompletedEventArgs
    Inherits EventArgs


    Public Sub New(cancelled As Boolean, [error] As Exception)
        Me.Error = [error]
        Me.Cancelled = cancelled
    End Sub

    ''' <summary>
    ''' Gibt an, ob der Ausführung des Jobs abgebrochen wurde
    ''' </summary>
    Public ReadOnly Cancelled As Boolean

    ''' <summary>
    ''' Fehler der beim Ausführen des Jobs aufgetreten ist
    ''' </summary>
    Public ReadOnly [Error] As Exception
End Class

Public Class JobListEventArgs
    Inherits EventArgs


    Public Sub New(variablesUser As Generic.Dictionary(Of String, Object))
        Me.VariablesUser = variablesUser
    End Sub

    ''' <summary>
    ''' The caller's dictionary itself is passed in, so handlers that change it change the caller's
    ''' variables.
    ''' </summary>
    Public VariablesUser As Generic.Dictionary(Of String, Object)
End Class

Public Class ProgressChangedEventArgs
    Inherits EventArgs


    ''' <summary>
    ''' The percentage is stored as given. Nothing here limits it to 0 to 100.
    ''' </summary>
    Public Sub New(progressPercentage As Integer, tag As Object)
        Me.ProgressPercentage = progressPercentage
        Me.Tag = tag
    End Sub

    Public ReadOnly ProgressPercentage As Integer
    Public Tag As Object
End Class
End Namespace
