' Creates a folder path inside a vault. Run gets the vault from the context variable named in EPDM
' and resolves Path. It expands that path with GetFullPathFromRelativeVaultPath, strips the vault
' root from it, and asks the root folder to create the remaining relative path.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports EPDM.Interop.epdm

<Action("{03D69172-3BEC-4251-B66F-123CED699D44}", Name:="EPDM_CreateFolderPath", Title:="VARIABLE_CREATEFOLDERPATH_TITLE", Description:="VARIABLE_CREATEFOLDERPATH_DESCRIPTION", Category:="Global_Category_Folder", Position:=1, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsEPDM_CreateFolderPath
	Implements IAction

	''' EPDM Vault object variable name.
	<CategoryOrder("Global_Category_Input", 1)> _
	<DisplayName("Global_EPDM_DefaultValue")>
	<Description("Global_EPDM_Description")>
	<DefaultValue("PDMP")>
	<PropertyOrder(0)>
	<Required()> _
	<Variable(True)> _
	Public Property EPDM As String = "PDMP"

	''' Path for folder creation.
	<CategoryOrder("Global_Category_Input", 1)> _
	<DisplayName("VARIABLE_CREATEFOLDERPATH_PATH_TITLE")>
	<Description("VARIABLE_CREATEFOLDERPATH_PATH_DESCRIPTION")>
	<PropertyOrder(1)>
	<Required()> _
	<Variable(False)> _
	Public Property Path As String = String.Empty

	Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
		Try
            'Check for a valid EPDM object 
            If EPDM Is Nothing OrElse EPDM.Length = 0 Then Throw New System.ApplicationException(My.Resources.Language.Global_Msg_EPDMMissing)
            'Get the EPDM Vault object
            Dim Vault As EdmVault5 = context.Variable.Get(Me.EPDM)
            If Vault Is Nothing Then Throw New System.ApplicationException(My.Resources.Language.Global_Msg_EPDMObjectError)

            Dim RootFolder As IEdmFolder5 = Vault.RootFolder

            Dim MyPath As String = context.Variable.Resolve(Me.Path)

            If Not String.IsNullOrEmpty(MyPath) Then
				MyPath = GetFullPathFromRelativeVaultPath(MyPath, Vault)
			End If

			Dim VaultRoot As String = Vault.RootFolderPath.TrimEnd()

			' The root needs a trailing backslash so the Substring below also removes the
			' separator: root "C:\Vault" becomes "C:\Vault\", and "C:\Vault\Projects\A" then
			' leaves "Projects\A".
			If Not VaultRoot.EndsWith("\") Then VaultRoot &= "\"

			' MyPath is assumed to start with the vault root; an empty, missing or shorter path
			' makes Substring throw, and the catch reports that message.
			Dim RelativeViewPath = MyPath.Substring(VaultRoot.Length)

			RootFolder.CreateFolderPath(RelativeViewPath, 0)

		Catch ex As Exception
			' Callers see an ApplicationException carrying only the original message, whatever
			' failed inside.
			Throw New System.ApplicationException(ex.Message)
		End Try
	End Sub
End Class
