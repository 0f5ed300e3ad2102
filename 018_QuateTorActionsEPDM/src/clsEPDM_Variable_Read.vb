' Reads one variable value of a vault file, optionally for a configuration and an earlier version,
' and writes it as text to the variable named by Value. Run gets the vault from the context and
' finds the file by its path. It then opens a variable enumerator on the file. Version 0 reads the
' current value with GetVar; any other version fetches that version's variables and picks the one
' with the matching name.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports EPDM.Interop.epdm
Imports VB = Microsoft.VisualBasic

<Action("{9702F8B7-C202-47B0-B2E1-552824BC146F}", Name:="EPDM_GetVariableValue", Title:="VARIABLE_READ_VALUE_TITLE", Description:="VARIABLE_READ_VALUE_DESCRIPTION", Category:="Global_Category_Variables", Position:=1, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsEPDM_Variable_Read
	Implements IAction

	''' EPDM Vault object variable name.
	<CategoryOrder("Global_Category_Input", 1)> _
	 <DisplayName("Global_EPDM_DefaultValue")>
	 <Description("Global_EPDM_Description")>
	 <DefaultValue("PDMP")>
	 <PropertyOrder(0)>
	 <Required()> _
	 <VariableAttribute(True)> _
	Public Property EPDM As String = "PDMP"

	''' Name of the Variable.
	<CategoryOrder("Global_Category_Input", 1)> _
	 <DisplayName("VARIABLE_READ_VALUE_VARIABLENAME_TITLE")>
	 <Description("VARIABLE_READ_VALUE_VARIABLENAME_DESCRIPTION")>
	 <PropertyOrder(1)>
	 <Required()> _
	 <VariableAttribute(False)> _
	Public Property Variable As String = String.Empty

	''' Name of the Configuration.
	<CategoryOrder("Global_Category_Input", 1)> _
	 <DisplayName("VARIABLE_READ_VALUE_CONFIGURATION_TITLE")>
	 <Description("VARIABLE_READ_VALUE_CONFIGURATION_DESCRIPTION")>
	 <PropertyOrder(2)>
	 <VariableAttribute(False)> _
	Public Property Configuration As String = String.Empty

	''' Path to the file.
	<CategoryOrder("Global_Category_Input", 1)> _
	 <DisplayName("VARIABLE_READ_VALUE_FILEPATH_TITLE")>
	 <Description("VARIABLE_READ_VALUE_FILEPATH_DESCRIPTION")>
	 <PropertyOrder(3)>
	 <Required()> _
	 <VariableAttribute(False)> _
	Public Property Path As String = String.Empty

	''' Selected version.
	<CategoryOrder("Global_Category_Input", 1)> _
	 <DisplayName("VARIABLE_READ_VALUE_VERSION_TITLE")>
	 <Description("VARIABLE_READ_VALUE_VERSION_DESCRIPTION")>
	 <PropertyOrder(4)>
	 <VariableAttribute(False)> _
	 <DefaultValue("0")> _
	Public Property Version As String = "0"

	''' Value of the variable
	<CategoryOrder("Global_Category_Output", 2)> _
	 <DisplayName("VARIABLE_READ_VALUE_VALUE_TITLE")>
	 <Description("VARIABLE_READ_VALUE_VALUE_DESCRIPTION")>
	 <PropertyOrder(0)>
	 <VariableAttribute(True)> _
	Public Property Value As String = String.Empty

	Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
		Dim Vault As EdmVault5 'Account variable
		Dim lngFileID, lngFolderID As Long 'Variables for helper function 
		Dim strValue As String = String.Empty
		Dim vVar As Object = Nothing
		' VarValue has no initial value and stays Nothing when the chosen version has no variable
		' of that name; the check before the output turns that into an empty string.
		Dim VarValue As String
		Dim ConfigCount As Long


		ConfigCount = 0

		Try

			'Check for a valid EPDM object 
			If EPDM Is Nothing OrElse EPDM.Length = 0 Then Throw New System.ApplicationException(My.Resources.Language.Global_Msg_EPDMMissing)
			'Get the EPDM Vault object
			Vault = context.Variable.Get(Me.EPDM)
			If Vault Is Nothing Then Throw New System.ApplicationException(My.Resources.Language.Global_Msg_EPDMObjectError)


			'Helper function
			GetIDsFromPath(context.Variable.Resolve(Me.Path), Vault, lngFileID, lngFolderID)
			'File variable-object
			Dim edmFile1 As IEdmFile5 = Vault.GetObject(EdmObjectType.EdmObject_File, lngFileID)
			If edmFile1 Is Nothing Then Throw New System.ApplicationException(My.Resources.Language.Global_Msg_InvalidFilePath)
			'End of header


			Dim strVar As String = context.Variable.Resolve(Me.Variable)
			Dim strConfig As String = context.Variable.Resolve(Me.Configuration)
			' Val reads only the leading number, so "" and "abc" give 0 and take the
			' current-version branch, while "2x" gives 2.
			Dim lngVersion As Long = Val(context.Variable.Resolve(Me.Version))

			Dim vVarName As Object = Nothing
			' Only the number of configurations is used here, to decide below whether the
			' configuration name is passed on.
			ConfigCount = edmFile1.GetConfigurations(vVarName).Count

			Dim edmEnumVar1 As IEdmEnumeratorVariable8

			' For a file with exactly one configuration, the Configuration input is ignored.
			If ConfigCount = 1 Then strConfig = String.Empty 'If Configcount <> 1 then use current working configuration	

			edmEnumVar1 = edmFile1.GetEnumeratorVariable("")

			If lngVersion = 0 Then
				edmEnumVar1.GetVar(strVar, strConfig, vVar) 'Use current working version
				VarValue = CStr(vVar)
				' The enumerator is closed in both branches once the value is read and before the
				' output is written.
				edmEnumVar1.CloseFile(True)
			Else 'Selected version

				Dim aVars() As Object = Nothing
				Dim avarnames() As String = Nothing
				Dim svc As New EdmGetVarData

				' Fills aVars with the variable values stored for version lngVersion, using the
				' folder ID found from the path.
				edmEnumVar1.GetVersionVars(lngVersion, lngFolderID, aVars, avarnames, svc)
				edmEnumVar1.CloseFile(True)

				' Linear search with case-sensitive String.Equals: the first variable whose name
				' matches exactly supplies the value for strConfig. If aVars comes back Nothing,
				' For Each throws and the catch rethrows its message.
				For Each edmVarValue As IEdmVariableValue6 In aVars
					If edmVarValue.VariableName.Equals(strVar) Then
						VarValue = CStr(edmVarValue.GetValue(strConfig))
						Exit For
					End If
				Next

			End If

			' Makes sure the output variable always receives a string, which is empty when nothing
			' matched.
			If VarValue Is Nothing Then VarValue = String.Empty

			context.Variable.Set(Me.Value, VarValue)

		Catch ex As Exception
			' On any failure Value is left unset, and the error surfaces as an
			' ApplicationException with the original message.
			Throw New System.ApplicationException(ex.Message)
		End Try
	End Sub

End Class
