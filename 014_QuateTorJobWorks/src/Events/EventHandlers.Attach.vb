Imports SolidWorks.Interop.sldworks

' The halves of the event handlers that connect them to the host object's events. The delegates are
' kept so that DetachEvents removes the very ones AttachEvents added.
Namespace Events

Partial Public Class PartEventHandler

    ''' <summary>
    ''' Holds the removal of the exact delegate instances that the last AttachEvents added.
    ''' RemoveHandler takes effect only with the same delegates, so new AddressOf delegates created
    ''' later would not match.
    ''' </summary>
    Private _detach As Action

    ''' <summary>
    ''' The IsAttached guard keeps a second call from adding every handler again, which would make
    ''' each document event run its handler twice.
    ''' </summary>
    Public Overrides Sub AttachEvents()
        If IsAttached Then Return
        ' Each handler goes into a typed local first, so that the same instance is added here and
        ' captured by the _detach closure.
        Dim autoSaveHandler As DocFileNotifyEventHandler = AddressOf PartDoc_AutoSaved
        AddHandler Raiser.AutoSaveNotify, autoSaveHandler
        Dim destroyHandler As DocDestroyNotify2EventHandler = AddressOf PartDoc_DestroyNotification
        AddHandler Raiser.DestroyNotify2, destroyHandler
        Dim saveAsHandler As DocFileNotifyEventHandler = AddressOf PartDoc_SaveAsNotification
        AddHandler Raiser.FileSaveAsNotify2, saveAsHandler
        Dim saveHandler As DocFileNotifyEventHandler = AddressOf PartDoc_SaveNotification
        AddHandler Raiser.FileSaveNotify, saveHandler
        Dim savePostHandler As DocFileSavePostNotifyEventHandler = AddressOf PartDoc_Saved
        AddHandler Raiser.FileSavePostNotify, savePostHandler
        ' The closure captures the five delegates just added, which lets DetachEvents remove them
        ' without keeping a separate field for each one.
        _detach = Sub()
                      RemoveHandler Raiser.AutoSaveNotify, autoSaveHandler
                      RemoveHandler Raiser.DestroyNotify2, destroyHandler
                      RemoveHandler Raiser.FileSaveAsNotify2, saveAsHandler
                      RemoveHandler Raiser.FileSaveNotify, saveHandler
                      RemoveHandler Raiser.FileSavePostNotify, savePostHandler
                  End Sub
        ' IsAttached is set only after every handler is added and _detach is ready. Within these
        ' methods, this keeps DetachEvents from calling a _detach that was never assigned.
        IsAttached = True
    End Sub

    ''' <summary>
    ''' Does nothing unless attached, so repeated or early calls are harmless.
    ''' </summary>
    Public Overrides Sub DetachEvents()
        If Not IsAttached Then Return
        _detach()
        ' Cleared so that a later AttachEvents adds fresh handlers and replaces _detach.
        IsAttached = False
    End Sub

End Class

Partial Public Class DrawingEventHandler

    Private _detach As Action

    ''' <summary>
    ''' Same pattern as the part handler, wiring the drawing's handlers to the same five document
    ''' events.
    ''' </summary>
    Public Overrides Sub AttachEvents()
        If IsAttached Then Return
        Dim autoSaveHandler As DocFileNotifyEventHandler = AddressOf DrawingDoc_AutoSaved
        AddHandler Raiser.AutoSaveNotify, autoSaveHandler
        Dim destroyHandler As DocDestroyNotify2EventHandler = AddressOf DrawingDoc_DestroyNotification
        AddHandler Raiser.DestroyNotify2, destroyHandler
        Dim saveAsHandler As DocFileNotifyEventHandler = AddressOf DrawingDoc_SaveAsNotification
        AddHandler Raiser.FileSaveAsNotify2, saveAsHandler
        Dim saveHandler As DocFileNotifyEventHandler = AddressOf DrawingDoc_SaveNotification
        AddHandler Raiser.FileSaveNotify, saveHandler
        Dim savePostHandler As DocFileSavePostNotifyEventHandler = AddressOf DrawingDoc_Saved
        AddHandler Raiser.FileSavePostNotify, savePostHandler
        _detach = Sub()
                      RemoveHandler Raiser.AutoSaveNotify, autoSaveHandler
                      RemoveHandler Raiser.DestroyNotify2, destroyHandler
                      RemoveHandler Raiser.FileSaveAsNotify2, saveAsHandler
                      RemoveHandler Raiser.FileSaveNotify, saveHandler
                      RemoveHandler Raiser.FileSavePostNotify, savePostHandler
                  End Sub
        IsAttached = True
    End Sub

    Public Overrides Sub DetachEvents()
        If Not IsAttached Then Return
        _detach()
        IsAttached = False
    End Sub

