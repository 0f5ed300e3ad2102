' Relays events of one SolidWorks drawing to the shared hub. Each handler wraps the callback
' arguments in a drawing-specific message whose model is the Raiser, publishes it and returns 0.
' Integer codes are cast to the matching swconst enums without any range check. Within this file,
' the destroy handler is the one place that detaches the events.
Imports QuateTor.JobWorks.Events.EventHub
Imports QuateTor.JobWorks.Events.EventHub.GlobalEventHubs
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Namespace Events
Partial Public Class DrawingEventHandler
    Inherits EventHandler(Of DrawingDoc)

    Public Sub New(drawingDoc As DrawingDoc)
        MyBase.New(drawingDoc)
    End Sub

    Private Function DrawingDoc_AutoSaved(fileName As String) As Integer
        GlobalEventHubs.EventHub.Publish(New DrawingAutoSaved(Raiser, fileName))
        Return 0
    End Function

    Private Function DrawingDoc_DestroyNotification(destroyType As Integer) As Integer
        GlobalEventHubs.EventHub.Publish(New DrawingDestroyNotification(Raiser, CType(destroyType, swDestroyNotifyType_e)))
        ' Detaching after publishing means subscribers still receive the destroy message. It also
        ' stops this instance from relaying further events for a drawing that is going away.
        DetachEvents()
        Return 0
    End Function

    Private Function DrawingDoc_SaveAsNotification(fileName As String) As Integer
        'Must be implemented to ensure correct function of swEvent.DestroyNotification/swEvent.DestroyNotification2
        GlobalEventHubs.EventHub.Publish(New DrawingSaveAsNotification(Raiser, fileName))
        Return 0
    End Function

    Private Function DrawingDoc_SaveNotification(fileName As String) As Integer
        'Must be implemented to ensure correct function of swEvent.DestroyNotification/swEvent.DestroyNotification2
        GlobalEventHubs.EventHub.Publish(New DrawingSaveNotification(Raiser, fileName))
        Return 0
    End Function

    Private Function DrawingDoc_Saved(saveType As Integer, fileName As String) As Integer
        GlobalEventHubs.EventHub.Publish(New DrawingSaved(Raiser, CType(saveType, swFileSaveTypes_e), fileName))
        Return 0
    End Function

End Class
End Namespace
