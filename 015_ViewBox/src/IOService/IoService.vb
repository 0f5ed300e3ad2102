' Implements the IIoService dialogs against a fixed owner window given at construction. The about
' box and license registration both receive that window and the current thread's UI culture.
Option Explicit On


Imports System.Threading
Imports System.Windows
Imports SOLROTIA.FrameWork.Common
Imports ViewBox.IOService

Namespace IOService
Public Class IoService
    Implements IIoService

    Private ReadOnly _owner As System.Windows.Window
    Public Sub New(ByVal owner As System.Windows.Window)
        Me._owner = owner
    End Sub

    Public Sub ShowAbout(ByVal title As String, ByVal description As String, ByVal version As String, ByVal copyright As String, ByVal productname As String, ByVal trademark As String, ByVal license As License) Implements IIoService.ShowAbout
        ' The interface supplies no value for the eighth About.Show argument, so an empty string
        ' is passed there.
        Call About.Show(title, description, version, copyright, productname, trademark, "", license,
                        Thread.CurrentThread.CurrentUICulture, Me._owner)
    End Sub

    Public Function Register(ByVal license As License) As Boolean Implements IIoService.Register
        Return license.Register(Thread.CurrentThread.CurrentUICulture, Me._owner)
    End Function

End Class
End Namespace
