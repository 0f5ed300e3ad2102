' Stand-in for the maker framework's folder dialog (SOLROTIA.FrameWork.Common.Dialogs.FolderBrowserDialog):
' shows the Windows Forms folder dialog. That dialog picks one folder, so with Multiselect the chosen
' folder is the only entry of SelectedPaths.
Namespace SOLROTIA.FrameWork.Common.Dialogs

    Public Class FolderBrowserDialog

        Public Property SelectedPath As String = ""
        Public Property SelectedPaths As String() = {}
        Public Property Description As String = ""
        Public Property ShowNewFolderButton As Boolean = True
        Public Property UseDescriptionForTitle As Boolean
        Public Property Multiselect As Boolean

        ''' <summary>True when a folder was chosen with OK, False when the dialog was cancelled.</summary>
        Public Function ShowDialog() As Boolean?
            Using dlg As New System.Windows.Forms.FolderBrowserDialog With {.SelectedPath = SelectedPath, .Description = Description, .ShowNewFolderButton = ShowNewFolderButton}
                If dlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return False
                SelectedPath = dlg.SelectedPath
                SelectedPaths = {dlg.SelectedPath}
                Return True
            End Using
        End Function

    End Class

End Namespace
