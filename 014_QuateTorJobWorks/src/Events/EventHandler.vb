' Base for wrappers that relay one object's events. The constructor rejects a null source, stores
' it as Raiser and then calls the subclass's AttachEvents.
Namespace Events
Public MustInherit Class EventHandler(Of TRaiser)
    Implements IEventHandler(Of TRaiser)


    Public MustOverride Sub AttachEvents() Implements IEventHandler(Of TRaiser).AttachEvents

    Public MustOverride Sub DetachEvents() Implements IEventHandler(Of TRaiser).DetachEvents
    Protected Property IsAttached As Boolean = False


    Protected ReadOnly Property Raiser As TRaiser

    Public Sub New(obj As TRaiser)
        If obj Is Nothing Then
            Throw New NullReferenceException
        End If
        _Raiser = obj
        ' This runs inside the base constructor, before any derived field initializers, so
        ' AttachEvents may rely only on Raiser.
        AttachEvents()
    End Sub

End Class
End Namespace
