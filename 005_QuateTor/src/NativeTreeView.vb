Imports System.Runtime.InteropServices
Public Class NativeTreeView
    Inherits TreeView

    Protected Overrides Sub CreateHandle()
        MyBase.CreateHandle()
        ' Runs after the base call because the window must exist first, and runs again whenever
        ' the handle is recreated. Without uxtheme (Mono) the tree keeps its plain look.
        Try
            SetWindowTheme(Me.Handle, "explorer", Nothing)
        Catch ex As DllNotFoundException
        End Try
    End Sub

    <DllImport("uxtheme.dll", EntryPoint:="SetWindowTheme", CharSet:=CharSet.Unicode)>
    Private Shared Function SetWindowTheme(ByVal hWnd As IntPtr, ByVal pszSubAppName As String, ByVal pszSubIdList As String) As Integer
    End Function
End Class
