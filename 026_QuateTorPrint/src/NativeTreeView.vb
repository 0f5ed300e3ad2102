''' <summary>
''' Tree view that gives its native window the Windows "explorer" visual theme whenever its handle
''' is created.
''' </summary>
Public Class NativeTreeView
    Inherits System.Windows.Forms.TreeView

    Protected Overrides Sub CreateHandle()
        MyBase.CreateHandle()
        ' Runs after the base call, because the handle must exist before it can be themed.
        Call SetWindowTheme(Me.Handle, "explorer", Nothing)
    End Sub

    Private Declare Unicode Function SetWindowTheme Lib "uxtheme.dll" _
            (ByVal hWnd As IntPtr, ByVal pszSubAppName As String, _
            ByVal pszSubIdList As String) As Integer
End Class
