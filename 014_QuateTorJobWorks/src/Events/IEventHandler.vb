Namespace Events

    ''' <summary>A handler that forwards a host object's events to the event hub until it is detached.</summary>
    Public Interface IEventHandler
        Sub DetachEvents()
    End Interface

    Public Interface IEventHandler(Of T)
        Inherits IEventHandler
        Sub AttachEvents()
    End Interface

End Namespace
