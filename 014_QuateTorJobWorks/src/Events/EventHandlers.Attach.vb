Imports SolidWorks.Interop.sldworks

' The halves of the event handlers that connect them to the host object's events. The delegates are
' kept so that DetachEvents removes the very ones AttachEvents added.
Namespace Events

Partial Public Class PartEventHandler

    Private _detach As Action

    Public Overrides Sub AttachEvents()
        If IsAttached Then Return
        Dim h0 As DocFileNotifyEventHandler = AddressOf PartDoc_AutoSaved
        AddHandler Raiser.AutoSaveNotify, h0
        Dim h1 As DocDestroyNotify2EventHandler = AddressOf PartDoc_DestroyNotification
        AddHandler Raiser.DestroyNotify2, h1
        Dim h2 As DocFileNotifyEventHandler = AddressOf PartDoc_SaveAsNotification
        AddHandler Raiser.FileSaveAsNotify2, h2
        Dim h3 As DocFileNotifyEventHandler = AddressOf PartDoc_SaveNotification
        AddHandler Raiser.FileSaveNotify, h3
        Dim h4 As DocFileSavePostNotifyEventHandler = AddressOf PartDoc_Saved
        AddHandler Raiser.FileSavePostNotify, h4
        _detach = Sub()
                      RemoveHandler Raiser.AutoSaveNotify, h0
                      RemoveHandler Raiser.DestroyNotify2, h1
                      RemoveHandler Raiser.FileSaveAsNotify2, h2
                      RemoveHandler Raiser.FileSaveNotify, h3
                      RemoveHandler Raiser.FileSavePostNotify, h4
                  End Sub
        IsAttached = True
    End Sub

    Public Overrides Sub DetachEvents()
        If Not IsAttached Then Return
        _detach()
        IsAttached = False
    End Sub

End Class

Partial Public Class DrawingEventHandler

    Private _detach As Action

    Public Overrides Sub AttachEvents()
        If IsAttached Then Return
        Dim h0 As DocFileNotifyEventHandler = AddressOf DrawingDoc_AutoSaved
        AddHandler Raiser.AutoSaveNotify, h0
        Dim h1 As DocDestroyNotify2EventHandler = AddressOf DrawingDoc_DestroyNotification
        AddHandler Raiser.DestroyNotify2, h1
        Dim h2 As DocFileNotifyEventHandler = AddressOf DrawingDoc_SaveAsNotification
        AddHandler Raiser.FileSaveAsNotify2, h2
        Dim h3 As DocFileNotifyEventHandler = AddressOf DrawingDoc_SaveNotification
        AddHandler Raiser.FileSaveNotify, h3
        Dim h4 As DocFileSavePostNotifyEventHandler = AddressOf DrawingDoc_Saved
        AddHandler Raiser.FileSavePostNotify, h4
        _detach = Sub()
                      RemoveHandler Raiser.AutoSaveNotify, h0
                      RemoveHandler Raiser.DestroyNotify2, h1
                      RemoveHandler Raiser.FileSaveAsNotify2, h2
                      RemoveHandler Raiser.FileSaveNotify, h3
                      RemoveHandler Raiser.FileSavePostNotify, h4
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

    Public Overrides Sub AttachEvents()
        If IsAttached Then Return
        Dim h0 As DocFileNotifyEventHandler = AddressOf AssemblyDoc_AutoSaved
        AddHandler Raiser.AutoSaveNotify, h0
        Dim h1 As DocDestroyNotify2EventHandler = AddressOf AssemblyDoc_DestroyNotification
        AddHandler Raiser.DestroyNotify2, h1
        Dim h2 As DocFileNotifyEventHandler = AddressOf AssemblyDoc_SaveAsNotification
        AddHandler Raiser.FileSaveAsNotify2, h2
        Dim h3 As DocFileNotifyEventHandler = AddressOf AssemblyDoc_SaveNotification
        AddHandler Raiser.FileSaveNotify, h3
        Dim h4 As DocFileSavePostNotifyEventHandler = AddressOf AssemblyDoc_Saved
        AddHandler Raiser.FileSavePostNotify, h4
        _detach = Sub()
                      RemoveHandler Raiser.AutoSaveNotify, h0
                      RemoveHandler Raiser.DestroyNotify2, h1
                      RemoveHandler Raiser.FileSaveAsNotify2, h2
                      RemoveHandler Raiser.FileSaveNotify, h3
                      RemoveHandler Raiser.FileSavePostNotify, h4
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

    Public Overrides Sub AttachEvents()
        If IsAttached Then Return
        Dim h0 As DSldWorksEvents_FileNewNotify2EventHandler = AddressOf SldWorks_NewFileCreated
        AddHandler Raiser.FileNewNotify2, h0
        Dim h1 As DSldWorksEvents_FileOpenPostNotifyEventHandler = AddressOf SldWorks_ExistingFileOpened
        AddHandler Raiser.FileOpenPostNotify, h1
        _detach = Sub()
                      RemoveHandler Raiser.FileNewNotify2, h0
                      RemoveHandler Raiser.FileOpenPostNotify, h1
                  End Sub
        IsAttached = True
    End Sub

    Public Overrides Sub DetachEvents()
        If Not IsAttached Then Return
        _detach()
        IsAttached = False
    End Sub

End Class

End Namespace
