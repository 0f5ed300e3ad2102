' Clears the locally cached copies of one vault file or of a vault folder, with its subfolders if
' chosen. Run gets the vault object from the context variable named in EPDM and resolves the path
' and options. It turns the path into file and folder IDs and checks that the ID for the chosen
' mode is non-zero. It then adds either the file's local path or the folder ID to a cache-clearing
' utility and commits that utility in one call.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports EPDM.Interop.epdm
Imports VB = Microsoft.VisualBasic

<Action("{E3923ED4-6544-4C53-8339-F10111AAFAEB}", Name:="EPDM_ClearCache", Title:="TOOL_FOLDER_CLEAR_CACHE_TITLE", Description:="TOOL_FOLDER_CLEAR_CACHE_DESCRIPTION", Category:="Global_Category_Tools", Position:=01, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsEPDM_Clear_Cache
	Implements Interfaces.IAction

	''' EPDM Vault object variable name.
	<CategoryOrder("Global_Category_Input", 1)> _
	<DisplayName("Global_EPDM_DefaultValue")>
	<Description("Global_EPDM_Description")>
	<DefaultValue("PDMP")>
	<PropertyOrder(0)>
	<Required()> _
	<VariableAttribute(True)> _
	Public Property EPDM As String = "PDMP"

	''' Path to the file or folder.
	<CategoryOrder("Global_Category_Input", 1)> _
	<DisplayName("TOOL_FOLDER_CLEAR_CACHE_PATH_TITLE")>
	<Description("TOOL_FOLDER_CLEAR_CACHE_PATH_DESCRIPTION")>
	<PropertyOrder(1)>
	<Required()> _
	<VariableAttribute(False)> _
	Public Property Path As String = String.Empty

	''' Selection to clear a file or a folder.
	<CategoryOrder("Global_Category_Options", 2)> _
	<DisplayName("TOOL_FOLDER_CLEAR_CACHE_OPTION_TITLE")>
	<Description("TOOL_FOLDER_CLEAR_CACHE_OPTION_DESCRIPTION")>
	<PropertyOrder(0)>
	<VariableAttribute(False)> _
	Public Property FileOrFolder As Boolean = False

	''' Selection to go recursive into the folder structure.
	<CategoryOrder("Global_Category_Options", 2)> _
	<DisplayName("TOOL_FOLDER_CLEAR_CACHE_OPTION_RECURSIV_TITLE")>
	<Description("TOOL_FOLDER_CLEAR_CACHE_OPTION_RECURSIV_DESCRIPTION")>
	<PropertyOrder(1)>
	<VariableAttribute(False)> _
	Public Property Recursiv As Boolean = False

	Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
		' Used only as the value FileOrFolder is compared against: False selects a file and True
		' selects a folder.
		Dim bIsFolder As Boolean = True
		Dim Vault As EdmVault5
		Dim ClearLocalCache As IEdmClearLocalCache
		' These locals shadow the properties of the same names, so the properties are read through
		' Me and the resolved values are kept here.
		Dim Path As String
		Dim FileOrFolder As Boolean
		Dim Recursiv As Boolean
		Dim FileID, FolderID As Long

		Try
			'Check for a valid EPDM object 
			If EPDM Is Nothing OrElse EPDM.Length = 0 Then Throw New System.ApplicationException(My.Resources.Language.Global_Msg_EPDMMissing)
			'Get the EPDM Vault object
			Vault = context.Variable.Get(Me.EPDM)
			If Vault Is Nothing Then Throw New System.ApplicationException(My.Resources.Language.Global_Msg_EPDMObjectError)


			Path = context.Variable.Resolve(Me.Path)
			FileOrFolder = context.Variable.Resolve(Me.FileOrFolder)
			Recursiv = context.Variable.Resolve(Me.Recursiv)

			' Fills FileID and FolderID for the path; the checks below treat a zero ID as not
			' found and add the resolved path to the error message.
			GetIDsFromPath(Path, Vault, FileID, FolderID)

			'If selection is a file, but there is none
			If FileOrFolder = False AndAlso FileID = 0 Then Throw New System.ApplicationException(My.Resources.Language.TOOL_FOLDER_CLEAR_CACHE_FILE_DIDNT_EXIST & " (" & Path & ")")
			'If selection is a folder, but there is none
			If FileOrFolder = bIsFolder AndAlso FolderID = 0 Then Throw New System.ApplicationException(My.Resources.Language.TOOL_FOLDER_CLEAR_CACHE_FOLDER_DIDNT_EXIST & " (" & Path & ")")


			' The utility only collects what the Add calls give it and clears them in CommitClear,
			' so the commit has to come after the file or folder is added.
			ClearLocalCache = Vault.CreateUtility(EdmUtility.EdmUtil_ClearLocalCache)

			If FileOrFolder = False Then
				Dim myFile As IEdmFile5 = Vault.GetObject(EdmObjectType.EdmObject_File, FileID)
				' The file is added by its local path in the folder found for it, not by its ID.
				ClearLocalCache.AddFileByPath(myFile.GetLocalPath(FolderID))
			Else
				If FileOrFolder = bIsFolder Then
					' Recursiv decides whether subfolders are included; file mode never reads it.
					ClearLocalCache.AddFolder(FolderID, Recursiv)
				End If
			End If

			Call ClearLocalCache.CommitClear(Nothing)

		Catch ex As Exception
			' Only the message is carried over; the original exception type and stack trace are
			' not attached to the new exception.
			Throw New System.ApplicationException(ex.Message)
		End Try
	End Sub

End Class