End Class

Partial Public Class AssemblyEventHandler

    Private _detach As Action

    ''' <summary>
    ''' Same pattern as the part handler, wiring the assembly's handlers to the same five document
    ''' events.
    ''' </summary>
    Public Overrides Sub AttachEvents()
        If IsAttached Then Return
        Dim autoSaveHandler As DocFileNotifyEventHandler = AddressOf AssemblyDoc_AutoSaved
        AddHandler Raiser.AutoSaveNotify, autoSaveHandler
        Dim destroyHandler As DocDestroyNotify2EventHandler = AddressOf AssemblyDoc_DestroyNotification
        AddHandler Raiser.DestroyNotify2, destroyHandler
        Dim saveAsHandler As DocFileNotifyEventHandler = AddressOf AssemblyDoc_SaveAsNotification
        AddHandler Raiser.FileSaveAsNotify2, saveAsHandler
        Dim saveHandler As DocFileNotifyEventHandler = AddressOf AssemblyDoc_SaveNotification
        AddHandler Raiser.FileSaveNotify, saveHandler
        Dim savePostHandler As DocFileSavePostNotifyEventHandler = AddressOf AssemblyDoc_Saved
        AddHandler Raiser.FileSavePostNotify, savePostHandler
        _detach = Sub()
                      RemoveHandler Raiser.AutoSaveNotify, autoSaveHandler
                      RemoveHandler Raiser.DestroyNotify2, destroyHandler
                      RemoveHandler Raiser.FileSaveAsNotify2, saveAsHandler
                      RemoveHandler Raiser.FileSaveNotify, saveHandler
                      RemoveHandler Raiser.FileSavePostNotify, savePostHandler
                  End Sub
        IsAttached = True
    End Sub

    Public Overrides Sub DetachEvents()
        If Not IsAttached Then Return
        _detach()
        IsAttached = False
    End Sub

End Class

Partial Public Class SolidWorksEventHandler

    Private _detach As Action

    ''' <summary>
    ''' The application-level handler listens only to new-file and open-post notifications, so its
    ''' closure removes just these two delegates.
    ''' </summary>
    Public Overrides Sub AttachEvents()
        If IsAttached Then Return
        Dim fileNewHandler As DSldWorksEvents_FileNewNotify2EventHandler = AddressOf SldWorks_NewFileCreated
        AddHandler Raiser.FileNewNotify2, fileNewHandler
        Dim fileOpenPostHandler As DSldWorksEvents_FileOpenPostNotifyEventHandler = AddressOf SldWorks_ExistingFileOpened
        AddHandler Raiser.FileOpenPostNotify, fileOpenPostHandler
        _detach = Sub()
                      RemoveHandler Raiser.FileNewNotify2, fileNewHandler
                      RemoveHandler Raiser.FileOpenPostNotify, fileOpenPostHandler
                  End Sub
        IsAttached = True
    End Sub

    Public Overrides Sub DetachEvents()
        If Not IsAttached Then Return
        ' The guard and reset follow the document handlers, allowing attach and detach to
        ' alternate any number of times.
        _detach()
        IsAttached = False
    End Sub

End Class

End Namespace
