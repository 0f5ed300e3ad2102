' Renames a vault file, moves it, or does both, then reports its new local path. Run resolves the
' source path and the NewFilename text and checks that the source exists on local disk. It then
' splits the text into an optional new base name and an optional target folder. The rename happens
' before the move, and the resulting local path is logged and written to the output variable when
' one is named.
#Region " IMPORTS "

Imports EPDM.Interop.epdm
Imports QuateTor.Interfaces
Imports System.IO
Imports System.ComponentModel

#End Region ' IMPORTS

<[Action]("{1CD325E8-D355-4F53-94A6-8B0FB02F15B3}", Name:="EPDM_RenameFile", Title:="FILE_RENAME_TITLE", Description:="FILE_RENAME_DESCRIPTION", Category:="Global_Category_File", Position:=1, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsEPDM_Rename_File
	Implements IAction

#Region "PROPERTIES"

	<CategoryOrder("Global_Category_Input", 1)>
	<DisplayName("Global_EPDM_DefaultValue")>
	<Description("Global_EPDM_Description")>
	<DefaultValue("PDMP")>
	<PropertyOrder(0)>
	<Required>
	<Variable(True)>
	Public Property EPDM As String = "PDMP"

	''' <summary>
	''' Must name a file that exists on local disk, because Run checks it with File.Exists before
	''' any vault lookup.
	''' </summary>
	<CategoryOrder("Global_Category_Input", 1)>
	<DisplayName("FILE_RENAME_SOURCEPATH_TITLE")>
	<Description("FILE_RENAME_SOURCEPATH_DESCRIPTION")>
	<PropertyOrder(1)>
	<Required>
	<Variable(False)>
	Public Property ID As String

	''' <summary>
	''' Holds a new base name, a folder path, or a folder path with a file name. Text is read as a
	''' path only when it contains a backslash.
	''' </summary>
	<CategoryOrder("Global_Category_Input", 1)>
	<DisplayName("FILE_RENAME_NEWFILENAME_TITLE")>
	<Description("FILE_RENAME_NEWFILENAME_DESCRIPTION")>
	<PropertyOrder(2)>
	<Required>
	<Variable(False)>
	Public Property NewFilename As String

	''' <summary>
	''' If this is left empty, no output variable is written; the path is still logged.
	''' </summary>
	<CategoryOrder("Global_Category_Output", 2)>
	<DisplayName("FILE_RENAME_NEWFILEPATH_TITLE")>
	<Description("FILE_RENAME_NEWFILEPATH_DESCRIPTION")>
	<PropertyOrder(0)>
	<Variable(True)>
	Public Property NewFilepath As String = String.Empty

#End Region

	Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

		Dim VaultApplication As EdmVault5
		Dim CurrentFileID As Long = 0
		Dim CurrentFolderID As Long = 0
		Dim CurrentFile As IEdmFile6
		Dim strFilenameOrDescription As String
		Dim strFilepath As String
		Dim blnRenameNeeded As Boolean
		Dim strTargetFolderPath As String
		Dim NewFolderID As Long
		Dim NewFileID As Long

		Try

			'-----------------------------------------------------------------------------	
			' read in action properties, these are now populated with correct values.	
			'-----------------------------------------------------------------------------

			If Me.EPDM Is Nothing OrElse Me.EPDM.Length = 0 Then
				Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMMissing)
			End If
			VaultApplication = context.Variable.Get(Me.EPDM)
			strFilenameOrDescription = context.Variable.Resolve(NewFilename)

			'-----------------------------------------------------------------------------	
			' Logic	
			'-----------------------------------------------------------------------------

			If VaultApplication Is Nothing Then
				Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMObjectError)
			End If

			strFilepath = context.Variable.Resolve(ID)
			If Not File.Exists(strFilepath) Then
				Throw New ApplicationException(My.Resources.Language.FILE_ADD_MESSAGE_SOURCEFILE_MISSING & " (" & strFilepath & ")")
			End If
			Dim strActualFilename As String = Path.GetFileNameWithoutExtension(strFilepath)
			Dim strActualFolderPath As String = Path.GetDirectoryName(strFilepath)
			Dim strNewFilename As String = String.Empty
			Dim NewFolderPath As String = String.Empty

			' The extension is dropped here, so 'bolt.v2' gives 'bolt'. The file's own extension
			' is added back at rename time.
			strNewFilename = Path.GetFileNameWithoutExtension(strFilenameOrDescription)

			' Worked cases for the source C:\V\A\part.sldprt: 'C:\V\B\' moves only.
			' 'C:\V\B\bolt.SLDPRT' matches the extension ignoring case, so it moves the file and
			' renames it to bolt. 'C:\V\B' and 'C:\V\B\bolt.txt' are both taken whole as folder
			' paths and only move the file.
			If strFilenameOrDescription.Contains("\") Then

				If strFilenameOrDescription.EndsWith("\") Then

					'No filename but new folder
					NewFolderPath = Path.GetDirectoryName(strFilenameOrDescription)
					strNewFilename = String.Empty

				ElseIf strFilenameOrDescription.EndsWith(Path.GetExtension(strFilepath), StringComparison.OrdinalIgnoreCase) Then

					'New filename in new folder
					NewFolderPath = Path.GetDirectoryName(strFilenameOrDescription)

				Else

					'No filename but new folder
					NewFolderPath = strFilenameOrDescription
					strNewFilename = String.Empty

				End If

				' A trailing backslash is added so GetIDsFromPath receives a folder-style path;
				' for example, 'C:\V\B' becomes 'C:\V\B\'.
				If Not String.IsNullOrEmpty(NewFolderPath) AndAlso Not NewFolderPath.EndsWith("\") Then
					NewFolderPath &= "\"
				End If

			End If

			' The comparison ignores case, so 'PART' for part.sldprt triggers no rename. It also
			' runs on the name before the character replacement below.
			blnRenameNeeded = Not String.IsNullOrEmpty(strNewFilename) AndAlso Not strNewFilename.Equals(strActualFilename, StringComparison.OrdinalIgnoreCase)
			' Trailing backslashes are trimmed on both sides, so 'C:\V\A\' equals the source
			' folder 'C:\V\A' and no move happens.
			Dim blnMoveNeeded As Boolean = Not String.IsNullOrEmpty(NewFolderPath) AndAlso Not NewFolderPath.TrimEnd("\"c).Equals(strActualFolderPath.TrimEnd("\"c), StringComparison.OrdinalIgnoreCase)

			' Characters not allowed in Windows file names become underscores; for example, 'a*b?'
			' becomes 'a_b_'.
			strNewFilename = strNewFilename.Replace("\", "_").Replace("/", "_").Replace(":", "_").Replace("*", "_").Replace("?", "_").Replace("<", "_").Replace(">", "_").Replace("|", "_")

			' Supplies both the file ID and its current folder ID; the folder ID is the source
			' folder for Move.
			If Not basFunction.GetIDsFromPath(strFilepath, VaultApplication, CurrentFileID, CurrentFolderID) Then
				Throw New ApplicationException(My.Resources.Language.FILE_ADD_MESSAGE_TARGETFOLDER_MISSING)
			End If

			CurrentFile = VaultApplication.GetObject(EdmObjectType.EdmObject_File, CurrentFileID)

			If blnRenameNeeded Then
				' The extension comes from the vault file's own name, so the file keeps its type
				' whatever NewFilename ended with.
				CurrentFile.Rename(0, strNewFilename & Path.GetExtension(CurrentFile.Name), True)
			End If
			If blnMoveNeeded Then
				' Only NewFolderID is used from this lookup; NewFileID is filled but never read.
				If Not basFunction.GetIDsFromPath(NewFolderPath, VaultApplication, NewFileID, NewFolderID) Then
					Throw New ApplicationException(My.Resources.Language.FILE_ADD_MESSAGE_TARGETFOLDER_MISSING)
				End If
				CurrentFile.Move(0, CurrentFolderID, NewFolderID, 0)
				' GetLocalPath with the folder ID gives the file's local path in the folder where
				' it now sits, after any rename.
				strTargetFolderPath = CurrentFile.GetLocalPath(NewFolderID)
			Else
				strTargetFolderPath = CurrentFile.GetLocalPath(CurrentFolderID)
			End If

			context.Log(IRunContext.LogLevel.Info, String.Format("{0}: {1} = {2}", My.Resources.Language.FILE_RENAME_TITLE, My.Resources.Language.FILE_RENAME_NEWFILENAME_TITLE, strTargetFolderPath))

			'-----------------------------------------------------------------------------	
			' store action result in runcontext	
			'-----------------------------------------------------------------------------
			If Not String.IsNullOrEmpty(NewFilepath) Then context.Variable.Set(NewFilepath, strTargetFolderPath)

		Catch ex As Exception
			' Only the message text is rethrown, so callers see an ApplicationException whatever
			' the original exception type was.
			Throw New ApplicationException(ex.Message)

		End Try

	End Sub

End Class
