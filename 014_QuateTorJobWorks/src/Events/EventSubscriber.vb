' Connects per-document events to the add-in's jobs. Each open or newly created document gets a
' handler object, stored in the add-in's ActiveEventHandler collection, whose private methods
' republish that document's events on the global hub as typed messages; AssemblyEventHandler below
' is the assembly variant. EventSubscriber registers on the same hub for seventeen message types
' and turns open, new, save and save-as messages into JobHandler.RunJob calls, choosing the
' assembly, drawing or part job set by document kind. Control therefore runs from document event
' to handler method, Publish, Receive and RunJob. The subscriber stays registered on the shared
' hub until Dispose removes it.
Imports SOLROTIA.FrameWork.EventHub
Imports QuateTor.JobWorks.Events.EventHub
Imports QuateTor.JobWorks.Jobs

Namespace Events
''' <summary>
''' Implements one ISubscriber per message type, so the hub picks the Receive overload by the
''' message's type; only the open, new, save and save-as overloads call into JobHandler.
''' </summary>
Public Class EventSubscriber
    Implements IDisposable _
                , ISubscriber(Of GlobalEventHubs.AssemblyAutoSaved) _
                , ISubscriber(Of GlobalEventHubs.DrawingAutoSaved) _
                , ISubscriber(Of GlobalEventHubs.PartAutoSaved) _
                , ISubscriber(Of GlobalEventHubs.AssemblyDestroyNotification) _
                , ISubscriber(Of GlobalEventHubs.DrawingDestroyNotification) _
                , ISubscriber(Of GlobalEventHubs.PartDestroyNotification) _
                , ISubscriber(Of GlobalEventHubs.ExistingFileOpened) _
                , ISubscriber(Of GlobalEventHubs.NewFileCreated) _
                , ISubscriber(Of GlobalEventHubs.AssemblySaveAsNotification) _
                , ISubscriber(Of GlobalEventHubs.DrawingSaveAsNotification) _
                , ISubscriber(Of GlobalEventHubs.PartSaveAsNotification) _
                , ISubscriber(Of GlobalEventHubs.AssemblySaved) _
                , ISubscriber(Of GlobalEventHubs.DrawingSaved) _
                , ISubscriber(Of GlobalEventHubs.PartSaved) _
                , ISubscriber(Of GlobalEventHubs.AssemblySaveNotification) _
                , ISubscriber(Of GlobalEventHubs.DrawingSaveNotification) _
                , ISubscriber(Of GlobalEventHubs.PartSaveNotification)
    
    ''' <summary>
    ''' Add-in that supplies the job sets (AssemblyEventJobs, DrawingEventJobs, PartEventJobs) and
    ''' whose ActiveEventHandler collection receives each new document handler.
    ''' </summary>
    Private ReadOnly Property SwAddin As SwAddin
    ''' <summary>
    ''' Runs the job that each Receive overload selects, against the model taken from the message.
    ''' </summary>
    Private ReadOnly Property JobHandler As JobHandler
    ''' <summary>
    ''' Registers this instance on the shared hub for every message type it implements; each
    ''' Subscribe here has a matching Unsubscribe in Dispose, so a message type added to one list
    ''' must be added to the other or the hub keeps a reference to this subscriber after disposal.
    ''' </summary>
    Public Sub New(ByVal swAddin As SwAddin, ByVal jobHandler As JobHandler)
        EventHub.GlobalEventHubs.EventHub.Subscribe(Of GlobalEventHubs.AssemblyAutoSaved)(Me)
        EventHub.GlobalEventHubs.EventHub.Subscribe(Of GlobalEventHubs.DrawingAutoSaved)(Me)
        EventHub.GlobalEventHubs.EventHub.Subscribe(Of GlobalEventHubs.PartAutoSaved)(Me)
        EventHub.GlobalEventHubs.EventHub.Subscribe(Of GlobalEventHubs.AssemblyDestroyNotification)(Me)
        EventHub.GlobalEventHubs.EventHub.Subscribe(Of GlobalEventHubs.DrawingDestroyNotification)(Me)
        EventHub.GlobalEventHubs.EventHub.Subscribe(Of GlobalEventHubs.PartDestroyNotification)(Me)
        EventHub.GlobalEventHubs.EventHub.Subscribe(Of GlobalEventHubs.ExistingFileOpened)(Me)
        EventHub.GlobalEventHubs.EventHub.Subscribe(Of GlobalEventHubs.NewFileCreated)(Me)
        EventHub.GlobalEventHubs.EventHub.Subscribe(Of GlobalEventHubs.AssemblySaveAsNotification)(Me)
        EventHub.GlobalEventHubs.EventHub.Subscribe(Of GlobalEventHubs.DrawingSaveAsNotification)(Me)
        EventHub.GlobalEventHubs.EventHub.Subscribe(Of GlobalEventHubs.PartSaveAsNotification)(Me)
        EventHub.GlobalEventHubs.EventHub.Subscribe(Of GlobalEventHubs.AssemblySaved)(Me)
        EventHub.GlobalEventHubs.EventHub.Subscribe(Of GlobalEventHubs.DrawingSaved)(Me)
        EventHub.GlobalEventHubs.EventHub.Subscribe(Of GlobalEventHubs.PartSaved)(Me)

        EventHub.GlobalEventHubs.EventHub.Subscribe(Of GlobalEventHubs.AssemblySaveNotification)(Me)
        EventHub.GlobalEventHubs.EventHub.Subscribe(Of GlobalEventHubs.DrawingSaveNotification)(Me)
        EventHub.GlobalEventHubs.EventHub.Subscribe(Of GlobalEventHubs.PartSaveNotification)(Me)
        _SwAddin = swAddin
        _JobHandler = jobHandler
    End Sub
    
    Friend Sub Receive(ByVal subject As GlobalEventHubs.AssemblyAutoSaved) Implements ISubscriber(Of GlobalEventHubs.AssemblyAutoSaved).Receive

    End Sub
    Friend Sub Receive(ByVal subject As GlobalEventHubs.DrawingAutoSaved) Implements ISubscriber(Of GlobalEventHubs.DrawingAutoSaved).Receive
        
    End Sub
    Friend Sub Receive(ByVal subject As GlobalEventHubs.PartAutoSaved) Implements ISubscriber(Of GlobalEventHubs.PartAutoSaved).Receive
        
    End Sub

    Friend Sub Receive(ByVal subject As GlobalEventHubs.AssemblyDestroyNotification) Implements ISubscriber(Of GlobalEventHubs.AssemblyDestroyNotification).Receive
        
    End Sub
    Friend Sub Receive(ByVal subject As GlobalEventHubs.DrawingDestroyNotification) Implements ISubscriber(Of GlobalEventHubs.DrawingDestroyNotification).Receive
        
    End Sub
    Friend Sub Receive(ByVal subject As GlobalEventHubs.PartDestroyNotification) Implements ISubscriber(Of GlobalEventHubs.PartDestroyNotification).Receive
        
    End Sub

    ''' <summary>
    ''' Looks the document up by file name in the application that raised the message; if no open
    ''' document matches, the method returns before any handler is created or any job runs.
    ''' </summary>
    Friend Sub Receive(ByVal subject As GlobalEventHubs.ExistingFileOpened) Implements ISubscriber(Of GlobalEventHubs.ExistingFileOpened).Receive
        Dim model = subject.Application.GetOpenDocument(subject.FileName)
        If model Is Nothing Then Return
        ' The per-document handler is added before the open job runs, and it is created from the
        ' same type code the Select below tests.
        AddNewEventHandler(model)
        ' Branches on the document's type code: for a part, a PartEventHandler is added and
        ' PartEventJobs.OpenDocumentJob runs on it; a code outside the three cases gets neither a
        ' handler nor a job.
        Select Case model.GetType()
            Case SolidWorks.Interop.swconst.swDocumentTypes_e.swDocASSEMBLY
                JobHandler.RunJob(SwAddin.AssemblyEventJobs.OpenDocumentJob, model, False)
            Case SolidWorks.Interop.swconst.swDocumentTypes_e.swDocDRAWING
                JobHandler.RunJob(SwAddin.DrawingEventJobs.OpenDocumentJob, model, False)
            Case SolidWorks.Interop.swconst.swDocumentTypes_e.swDocPART
                JobHandler.RunJob(SwAddin.PartEventJobs.OpenDocumentJob, model, False)
        End Select

    End Sub

    ''' <summary>
    ''' Uses the type carried by the message rather than asking the model, so handler choice and job
    ''' choice follow one value; for example DocType swDocDRAWING creates a DrawingEventHandler and
    ''' runs DrawingEventJobs.NewDocumentJob.
    ''' </summary>
    Friend Sub Receive(ByVal subject As GlobalEventHubs.NewFileCreated) Implements ISubscriber(Of GlobalEventHubs.NewFileCreated).Receive
        AddNewEventHandler(subject.NewDoc, subject.DocType)
        Select Case subject.DocType
            Case SolidWorks.Interop.swconst.swDocumentTypes_e.swDocASSEMBLY
                JobHandler.RunJob(SwAddin.AssemblyEventJobs.NewDocumentJob, subject.NewDoc, False)
            Case SolidWorks.Interop.swconst.swDocumentTypes_e.swDocDRAWING
                JobHandler.RunJob(SwAddin.DrawingEventJobs.NewDocumentJob, subject.NewDoc, False)
            Case SolidWorks.Interop.swconst.swDocumentTypes_e.swDocPART
                JobHandler.RunJob(SwAddin.PartEventJobs.NewDocumentJob, subject.NewDoc, False)
        End Select
    End Sub

    ''' <summary>
    ''' The message type already fixes the document kind, so no type test is needed: each save-as
    ''' message maps straight to SaveDocumentAsJob of its own job set, run on the message's Model.
    ''' </summary>
    Friend Sub Receive(ByVal subject As GlobalEventHubs.AssemblySaveAsNotification) Implements ISubscriber(Of GlobalEventHubs.AssemblySaveAsNotification).Receive
        JobHandler.RunJob(SwAddin.AssemblyEventJobs.SaveDocumentAsJob, subject.Model, False)
    End Sub
    Friend Sub Receive(ByVal subject As GlobalEventHubs.DrawingSaveAsNotification) Implements ISubscriber(Of GlobalEventHubs.DrawingSaveAsNotification).Receive
        JobHandler.RunJob(SwAddin.DrawingEventJobs.SaveDocumentAsJob, subject.Model, False)
    End Sub
    Friend Sub Receive(ByVal subject As GlobalEventHubs.PartSaveAsNotification) Implements ISubscriber(Of GlobalEventHubs.PartSaveAsNotification).Receive
        JobHandler.RunJob(SwAddin.PartEventJobs.SaveDocumentAsJob, subject.Model, False)
    End Sub


    Friend Sub Receive(ByVal subject As GlobalEventHubs.AssemblySaved) Implements ISubscriber(Of GlobalEventHubs.AssemblySaved).Receive

    End Sub
    Friend Sub Receive(ByVal subject As GlobalEventHubs.DrawingSaved) Implements ISubscriber(Of GlobalEventHubs.DrawingSaved).Receive

    End Sub
    Friend Sub Receive(ByVal subject As GlobalEventHubs.PartSaved) Implements ISubscriber(Of GlobalEventHubs.PartSaved).Receive

    End Sub


    ''' <summary>
    ''' Save messages map the same way, each kind to its own SaveDocumentJob, again with the
    ''' message's Model.
    ''' </summary>
    Friend Sub Receive(ByVal subject As GlobalEventHubs.AssemblySaveNotification) Implements ISubscriber(Of GlobalEventHubs.AssemblySaveNotification).Receive
        JobHandler.RunJob(SwAddin.AssemblyEventJobs.SaveDocumentJob, subject.Model, False)
    End Sub
    Friend Sub Receive(ByVal subject As GlobalEventHubs.DrawingSaveNotification) Implements ISubscriber(Of GlobalEventHubs.DrawingSaveNotification).Receive
        JobHandler.RunJob(SwAddin.DrawingEventJobs.SaveDocumentJob, subject.Model, False)
    End Sub
    Friend Sub Receive(ByVal subject As GlobalEventHubs.PartSaveNotification) Implements ISubscriber(Of GlobalEventHubs.PartSaveNotification).Receive
        JobHandler.RunJob(SwAddin.PartEventJobs.SaveDocumentJob, subject.Model, False)
    End Sub

    ''' <summary>
    ''' Public entry point that reads the type code from the model itself and forwards it to the
    ''' private overload; a Nothing model is ignored.
    ''' </summary>
    Friend Sub AddNewEventHandler(ByVal model As SolidWorks.Interop.sldworks.IModelDoc2)
        If model IsNot Nothing Then
            AddNewEventHandler(model, model.GetType())
        End If
    End Sub
    ''' <summary>
    ''' Builds the handler matching the given type and passes it to the add-in's ActiveEventHandler
    ''' collection; shared by the open path, which reads the type from the model, and the new-file
    ''' path, which takes it from the message.
    ''' </summary>
    Private Sub AddNewEventHandler(ByVal model As SolidWorks.Interop.sldworks.IModelDoc2, ByVal docType As SolidWorks.Interop.swconst.swDocumentTypes_e)
        If model IsNot Nothing Then
            Dim handler As IEventHandler = Nothing
            Select Case docType
                Case SolidWorks.Interop.swconst.swDocumentTypes_e.swDocASSEMBLY
                    handler = New AssemblyEventHandler(model)
                Case SolidWorks.Interop.swconst.swDocumentTypes_e.swDocDRAWING
                    handler = New DrawingEventHandler(model)
                Case SolidWorks.Interop.swconst.swDocumentTypes_e.swDocPART
                    handler = New PartEventHandler(model)
            End Select

            ' For a type code outside the three cases, handler stays Nothing and the Add is
            ' skipped, so the collection receives only real handlers.
            If handler IsNot Nothing _
            Then SwAddin.ActiveEventHandler.Add(handler)
        End If
    End Sub

