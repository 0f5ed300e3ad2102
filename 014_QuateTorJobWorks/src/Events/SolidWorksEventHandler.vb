' Relays application-level events of the SolidWorks instance to the shared hub as NewFileCreated
' and ExistingFileOpened messages, returning 0 from each callback.
Imports QuateTor.JobWorks.Events.EventHub
Imports QuateTor.JobWorks.Events.EventHub.GlobalEventHubs
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Namespace Events
Partial Public Class SolidWorksEventHandler
    Inherits EventHandler(Of SldWorks)

    Public Sub New(sldWorks As SldWorks)
        MyBase.New(sldWorks)
    End Sub

    Private Function SldWorks_NewFileCreated(newDoc As Object, docType As Integer, templateName As String) As Integer
        ' newDoc arrives as Object and is cast to ModelDoc2; docType is cast to swDocumentTypes_e
        ' without a range check.
        GlobalEventHubs.EventHub.Publish(New NewFileCreated(Raiser, CType(newDoc, ModelDoc2), CType(docType, swDocumentTypes_e), templateName))
        Return 0
    End Function


    Private Function SldWorks_ExistingFileOpened(fileName As String) As Integer
        GlobalEventHubs.EventHub.Publish(New ExistingFileOpened(Raiser, fileName))
        Return 0
    End Function
End Class
End Namespace
