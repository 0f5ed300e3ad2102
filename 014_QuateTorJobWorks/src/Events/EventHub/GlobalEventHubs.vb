' Defines the one shared hub and the immutable message types published through it. Each document
' event has a MustInherit base that stores the source model and the callback arguments in
' read-only fields, set once by its constructor. Assembly, Drawing and Part subclasses add no
' members, so the message type alone tells subscribers which document kind raised the event. The
' application-level messages carry the SldWorks instance instead of a model. The handler classes
' build these messages from SolidWorks callbacks and pass them to EventHub.Publish.
Imports SOLROTIA.FrameWork.EventHub
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Namespace Events.EventHub
Public Class GlobalEventHubs
    ''' <summary>
    ''' Being Shared ReadOnly, the hub is created once and never reassigned, so every publisher and
    ''' subscriber reaches the same instance.
    ''' </summary>
    Public Shared ReadOnly EventHub As New SOLROTIA.FrameWork.EventHub.EventHub


    ''' <summary>
    ''' Base for auto-save messages. Being MustInherit, any published instance is one of the
    ''' per-kind subclasses below, carrying the file name exactly as the callback gave it.
    ''' </summary>
    Public MustInherit Class DocumendAutoSaved
        Private ReadOnly _Model As ModelDoc2

        Public ReadOnly Property Model As ModelDoc2
            Get
                Return _Model
            End Get
        End Property

        Private ReadOnly _FileName As String

        Public ReadOnly Property FileName As String
            Get
                Return _FileName
            End Get
        End Property

        Public Sub New(model As ModelDoc2, filename As String)
            _Model = model
            _FileName = filename
        End Sub

    End Class

    ''' <summary>
    ''' Like every per-kind subclass in this file, it only forwards to the base constructor; its
    ''' distinct type is what lets subscribers separate assemblies from drawings and parts.
    ''' </summary>
    Public Class AssemblyAutoSaved
        Inherits DocumendAutoSaved

        Public Sub New(model As ModelDoc2, filename As String)
            MyBase.New(model, filename)
        End Sub
    End Class

    Public Class DrawingAutoSaved
        Inherits DocumendAutoSaved

        Public Sub New(model As ModelDoc2, filename As String)
            MyBase.New(model, filename)
        End Sub
    End Class

    Public Class PartAutoSaved
        Inherits DocumendAutoSaved

        Public Sub New(model As ModelDoc2, filename As String)
            MyBase.New(model, filename)
        End Sub
    End Class


    ''' <summary>
    ''' Base for destroy messages. The handlers publish one before detaching their events, so it is
    ''' the last message a given handler sends for its document.
    ''' </summary>
    Public MustInherit Class DocumendDestroyNotification

        Private ReadOnly _Model As ModelDoc2

        Public ReadOnly Property Model As ModelDoc2
            Get
                Return _Model
            End Get
        End Property

        ''' <summary>
        ''' Holds the callback's integer code cast to swDestroyNotifyType_e; the cast does not
        ''' validate, so an unknown code is kept as its raw value.
        ''' </summary>
        Private ReadOnly _DestroyType As swDestroyNotifyType_e

        Public ReadOnly Property DestroyType As swDestroyNotifyType_e
            Get
                Return _DestroyType
            End Get
        End Property

        Public Sub New(model As ModelDoc2, destroytype As swDestroyNotifyType_e)
            _Model = model
            _DestroyType = destroytype
        End Sub
    End Class

    Public Class AssemblyDestroyNotification
        Inherits DocumendDestroyNotification

        Public Sub New(model As ModelDoc2, destroytype As swDestroyNotifyType_e)
            MyBase.New(model, destroytype)
        End Sub
    End Class

    Public Class DrawingDestroyNotification
        Inherits DocumendDestroyNotification

        Public Sub New(model As ModelDoc2, destroytype As swDestroyNotifyType_e)
            MyBase.New(model, destroytype)
        End Sub
    End Class

    Public Class PartDestroyNotification
        Inherits DocumendDestroyNotification

        Public Sub New(model As ModelDoc2, destroytype As swDestroyNotifyType_e)
            MyBase.New(model, destroytype)
        End Sub
    End Class

    ''' <summary>
    ''' Application-level message raised when an existing file is opened; it holds only the
    ''' application and the file name, not the document model.
    ''' </summary>
    Public Class ExistingFileOpened
        Private ReadOnly _Application As SldWorks
        Public ReadOnly Property Application As SldWorks
            Get
                Return _Application
            End Get
        End Property

        Private ReadOnly _FileName As String
        Public ReadOnly Property FileName As String
            Get
                Return _FileName
            End Get
        End Property

        Public Sub New(sldworks As SldWorks, filename As String)
            _Application = sldworks
            _FileName = filename
        End Sub
    End Class


    ''' <summary>
    ''' Built from the new-file callback: NewDoc is the callback's Object argument cast to
    ''' ModelDoc2, and DocType is its integer cast to swDocumentTypes_e.
    ''' </summary>
    Public Class NewFileCreated
        Private ReadOnly _Application As SldWorks
        Public ReadOnly Property Application As SldWorks
            Get
                Return _Application
            End Get
        End Property
        Private ReadOnly _NewDoc As ModelDoc2
        Public ReadOnly Property NewDoc As ModelDoc2
            Get
                Return _NewDoc
            End Get
        End Property
        Private ReadOnly _DocType As swDocumentTypes_e
        Public ReadOnly Property DocType As swDocumentTypes_e
            Get
                Return _DocType
            End Get
        End Property
        ''' <summary>
        ''' The template name is stored as received, with no check for empty or Nothing.
        ''' </summary>
        Private ReadOnly _TemplateName As String
        Public ReadOnly Property TemplateName As String
            Get
                Return _TemplateName
            End Get
        End Property

        Public Sub New(sldworks As SldWorks, newDoc As ModelDoc2, docType As swDocumentTypes_e, templateName As String)
            _Application = sldworks
            _NewDoc = newDoc
            _DocType = docType
            _TemplateName = templateName
        End Sub
    End Class

    ''' <summary>
    ''' Base for save-as messages. Like the other document bases, its fields are fixed at
    ''' construction and exposed only through read-only properties.
    ''' </summary>
    Public MustInherit Class DocumendSaveAsNotification
        Private ReadOnly _Model As ModelDoc2
        Public ReadOnly Property Model As ModelDoc2
            Get
                Return _Model
            End Get
        End Property
        Private ReadOnly _FileName As String
        Public ReadOnly Property FileName As String
            Get
                Return _FileName
            End Get
        End Property

        Public Sub New(model As ModelDoc2, filename As String)
            _Model = model
            _FileName = filename
        End Sub
    End Class

    Public Class AssemblySaveAsNotification
        Inherits DocumendSaveAsNotification

        Public Sub New(model As ModelDoc2, filename As String)
            MyBase.New(model, filename)
        End Sub
    End Class

    Public Class DrawingSaveAsNotification
        Inherits DocumendSaveAsNotification

        Public Sub New(model As ModelDoc2, filename As String)
            MyBase.New(model, filename)
        End Sub
    End Class

    Public Class PartSaveAsNotification
        Inherits DocumendSaveAsNotification

        Public Sub New(model As ModelDoc2, filename As String)
            MyBase.New(model, filename)
        End Sub
    End Class

    ''' <summary>
    ''' Base for save notifications; it has the same shape as the save-as base but is a separate
    ''' type, so subscribers can handle the two events independently.
    ''' </summary>
    Public MustInherit Class DocumendSaveNotification
        Private ReadOnly _Model As ModelDoc2
        Public ReadOnly Property Model As ModelDoc2
            Get
                Return _Model
            End Get
        End Property
        Private ReadOnly _FileName As String
        Public ReadOnly Property FileName As String
            Get
                Return _FileName
            End Get
        End Property

        Public Sub New(model As ModelDoc2, filename As String)
            _Model = model
            _FileName = filename
        End Sub
    End Class

    Public Class AssemblySaveNotification
        Inherits DocumendSaveNotification

        Public Sub New(model As ModelDoc2, filename As String)
            MyBase.New(model, filename)
        End Sub
    End Class

    Public Class DrawingSaveNotification
        Inherits DocumendSaveNotification

        Public Sub New(model As ModelDoc2, filename As String)
            MyBase.New(model, filename)
        End Sub
    End Class

    Public Class PartSaveNotification
        Inherits DocumendSaveNotification

        Public Sub New(model As ModelDoc2, filename As String)
            MyBase.New(model, filename)
        End Sub
    End Class

    ''' <summary>
    ''' Base for saved messages. It is the only document base that carries three values: model, save
    ''' type and file name.
    ''' </summary>
    Public MustInherit Class DocumendSaved
        Private ReadOnly _Model As ModelDoc2
        Public ReadOnly Property Model As ModelDoc2
            Get
                Return _Model
            End Get
        End Property

        ''' <summary>
        ''' This is the callback's integer cast to swFileSaveTypes_e and, like DestroyType, it is
        ''' kept even when the code has no named member.
        ''' </summary>
        Private ReadOnly _SaveType As swFileSaveTypes_e
        Public ReadOnly Property SaveType As swFileSaveTypes_e
            Get
                Return _SaveType
            End Get
        End Property

        Private ReadOnly _FileName As String
        Public ReadOnly Property FileName As String
            Get
                Return _FileName
            End Get
        End Property

        Public Sub New(model As ModelDoc2, savetype As swFileSaveTypes_e, filename As String)
            _Model = model
            _SaveType = savetype
            _FileName = filename
        End Sub
    End Class

    Public Class AssemblySaved
        Inherits DocumendSaved

        Public Sub New(model As ModelDoc2, savetype As swFileSaveTypes_e, filename As String)
            MyBase.New(model, savetype, filename)
        End Sub
    End Class

    Public Class DrawingSaved
        Inherits DocumendSaved

        Public Sub New(model As ModelDoc2, savetype As swFileSaveTypes_e, filename As String)
            MyBase.New(model, savetype, filename)
        End Sub
    End Class

    Public Class PartSaved
        Inherits DocumendSaved


        Public Sub New(model As ModelDoc2, savetype As swFileSaveTypes_e, filename As String)
            MyBase.New(model, savetype, filename)
        End Sub
    End Class

End Class
End Namespace
