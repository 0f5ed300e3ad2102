' Gives a standard TreeView the Explorer visual style by applying that theme through uxtheme once
' its window handle exists.
Imports System.Runtime.InteropServices

Public Class NativeTreeView
    Inherits TreeView

    <DllImport("uxtheme.dll", CharSet:=CharSet.Unicode)>
    Private Shared Function SetWindowTheme(ByVal hWnd As IntPtr,
    ByVal pszSubAppName As String,
    ByVal pszSubIdList As String) As Integer
    End Function


    Protected Overrides Sub CreateHandle()
        MyBase.CreateHandle()
        ' This must follow the base call, because Handle is only valid once the native window has
        ' been created.
        SetWindowTheme(Me.Handle, "explorer", Nothing)
    End Sub
End Class
