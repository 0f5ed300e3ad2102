' Relays events of one SolidWorks part to the shared hub, mirroring the drawing handler. Each
' callback becomes a Part message carrying the Raiser and the callback arguments, is published,
' and the function returns 0. Integer codes are cast to the swconst enums without checking.
Imports QuateTor.JobWorks.Events.EventHub
Imports QuateTor.JobWorks.Events.EventHub.GlobalEventHubs
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Namespace Events
Partial Public Class PartEventHandler
    Inherits EventHandler(Of PartDoc)

    Public Sub New(partDoc As PartDoc)
        MyBase.New(partDoc)
    End Sub

    Private Function PartDoc_AutoSaved(fileName As String) As Integer
        GlobalEventHubs.EventHub.Publish(New PartAutoSaved(Raiser, fileName))
        Return 0
    End Function

    Private Function PartDoc_DestroyNotification(destroyType As Integer) As Integer
        GlobalEventHubs.EventHub.Publish(New PartDestroyNotification(Raiser, CType(destroyType, swDestroyNotifyType_e)))
        ' Publishing comes first so subscribers still see the destroy message; detaching
        ' afterwards ends this instance's relaying for the part.
        DetachEvents()
        Return 0
    End Function

    Private Function PartDoc_SaveAsNotification(fileName As String) As Integer
        GlobalEventHubs.EventHub.Publish(New PartSaveAsNotification(Raiser, fileName))
        Return 0
    End Function

    Private Function PartDoc_Saved(saveType As Integer, fileName As String) As Integer
        GlobalEventHubs.EventHub.Publish(New PartSaved(Raiser, CType(saveType, swFileSaveTypes_e), fileName))
        Return 0
    End Function

    Private Function PartDoc_SaveNotification(fileName As String) As Integer
        GlobalEventHubs.EventHub.Publish(New PartSaveNotification(Raiser, fileName))
        Return 0
    End Function
End Class
End Namespace