#Region "IDisposable Support"
    Private _disposedValue As Boolean ' To détectel les appels redondants

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not _disposedValue Then
            If disposing Then
                EventHub.GlobalEventHubs.EventHub.Unsubscribe(Of GlobalEventHubs.AssemblyAutoSaved)(Me)
                EventHub.GlobalEventHubs.EventHub.Unsubscribe(Of GlobalEventHubs.DrawingAutoSaved)(Me)
                EventHub.GlobalEventHubs.EventHub.Unsubscribe(Of GlobalEventHubs.PartAutoSaved)(Me)
                EventHub.GlobalEventHubs.EventHub.Unsubscribe(Of GlobalEventHubs.AssemblyDestroyNotification)(Me)
                EventHub.GlobalEventHubs.EventHub.Unsubscribe(Of GlobalEventHubs.DrawingDestroyNotification)(Me)
                EventHub.GlobalEventHubs.EventHub.Unsubscribe(Of GlobalEventHubs.PartDestroyNotification)(Me)
                EventHub.GlobalEventHubs.EventHub.Unsubscribe(Of GlobalEventHubs.ExistingFileOpened)(Me)
                EventHub.GlobalEventHubs.EventHub.Unsubscribe(Of GlobalEventHubs.NewFileCreated)(Me)
                EventHub.GlobalEventHubs.EventHub.Unsubscribe(Of GlobalEventHubs.AssemblySaveAsNotification)(Me)
                EventHub.GlobalEventHubs.EventHub.Unsubscribe(Of GlobalEventHubs.DrawingSaveAsNotification)(Me)
                EventHub.GlobalEventHubs.EventHub.Unsubscribe(Of GlobalEventHubs.PartSaveAsNotification)(Me)
                EventHub.GlobalEventHubs.EventHub.Unsubscribe(Of GlobalEventHubs.AssemblySaved)(Me)
                EventHub.GlobalEventHubs.EventHub.Unsubscribe(Of GlobalEventHubs.DrawingSaved)(Me)
                EventHub.GlobalEventHubs.EventHub.Unsubscribe(Of GlobalEventHubs.PartSaved)(Me)

                EventHub.GlobalEventHubs.EventHub.Unsubscribe(Of GlobalEventHubs.AssemblySaveNotification)(Me)
                EventHub.GlobalEventHubs.EventHub.Unsubscribe(Of GlobalEventHubs.DrawingSaveNotification)(Me)
                EventHub.GlobalEventHubs.EventHub.Unsubscribe(Of GlobalEventHubs.PartSaveNotification)(Me)
            End If
        End If
        _disposedValue = True
    End Sub
    ''' <summary>
    ''' Public disposal passes True, so the first call here performs all the hub unsubscriptions.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub
