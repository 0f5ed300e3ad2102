Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class Language

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend Sub New()
            MyBase.New
        End Sub

        '''<summary>
        '''  Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("QuateTor.JobList.Language", GetType(Language).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
        '''  Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property AdminForm_Menu_Copy() As String
            Get
                Return ResourceManager.GetString("AdminForm_Menu_Copy", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Menu_CopyT() As String
            Get
                Return ResourceManager.GetString("AdminForm_Menu_CopyT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Menu_Delete() As String
            Get
                Return ResourceManager.GetString("AdminForm_Menu_Delete", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Menu_DeleteT() As String
            Get
                Return ResourceManager.GetString("AdminForm_Menu_DeleteT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Menu_Exit() As String
            Get
                Return ResourceManager.GetString("AdminForm_Menu_Exit", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Menu_File() As String
            Get
                Return ResourceManager.GetString("AdminForm_Menu_File", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Menu_Help() As String
            Get
                Return ResourceManager.GetString("AdminForm_Menu_Help", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Menu_HelpShow() As String
            Get
                Return ResourceManager.GetString("AdminForm_Menu_HelpShow", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Menu_Info() As String
            Get
                Return ResourceManager.GetString("AdminForm_Menu_Info", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Menu_New() As String
            Get
                Return ResourceManager.GetString("AdminForm_Menu_New", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Menu_NewT() As String
            Get
                Return ResourceManager.GetString("AdminForm_Menu_NewT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Menu_Options() As String
            Get
                Return ResourceManager.GetString("AdminForm_Menu_Options", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Menu_Register() As String
            Get
                Return ResourceManager.GetString("AdminForm_Menu_Register", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Menu_Save() As String
            Get
                Return ResourceManager.GetString("AdminForm_Menu_Save", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Menu_SaveT() As String
            Get
                Return ResourceManager.GetString("AdminForm_Menu_SaveT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Menu_Tools() As String
            Get
                Return ResourceManager.GetString("AdminForm_Menu_Tools", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Node_Connectors() As String
            Get
                Return ResourceManager.GetString("AdminForm_Node_Connectors", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Node_Connecttypes() As String
            Get
                Return ResourceManager.GetString("AdminForm_Node_Connecttypes", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Node_Jobs() As String
            Get
                Return ResourceManager.GetString("AdminForm_Node_Jobs", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Save() As String
            Get
                Return ResourceManager.GetString("AdminForm_Save", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Title() As String
            Get
                Return ResourceManager.GetString("AdminForm_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ColumnConfiguration_Description() As String
            Get
                Return ResourceManager.GetString("ColumnConfiguration_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ColumnConfiguration_dgvColumns_colName() As String
            Get
                Return ResourceManager.GetString("ColumnConfiguration_dgvColumns_colName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ColumnConfiguration_dgvColumns_colSortOrder() As String
            Get
                Return ResourceManager.GetString("ColumnConfiguration_dgvColumns_colSortOrder", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ColumnConfiguration_dgvColumns_colSortType() As String
            Get
                Return ResourceManager.GetString("ColumnConfiguration_dgvColumns_colSortType", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ColumnConfiguration_dgvColumns_colVisible() As String
            Get
                Return ResourceManager.GetString("ColumnConfiguration_dgvColumns_colVisible", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ColumnConfiguration_lblCaption() As String
            Get
                Return ResourceManager.GetString("ColumnConfiguration_lblCaption", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ColumnConfiguration_Name() As String
            Get
                Return ResourceManager.GetString("ColumnConfiguration_Name", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ColumnConfiguration_SortType_Ascending() As String
            Get
                Return ResourceManager.GetString("ColumnConfiguration_SortType_Ascending", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ColumnConfiguration_SortType_Descending() As String
            Get
                Return ResourceManager.GetString("ColumnConfiguration_SortType_Descending", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConnectiontypeConfiguration_Description() As String
            Get
                Return ResourceManager.GetString("ConnectiontypeConfiguration_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConnectiontypeConfiguration_dgvColumns_colName() As String
            Get
                Return ResourceManager.GetString("ConnectiontypeConfiguration_dgvColumns_colName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConnectiontypeConfiguration_dgvColumns_colStandardjob() As String
            Get
                Return ResourceManager.GetString("ConnectiontypeConfiguration_dgvColumns_colStandardjob", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConnectiontypeConfiguration_lblCaption() As String
            Get
                Return ResourceManager.GetString("ConnectiontypeConfiguration_lblCaption", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConnectiontypeConfiguration_Title() As String
            Get
                Return ResourceManager.GetString("ConnectiontypeConfiguration_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConnectorPdmConfiguration_Description() As String
            Get
                Return ResourceManager.GetString("ConnectorPdmConfiguration_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConnectorPdmConfiguration_Title() As String
            Get
                Return ResourceManager.GetString("ConnectorPdmConfiguration_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CopyJob() As String
            Get
                Return ResourceManager.GetString("CopyJob", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CustomProperty_Filter() As String
            Get
                Return ResourceManager.GetString("CustomProperty_Filter", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CustomProperty_MustBeYesNo() As String
            Get
                Return ResourceManager.GetString("CustomProperty_MustBeYesNo", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CustomProperty_No() As String
            Get
                Return ResourceManager.GetString("CustomProperty_No", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CustomProperty_NotEmpyAllowed() As String
            Get
                Return ResourceManager.GetString("CustomProperty_NotEmpyAllowed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CustomProperty_Title() As String
            Get
                Return ResourceManager.GetString("CustomProperty_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CustomProperty_Yes() As String
            Get
                Return ResourceManager.GetString("CustomProperty_Yes", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EnumOrigin_MainElement() As String
            Get
                Return ResourceManager.GetString("EnumOrigin_MainElement", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EnumOrigin_Model3D() As String
            Get
                Return ResourceManager.GetString("EnumOrigin_Model3D", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EnumOrigin_ParentModel3D() As String
            Get
                Return ResourceManager.GetString("EnumOrigin_ParentModel3D", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EnumOrigin_ThisElement() As String
            Get
                Return ResourceManager.GetString("EnumOrigin_ThisElement", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_AllFiles() As String
            Get
                Return ResourceManager.GetString("Global_AllFiles", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Cancel() As String
            Get
                Return ResourceManager.GetString("Global_Cancel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_OK() As String
            Get
                Return ResourceManager.GetString("Global_OK", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Title() As String
            Get
                Return ResourceManager.GetString("Global_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobConfiguration_ControlTypeTable_ComboBox() As String
            Get
                Return ResourceManager.GetString("JobConfiguration_ControlTypeTable_ComboBox", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobConfiguration_ControlTypeTable_EpdmVariable() As String
            Get
                Return ResourceManager.GetString("JobConfiguration_ControlTypeTable_EpdmVariable", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobConfiguration_ControlTypeTable_FileId() As String
            Get
                Return ResourceManager.GetString("JobConfiguration_ControlTypeTable_FileId", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobConfiguration_ControlTypeTable_FileNameWithExtension() As String
            Get
                Return ResourceManager.GetString("JobConfiguration_ControlTypeTable_FileNameWithExtension", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobConfiguration_ControlTypeTable_FilePath() As String
            Get
                Return ResourceManager.GetString("JobConfiguration_ControlTypeTable_FilePath", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobConfiguration_ControlTypeTable_FileVersion() As String
            Get
                Return ResourceManager.GetString("JobConfiguration_ControlTypeTable_FileVersion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobConfiguration_ControlTypeTable_FolderId() As String
            Get
                Return ResourceManager.GetString("JobConfiguration_ControlTypeTable_FolderId", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobConfiguration_ControlTypeTable_JobName() As String
            Get
                Return ResourceManager.GetString("JobConfiguration_ControlTypeTable_JobName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobConfiguration_ControlTypeTable_Label() As String
            Get
                Return ResourceManager.GetString("JobConfiguration_ControlTypeTable_Label", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobConfiguration_ControlTypeTable_Path() As String
            Get
                Return ResourceManager.GetString("JobConfiguration_ControlTypeTable_Path", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobConfiguration_ControlTypeTable_TextBox() As String
            Get
                Return ResourceManager.GetString("JobConfiguration_ControlTypeTable_TextBox", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobConfiguration_dgvParameters_colAlias() As String
            Get
                Return ResourceManager.GetString("JobConfiguration_dgvParameters_colAlias", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobConfiguration_dgvParameters_colCell() As String
            Get
                Return ResourceManager.GetString("JobConfiguration_dgvParameters_colCell", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobConfiguration_dgvParameters_colCellAutosize() As String
            Get
                Return ResourceManager.GetString("JobConfiguration_dgvParameters_colCellAutosize", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobConfiguration_dgvParameters_colControlType() As String
            Get
                Return ResourceManager.GetString("JobConfiguration_dgvParameters_colControlType", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobConfiguration_dgvParameters_colControlTypeAddition() As String
            Get
                Return ResourceManager.GetString("JobConfiguration_dgvParameters_colControlTypeAddition", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobConfiguration_dgvParameters_colDefaultValue() As String
            Get
                Return ResourceManager.GetString("JobConfiguration_dgvParameters_colDefaultValue", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobConfiguration_dgvParameters_colName() As String
            Get
                Return ResourceManager.GetString("JobConfiguration_dgvParameters_colName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobConfiguration_dgvParameters_colName_ToolTip() As String
            Get
                Return ResourceManager.GetString("JobConfiguration_dgvParameters_colName_ToolTip", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobConfiguration_dgvParameters_colParameterOrder() As String
            Get
                Return ResourceManager.GetString("JobConfiguration_dgvParameters_colParameterOrder", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobConfiguration_dgvParameters_colRequired() As String
            Get
                Return ResourceManager.GetString("JobConfiguration_dgvParameters_colRequired", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobList_Admin_Commandline() As String
            Get
                Return ResourceManager.GetString("JobList_Admin_Commandline", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LanguageItems_SameAsMicrosoftWindows() As String
            Get
                Return ResourceManager.GetString("LanguageItems_SameAsMicrosoftWindows", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_DeleteJob() As String
            Get
                Return ResourceManager.GetString("Msg_DeleteJob", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_dgvParameters_CellValidating_DuplicateCell() As String
            Get
                Return ResourceManager.GetString("Msg_dgvParameters_CellValidating_DuplicateCell", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_dgvParameters_CellValidating_NoLetter() As String
            Get
                Return ResourceManager.GetString("Msg_dgvParameters_CellValidating_NoLetter", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_dgvParameters_CellValidating_NoLettersFound() As String
            Get
                Return ResourceManager.GetString("Msg_dgvParameters_CellValidating_NoLettersFound", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_dgvParameters_CellValidating_NoNumber() As String
            Get
                Return ResourceManager.GetString("Msg_dgvParameters_CellValidating_NoNumber", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_dgvParameters_CellValidating_NoNumbersFound() As String
            Get
                Return ResourceManager.GetString("Msg_dgvParameters_CellValidating_NoNumbersFound", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_dgvParameters_CellValidating_OnlyNumbersOrLetters() As String
            Get
                Return ResourceManager.GetString("Msg_dgvParameters_CellValidating_OnlyNumbersOrLetters", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_dgvParameters_CellValidating_OnlyOneLetter() As String
            Get
                Return ResourceManager.GetString("Msg_dgvParameters_CellValidating_OnlyOneLetter", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_JobInUse() As String
            Get
                Return ResourceManager.GetString("Msg_JobInUse", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_NameAllreadyExists() As String
            Get
                Return ResourceManager.GetString("Msg_NameAllreadyExists", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_RequiredInput() As String
            Get
                Return ResourceManager.GetString("Msg_RequiredInput", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_TestlizenzDescription() As String
            Get
                Return ResourceManager.GetString("Msg_TestlizenzDescription", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NewJobName() As String
            Get
                Return ResourceManager.GetString("NewJobName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OptionsForm_cboDbDatabase_NewDatabase() As String
            Get
                Return ResourceManager.GetString("OptionsForm_cboDbDatabase_NewDatabase", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OptionsForm_cmdCheckDatabase() As String
            Get
                Return ResourceManager.GetString("OptionsForm_cmdCheckDatabase", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OptionsForm_lblDbDatabase() As String
            Get
                Return ResourceManager.GetString("OptionsForm_lblDbDatabase", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OptionsForm_lblDbPassword() As String
            Get
                Return ResourceManager.GetString("OptionsForm_lblDbPassword", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OptionsForm_lblDbServer() As String
            Get
                Return ResourceManager.GetString("OptionsForm_lblDbServer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OptionsForm_lblDbUser() As String
            Get
                Return ResourceManager.GetString("OptionsForm_lblDbUser", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OptionsForm_lblDbWindowsAuthentication() As String
            Get
                Return ResourceManager.GetString("OptionsForm_lblDbWindowsAuthentication", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OptionsForm_lblLanguage() As String
            Get
                Return ResourceManager.GetString("OptionsForm_lblLanguage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OptionsForm_Msg_ConnectionOk() As String
            Get
                Return ResourceManager.GetString("OptionsForm_Msg_ConnectionOk", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OptionsForm_Msg_DatabaseAlreadyExists() As String
            Get
                Return ResourceManager.GetString("OptionsForm_Msg_DatabaseAlreadyExists", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OptionsForm_Msg_NameOfTheNewDatabase() As String
            Get
                Return ResourceManager.GetString("OptionsForm_Msg_NameOfTheNewDatabase", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OptionsForm_nodeEnvironment() As String
            Get
                Return ResourceManager.GetString("OptionsForm_nodeEnvironment", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OptionsForm_nodeEnvironmentGerneral() As String
            Get
                Return ResourceManager.GetString("OptionsForm_nodeEnvironmentGerneral", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OptionsForm_nodeGlobal() As String
            Get
                Return ResourceManager.GetString("OptionsForm_nodeGlobal", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OptionsForm_nodeGlobalSettings() As String
            Get
                Return ResourceManager.GetString("OptionsForm_nodeGlobalSettings", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OptionsForm_Restart() As String
            Get
                Return ResourceManager.GetString("OptionsForm_Restart", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OptionsForm_Title() As String
            Get
                Return ResourceManager.GetString("OptionsForm_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OptionsForm_txtPathToConfigT() As String
            Get
                Return ResourceManager.GetString("OptionsForm_txtPathToConfigT", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
