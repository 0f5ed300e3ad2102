' Works out the full local path of a vault file and writes it to the variable named by OutputPath.
' Run accepts either a path or a file ID, optionally with a folder ID, and resolves each through
' the context. A known file ID takes precedence over the path. Every branch asks the vault file
' object for its local path, so the result comes from the vault rather than from the input text.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports EPDM.Interop.epdm
Imports VB = Microsoft.VisualBasic

''' <summary>
''' Obsolete makes the compiler warn wherever code references this class; the run logic is
''' unchanged.
''' </summary>
<Obsolete>
<Action("{76328BBC-2CAB-43CC-ABCE-F91B97F4A63E}", Name:="EPDM_File_CheckPath", Title:="TOOL_FILE_CHECKPATH_TITLE", Description:="TOOL_FILE_CHECKPATH_DESCRIPTION", Category:="Global_Category_Tools", Position:=01, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsEPDM_File_CheckPath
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

	''' Path to the file.
	<CategoryOrder("Global_Category_Input", 1)> _
	<DisplayName("TOOL_FILE_CHECKPATH_INPUTPATH_TITLE")>
	<Description("TOOL_FILE_CHECKPATH_INPUTPATH_DESCRIPTION")>
	<PropertyOrder(1)>
	<Variable(False)> _
	Public Property Path As String = String.Empty

	''' ID of a single file.
	<CategoryOrder("Global_Category_Input", 1)> _
	<DisplayName("TOOL_FILE_CHECKPATH_FILEID_TITLE")>
	<Description("TOOL_FILE_CHECKPATH_FILEID_DESCRIPTION")>
	<PropertyOrder(2)>
	<Variable(False)> _
	Public Property FileID As String = String.Empty

	''' ID of the directory where the file is located.
	<CategoryOrder("Global_Category_Input", 1)> _
	<DisplayName("TOOL_FILE_CHECKPATH_FOLDERID_TITLE")>
	<Description("TOOL_FILE_CHECKPATH_FOLDERID_DESCRIPTION")>
	<PropertyOrder(3)>
	<Variable(False)> _
	Public Property FolderID As String = String.Empty

	''' The full path to the file.
	<CategoryOrder("Global_Category_Output", 2)> _
	<DisplayName("TOOL_FILE_CHECKPATH_OUTPUTPATH_TITLE")>
	<Description("TOOL_FILE_CHECKPATH_OUTPUTPATH_DESCRIPTION")>
	<PropertyOrder(0)>
	<Variable(True)> _
	Public Property OutputPath As String = String.Empty

	Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
		Dim Vault As EdmVault5
		Dim strPath As String
		Dim lngFileID As Long
		Dim lngFolderID As Long

		Try
			'Check for a valid EPDM object 
			If EPDM Is Nothing OrElse EPDM.Length = 0 Then Throw New System.ApplicationException(My.Resources.Language.Global_Msg_EPDMMissing)
			'Get the EPDM Vault object
			Vault = context.Variable.Get(Me.EPDM)
			If Vault Is Nothing Then Throw New System.ApplicationException(My.Resources.Language.Global_Msg_EPDMObjectError)


			strPath = context.Variable.Resolve(Me.Path)
			Dim strFileID As String = context.Variable.Resolve(Me.FileID)
			Dim strFolderID As String = context.Variable.Resolve(Me.FolderID)
			' Empty ID strings count as 0, meaning unknown; a non-numeric value such as "12a"
			' makes CLng throw, and the catch rethrows that message.
			lngFileID = If(String.IsNullOrEmpty(strFileID), 0, CLng(strFileID))
			lngFolderID = If(String.IsNullOrEmpty(strFolderID), 0, CLng(strFolderID))


			' Three cases: without a file ID the path is used, with a file ID alone the file's
			' first folder is used, and with both IDs the given folder is used.
			If lngFileID = 0 Then 'ID of the file is not known

				GetIDsFromPath(strPath, Vault, lngFileID, lngFolderID)
				Dim edmFile5 As IEdmFile5 = Vault.GetObject(EdmObjectType.EdmObject_File, lngFileID)
				strPath = edmFile5.GetLocalPath(lngFolderID)

			Else

				If lngFolderID = 0 Then

					Dim edmFile5 As IEdmFile5 = Vault.GetObject(EdmObjectType.EdmObject_File, lngFileID)

					' A file can appear in several folders; only the first folder the enumeration
					' returns is used to build the path.
					Dim FolderPosition As IEdmPos5 = edmFile5.GetFirstFolderPosition
					Dim myFolder = edmFile5.GetNextFolder(FolderPosition)

					strPath = edmFile5.GetLocalPath(myFolder.ID)
				Else
					Dim edmFile5 As IEdmFile5 = Vault.GetObject(EdmObjectType.EdmObject_File, lngFileID)
					strPath = edmFile5.GetLocalPath(lngFolderID)
				End If
			End If

			' Set writes to the variable whose name is held in OutputPath, not to the property
			' itself.
			context.Variable.Set(Me.OutputPath, strPath)

		Catch ex As Exception
			Throw New System.ApplicationException(ex.Message)
		End Try
	End Sub
End Class