#End Region
End Class

Partial Public Class AssemblyEventHandler
    Inherits EventHandler(Of SolidWorks.Interop.sldworks.AssemblyDoc)
    ''' <summary>
    ''' Passes the assembly document to the base EventHandler; each private method below turns one
    ''' assembly event into a hub message carrying Raiser and the event's own arguments, then
    ''' returns 0 to the event source.
    ''' </summary>
    Public Sub New(ByVal assemblyDoc As SolidWorks.Interop.sldworks.AssemblyDoc)
        MyBase.New(assemblyDoc)
    End Sub

#Disable Warning IDE0060 ' Supprimer le paramètre inutilisé
    ''' <summary>
    ''' An assembly autosave becomes an AssemblyAutoSaved message with the autosave file name.
    ''' </summary>
    Private Function AssemblyDoc_AutoSaved(ByVal filename As String) As Integer
#Enable Warning IDE0060 ' Supprimer le paramètre inutilisé
        EventHub.GlobalEventHubs.EventHub.Publish(New GlobalEventHubs.AssemblyAutoSaved(Raiser, filename))
        Return 0
    End Function

#Disable Warning IDE0060 ' Supprimer le paramètre inutilisé
    Private Function AssemblyDoc_DestroyNotification(ByVal destroyType As Integer) As Integer
