''' <summary>
''' A property attribute describing a file or folder dialog: the dialog kind, its title and its
''' filter. The constructor always sets Dialog. It replaces the default title and filter only when
''' the passed strings are non-empty.
''' </summary>
<AttributeUsage(AttributeTargets.Property)>
Public Class FileAttribute
    Inherits Attribute

    Public ReadOnly Property Filter As String = "Alle Dateien (*.*)|*.*"
    Public ReadOnly Property Title As String = "Dateiauswahl (*.*)"
    Public ReadOnly Property Dialog As FileDialog = FileDialog.Open

    Public Enum FileDialog
        Open = 1
        Save = 2
        Folder = 3
        OpenDialog = Open
        SaveDialog = Save
        FolderDialog = Folder
        OpenFileDialog = Open
        Directory = Folder
        open_f = Open
        OpenFile = Open
        Load = Open
    End Enum

    Sub New(ByVal dialog As FileDialog, ByVal title As String, ByVal filter As String)

        ' The properties are ReadOnly, so the constructor writes their backing fields directly.
        _dialog = dialog

        If title IsNot Nothing AndAlso title.Length > 0 Then _title = title
        If filter IsNot Nothing AndAlso filter.Length > 0 Then _filter = filter

    End Sub


End Class
