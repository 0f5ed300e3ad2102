' Stand-in for the later vault interfaces of the PDM vault client's automation library
' (EPDM.Interop.epdm IEdmVault12 to 14, the class EdmVault5Class) and its folder browser.
Namespace EPDM.Interop.epdm

    Partial Public Interface IEdmVault12 : Inherits IEdmVault11 : End Interface
    Partial Public Interface IEdmVault13 : Inherits IEdmVault12 : End Interface
    Partial Public Interface IEdmVault14 : Inherits IEdmVault13
        Function BrowseForFolder2(hParentWnd As Integer, title As String, Optional initialFolder As Object = Nothing, Optional flags As Integer = 0) As IEdmFolder5
    End Interface

    Public Class EdmVault5Class
        Inherits EdmVault5
    End Class

    Partial Public Class EdmVault5
        Implements IEdmVault14

        ''' <summary>
        ''' Lets the user pick a folder of the vault view, starting in the given folder (object or ID);
        ''' Nothing when cancelled or outside the vault.
        ''' </summary>
        Public Function BrowseForFolder2(hParentWnd As Integer, title As String, Optional initialFolder As Object = Nothing, Optional flags As Integer = 0) As IEdmFolder5 Implements IEdmVault14.BrowseForFolder2
            Dim start As IEdmFolder5 = If(TypeOf initialFolder Is IEdmFolder5, CType(initialFolder, IEdmFolder5), If(initialFolder Is Nothing, RootFolder, CType(GetObject(EdmObjectType.EdmObject_Folder, CInt(initialFolder)), IEdmFolder5)))
            Using dlg As New System.Windows.Forms.FolderBrowserDialog With {.Description = title, .SelectedPath = start.LocalPath}
                If dlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return Nothing
                Return GetFolderFromPath(dlg.SelectedPath)
            End Using
        End Function
    End Class

End Namespace
