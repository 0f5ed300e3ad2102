' Stand-in for the maker framework's event hub (SOLROTIA.FrameWork.EventHub): subscribers register
' for a message type and receive every message of that type that is published.
Namespace SOLROTIA.FrameWork.EventHub

    Public Interface ISubscriber(Of T)
        Sub Receive(subject As T)
    End Interface

    Public Class EventHub

        Private ReadOnly _subscribers As New Dictionary(Of Type, List(Of Object))

        Public Sub Subscribe(Of T)(subscriber As ISubscriber(Of T))
            SyncLock _subscribers
                If Not _subscribers.ContainsKey(GetType(T)) Then _subscribers(GetType(T)) = New List(Of Object)
                If Not _subscribers(GetType(T)).Contains(subscriber) Then _subscribers(GetType(T)).Add(subscriber)
            End SyncLock
        End Sub

        Public Sub Unsubscribe(Of T)(subscriber As ISubscriber(Of T))
            SyncLock _subscribers
                If _subscribers.ContainsKey(GetType(T)) Then _subscribers(GetType(T)).Remove(subscriber)
            End SyncLock
        End Sub

        Public Sub Publish(Of T)(subject As T)
            Dim receivers As ISubscriber(Of T)()
            SyncLock _subscribers
                If Not _subscribers.ContainsKey(GetType(T)) Then Return
                receivers = _subscribers(GetType(T)).Cast(Of ISubscriber(Of T)).ToArray()
            End SyncLock
            For Each r In receivers
                r.Receive(subject)
            Next
        End Sub

    End Class

End Namespace
