''' <summary>
''' Property attribute that carries which dialog kind to show (open, save or folder), a title and a
''' filter string. The constructor keeps the default title and filter when given Nothing or an empty
''' string, but always takes the dialog kind as passed. The longer enum names are aliases with the
''' same values as Open, Save and Folder.
''' </summary>
<AttributeUsage(AttributeTargets.Property)> _
Public Class FileAttribute
	Inherits Attribute

	Private ReadOnly _dialog As FileDialog = FileDialog.Open
	Private ReadOnly _filter As String = "Alle Dateien (*.*)|*.*"
	Private ReadOnly _title As String = "Dateiauswahl (*.*)"

	Public Enum FileDialog
		Open = 1
		Save = 2
		Folder = 3
		OpenFileDialog = Open
		SaveFileDialog = Save
		FolderSelectDialog = Folder
	End Enum

	Public Sub New(dialog As FileDialog, title As String, filter As String)
		_dialog = dialog
		If title IsNot Nothing AndAlso title.Length > 0 Then
			_title = title
		End If
		If filter IsNot Nothing AndAlso filter.Length > 0 Then
			_filter = filter
		End If
	End Sub

	Public ReadOnly Property Filter() As String
		Get
			Return _filter
		End Get
	End Property

	Public ReadOnly Property Title() As String
		Get
			Return _title
		End Get
	End Property

	Public ReadOnly Property Dialog() As FileDialog
		Get
			Return _dialog
		End Get
	End Property
End Class
