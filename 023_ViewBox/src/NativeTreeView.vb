' Gives a TreeView the "explorer" window theme via uxtheme's SetWindowTheme.
Imports System.Runtime.InteropServices

Public Class NativeTreeView
    Inherits TreeView

    <DllImport("uxtheme.dll", CharSet:=CharSet.Unicode)> _
    Private Shared Function SetWindowTheme( _
       ByVal hWnd As IntPtr, _
       ByVal pszSubAppName As String, _
       ByVal pszSubIdList As String) As Integer

    End Function

    Protected Overrides Sub CreateHandle()

        MyBase.CreateHandle()
        ' Must follow the base call, once Handle exists; reruns whenever the handle is recreated.
        SetWindowTheme(Handle, "explorer", Nothing)
    End Sub
End Class