#Enable Warning IDE0060 ' Supprimer le paramètre inutilisé
        ' Publishes before DetachEvents, so subscribers receive the destroy message with Raiser
        ' and destroyType while this handler is still attached; detaching happens only after the
        ' message has gone out.
        EventHub.GlobalEventHubs.EventHub.Publish(New GlobalEventHubs.AssemblyDestroyNotification(Raiser, destroyType))
        DetachEvents()
        Return 0
    End Function

#Disable Warning IDE0060 ' Supprimer le paramètre inutilisé
    ''' <summary>
    ''' The save-as message reaches the subscriber's AssemblySaveAsNotification overload, which runs
    ''' AssemblyEventJobs.SaveDocumentAsJob on the model.
    ''' </summary>
    Private Function AssemblyDoc_SaveAsNotification(ByVal fileName As String) As Integer
#Enable Warning IDE0060 ' Supprimer le paramètre inutilisé
        EventHub.GlobalEventHubs.EventHub.Publish(New GlobalEventHubs.AssemblySaveAsNotification(Raiser, fileName))
        Return 0
    End Function

#Disable Warning IDE0060 ' Supprimer le paramètre inutilisé
    ''' <summary>
    ''' The save message reaches the subscriber's AssemblySaveNotification overload, which runs
    ''' AssemblyEventJobs.SaveDocumentJob.
    ''' </summary>
    Private Function AssemblyDoc_SaveNotification(ByVal fileName As String) As Integer
#Enable Warning IDE0060 ' Supprimer le paramètre inutilisé
        EventHub.GlobalEventHubs.EventHub.Publish(New GlobalEventHubs.AssemblySaveNotification(Raiser, fileName))
        Return 0
    End Function

#Disable Warning IDE0060 ' Supprimer le paramètre inutilisé
    ''' <summary>
    ''' Forwards both the save type and the file name unchanged in the AssemblySaved message.
    ''' </summary>
    Private Function AssemblyDoc_Saved(ByVal savetype As Integer, ByVal filename As String) As Integer
#Enable Warning IDE0060 ' Supprimer le paramètre inutilisé
        EventHub.GlobalEventHubs.EventHub.Publish(New GlobalEventHubs.AssemblySaved(Raiser, savetype, filename))
        Return 0
    End Function
End Class
End Namespace
