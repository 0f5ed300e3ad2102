Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class Language

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New()
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("ViewBox.Admin.Language", GetType(Language).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property ActionsConfiguration_dgvActions_colDescription() As String
            Get
                Return ResourceManager.GetString("ActionsConfiguration_dgvActions_colDescription", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ActionsConfiguration_dgvActions_colIcon() As String
            Get
                Return ResourceManager.GetString("ActionsConfiguration_dgvActions_colIcon", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ActionsConfiguration_dgvActions_colName() As String
            Get
                Return ResourceManager.GetString("ActionsConfiguration_dgvActions_colName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ActionsConfiguration_lblCaption() As String
            Get
                Return ResourceManager.GetString("ActionsConfiguration_lblCaption", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_cmdClearT() As String
            Get
                Return ResourceManager.GetString("AdminForm_cmdClearT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Node_Actions() As String
            Get
                Return ResourceManager.GetString("AdminForm_Node_Actions", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Node_Attributes() As String
            Get
                Return ResourceManager.GetString("AdminForm_Node_Attributes", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Node_ClassArea() As String
            Get
                Return ResourceManager.GetString("AdminForm_Node_ClassArea", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Node_Classes() As String
            Get
                Return ResourceManager.GetString("AdminForm_Node_Classes", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Node_Columns() As String
            Get
                Return ResourceManager.GetString("AdminForm_Node_Columns", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Node_Connections() As String
            Get
                Return ResourceManager.GetString("AdminForm_Node_Connections", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Node_Data() As String
            Get
                Return ResourceManager.GetString("AdminForm_Node_Data", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Node_Datas() As String
            Get
                Return ResourceManager.GetString("AdminForm_Node_Datas", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Node_DetailArea() As String
            Get
                Return ResourceManager.GetString("AdminForm_Node_DetailArea", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Node_Groups() As String
            Get
                Return ResourceManager.GetString("AdminForm_Node_Groups", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Node_Icons() As String
            Get
                Return ResourceManager.GetString("AdminForm_Node_Icons", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Node_LinkArea() As String
            Get
                Return ResourceManager.GetString("AdminForm_Node_LinkArea", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Node_Structured() As String
            Get
                Return ResourceManager.GetString("AdminForm_Node_Structured", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Node_Users() As String
            Get
                Return ResourceManager.GetString("AdminForm_Node_Users", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Node_UsersGroups() As String
            Get
                Return ResourceManager.GetString("AdminForm_Node_UsersGroups", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Node_View() As String
            Get
                Return ResourceManager.GetString("AdminForm_Node_View", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_Title() As String
            Get
                Return ResourceManager.GetString("AdminForm_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminForm_txtFilterT() As String
            Get
                Return ResourceManager.GetString("AdminForm_txtFilterT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminProtection_EnterPassword() As String
            Get
                Return ResourceManager.GetString("AdminProtection_EnterPassword", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdminProtection_WrongPassword() As String
            Get
                Return ResourceManager.GetString("AdminProtection_WrongPassword", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Attribute_Type_Date() As String
            Get
                Return ResourceManager.GetString("Attribute_Type_Date", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Attribute_Type_Double() As String
            Get
                Return ResourceManager.GetString("Attribute_Type_Double", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Attribute_Type_Long() As String
            Get
                Return ResourceManager.GetString("Attribute_Type_Long", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Attribute_Type_String() As String
            Get
                Return ResourceManager.GetString("Attribute_Type_String", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ColumnConfiguration_dgvColumns_colAlias() As String
            Get
                Return ResourceManager.GetString("ColumnConfiguration_dgvColumns_colAlias", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ColumnConfiguration_dgvColumns_colAttributetype() As String
            Get
                Return ResourceManager.GetString("ColumnConfiguration_dgvColumns_colAttributetype", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ColumnConfiguration_dgvColumns_colEditable() As String
            Get
                Return ResourceManager.GetString("ColumnConfiguration_dgvColumns_colEditable", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ColumnConfiguration_dgvColumns_colEditListSql() As String
            Get
                Return ResourceManager.GetString("ColumnConfiguration_dgvColumns_colEditListSql", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ColumnConfiguration_dgvColumns_colIcon() As String
            Get
                Return ResourceManager.GetString("ColumnConfiguration_dgvColumns_colIcon", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ColumnConfiguration_dgvColumns_colName() As String
            Get
                Return ResourceManager.GetString("ColumnConfiguration_dgvColumns_colName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ColumnConfiguration_dgvColumns_colSelectionList() As String
            Get
                Return ResourceManager.GetString("ColumnConfiguration_dgvColumns_colSelectionList", resourceCulture)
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

        Friend Shared ReadOnly Property ColumnConfiguration_Editable_Date() As String
            Get
                Return ResourceManager.GetString("ColumnConfiguration_Editable_Date", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ColumnConfiguration_Editable_Hidden() As String
            Get
                Return ResourceManager.GetString("ColumnConfiguration_Editable_Hidden", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ColumnConfiguration_Editable_No() As String
            Get
                Return ResourceManager.GetString("ColumnConfiguration_Editable_No", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ColumnConfiguration_Editable_OnlyList() As String
            Get
                Return ResourceManager.GetString("ColumnConfiguration_Editable_OnlyList", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ColumnConfiguration_Editable_Yes() As String
            Get
                Return ResourceManager.GetString("ColumnConfiguration_Editable_Yes", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ColumnConfiguration_lblCaption() As String
            Get
                Return ResourceManager.GetString("ColumnConfiguration_lblCaption", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ColumnConfiguration_Msg_OptStandardSet() As String
            Get
                Return ResourceManager.GetString("ColumnConfiguration_Msg_OptStandardSet", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ColumnConfiguration_optCustom() As String
            Get
                Return ResourceManager.GetString("ColumnConfiguration_optCustom", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ColumnConfiguration_optStandard() As String
            Get
                Return ResourceManager.GetString("ColumnConfiguration_optStandard", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ColumnConfiguration_SelectionList_DynamicSelectionList() As String
            Get
                Return ResourceManager.GetString("ColumnConfiguration_SelectionList_DynamicSelectionList", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ColumnConfiguration_SelectionList_None() As String
            Get
                Return ResourceManager.GetString("ColumnConfiguration_SelectionList_None", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ColumnConfiguration_SelectionList_SelectionList() As String
            Get
                Return ResourceManager.GetString("ColumnConfiguration_SelectionList_SelectionList", resourceCulture)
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

        Friend Shared ReadOnly Property Columns_Custom() As String
            Get
                Return ResourceManager.GetString("Columns_Custom", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Columns_Standard() As String
            Get
                Return ResourceManager.GetString("Columns_Standard", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Columns_StandardConnected() As String
            Get
                Return ResourceManager.GetString("Columns_StandardConnected", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Columns_StandardDetailArea() As String
            Get
                Return ResourceManager.GetString("Columns_StandardDetailArea", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Columns_StandardLinkArea() As String
            Get
                Return ResourceManager.GetString("Columns_StandardLinkArea", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CopyClass() As String
            Get
                Return ResourceManager.GetString("CopyClass", resourceCulture)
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

        Friend Shared ReadOnly Property CustomProperty_Yes() As String
            Get
                Return ResourceManager.GetString("CustomProperty_Yes", resourceCulture)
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

        Friend Shared ReadOnly Property Global_False() As String
            Get
                Return ResourceManager.GetString("Global_False", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Filter_AllFiles() As String
            Get
                Return ResourceManager.GetString("Global_Filter_AllFiles", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Filter_Filelist() As String
            Get
                Return ResourceManager.GetString("Global_Filter_Filelist", resourceCulture)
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

        Friend Shared ReadOnly Property Global_True() As String
            Get
                Return ResourceManager.GetString("Global_True", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LanguageItems_SameAsMicrosoftWindows() As String
            Get
                Return ResourceManager.GetString("LanguageItems_SameAsMicrosoftWindows", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_Add() As String
            Get
                Return ResourceManager.GetString("Menu_Add", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_Copy() As String
            Get
                Return ResourceManager.GetString("Menu_Copy", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_Delete() As String
            Get
                Return ResourceManager.GetString("Menu_Delete", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_Edit() As String
            Get
                Return ResourceManager.GetString("Menu_Edit", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_Exit() As String
            Get
                Return ResourceManager.GetString("Menu_Exit", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_ExitT() As String
            Get
                Return ResourceManager.GetString("Menu_ExitT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_File() As String
            Get
                Return ResourceManager.GetString("Menu_File", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_FolderNew() As String
            Get
                Return ResourceManager.GetString("Menu_FolderNew", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_Goto() As String
            Get
                Return ResourceManager.GetString("Menu_Goto", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_Help() As String
            Get
                Return ResourceManager.GetString("Menu_Help", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_HelpShow() As String
            Get
                Return ResourceManager.GetString("Menu_HelpShow", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_Info() As String
            Get
                Return ResourceManager.GetString("Menu_Info", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_New() As String
            Get
                Return ResourceManager.GetString("Menu_New", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_Options() As String
            Get
                Return ResourceManager.GetString("Menu_Options", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_Register() As String
            Get
                Return ResourceManager.GetString("Menu_Register", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_Register_Full() As String
            Get
                Return ResourceManager.GetString("Menu_Register_Full", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_Register_Test() As String
            Get
                Return ResourceManager.GetString("Menu_Register_Test", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_Save() As String
            Get
                Return ResourceManager.GetString("Menu_Save", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_SaveT() As String
            Get
                Return ResourceManager.GetString("Menu_SaveT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_ShowInViewBox() As String
            Get
                Return ResourceManager.GetString("Menu_ShowInViewBox", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_Tools() As String
            Get
                Return ResourceManager.GetString("Menu_Tools", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_ActionInUse() As String
            Get
                Return ResourceManager.GetString("Msg_ActionInUse", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_DatasourceInUse() As String
            Get
                Return ResourceManager.GetString("Msg_DatasourceInUse", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_DeleteAction() As String
            Get
                Return ResourceManager.GetString("Msg_DeleteAction", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_DeleteClass() As String
            Get
                Return ResourceManager.GetString("Msg_DeleteClass", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_DeleteConnectedClass() As String
            Get
                Return ResourceManager.GetString("Msg_DeleteConnectedClass", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_DeleteDatasource() As String
            Get
                Return ResourceManager.GetString("Msg_DeleteDatasource", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_DeleteGroup() As String
            Get
                Return ResourceManager.GetString("Msg_DeleteGroup", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_DeleteIcon() As String
            Get
                Return ResourceManager.GetString("Msg_DeleteIcon", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_DeleteStructuredClass() As String
            Get
                Return ResourceManager.GetString("Msg_DeleteStructuredClass", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_DeleteUser() As String
            Get
                Return ResourceManager.GetString("Msg_DeleteUser", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_ErrorConnectingDatabase() As String
            Get
                Return ResourceManager.GetString("Msg_ErrorConnectingDatabase", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_GroupInUse() As String
            Get
                Return ResourceManager.GetString("Msg_GroupInUse", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_IconInUse() As String
            Get
                Return ResourceManager.GetString("Msg_IconInUse", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_IdentificationAllreadyExists() As String
            Get
                Return ResourceManager.GetString("Msg_IdentificationAllreadyExists", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_JobChanged() As String
            Get
                Return ResourceManager.GetString("Msg_JobChanged", resourceCulture)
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

        Friend Shared ReadOnly Property Msg_Restart() As String
            Get
                Return ResourceManager.GetString("Msg_Restart", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_Save() As String
            Get
                Return ResourceManager.GetString("Msg_Save", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_TestlizenzDescription() As String
            Get
                Return ResourceManager.GetString("Msg_TestlizenzDescription", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NewAction() As String
            Get
                Return ResourceManager.GetString("NewAction", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NewClass() As String
            Get
                Return ResourceManager.GetString("NewClass", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NewDatasource() As String
            Get
                Return ResourceManager.GetString("NewDatasource", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NewGroup() As String
            Get
                Return ResourceManager.GetString("NewGroup", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NewIcon() As String
            Get
                Return ResourceManager.GetString("NewIcon", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NewStructuredClass() As String
            Get
                Return ResourceManager.GetString("NewStructuredClass", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NewUser() As String
            Get
                Return ResourceManager.GetString("NewUser", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NodeForSelection_AddAction() As String
            Get
                Return ResourceManager.GetString("NodeForSelection_AddAction", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NodeForSelection_AddClass() As String
            Get
                Return ResourceManager.GetString("NodeForSelection_AddClass", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NodeForSelection_NoUnusedAction() As String
            Get
                Return ResourceManager.GetString("NodeForSelection_NoUnusedAction", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NodeForSelection_NoUnusedClass() As String
            Get
                Return ResourceManager.GetString("NodeForSelection_NoUnusedClass", resourceCulture)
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

        Friend Shared ReadOnly Property OptionsForm_fraAdminProtection() As String
            Get
                Return ResourceManager.GetString("OptionsForm_fraAdminProtection", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OptionsForm_lblAdminProtection() As String
            Get
                Return ResourceManager.GetString("OptionsForm_lblAdminProtection", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OptionsForm_lblAdminPwd1() As String
            Get
                Return ResourceManager.GetString("OptionsForm_lblAdminPwd1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OptionsForm_lblAdminPwd2() As String
            Get
                Return ResourceManager.GetString("OptionsForm_lblAdminPwd2", resourceCulture)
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

        Friend Shared ReadOnly Property OptionsForm_Msg_PasswordsNotEqual() As String
            Get
                Return ResourceManager.GetString("OptionsForm_Msg_PasswordsNotEqual", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OptionsForm_nodeDatabase() As String
            Get
                Return ResourceManager.GetString("OptionsForm_nodeDatabase", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OptionsForm_nodeDatabaseLogin() As String
            Get
                Return ResourceManager.GetString("OptionsForm_nodeDatabaseLogin", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OptionsForm_nodeEnviroment() As String
            Get
                Return ResourceManager.GetString("OptionsForm_nodeEnviroment", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OptionsForm_nodeEnviromentGerneral() As String
            Get
                Return ResourceManager.GetString("OptionsForm_nodeEnviromentGerneral", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OptionsForm_Title() As String
            Get
                Return ResourceManager.GetString("OptionsForm_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SelectionTreeForm_atSelection_colDescription() As String
            Get
                Return ResourceManager.GetString("SelectionTreeForm_atSelection_colDescription", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SelectionTreeForm_atSelection_colName() As String
            Get
                Return ResourceManager.GetString("SelectionTreeForm_atSelection_colName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StructuredConfiguration_Col_Alias() As String
            Get
                Return ResourceManager.GetString("StructuredConfiguration_Col_Alias", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StructuredConfiguration_colChecked_Tooltip() As String
            Get
                Return ResourceManager.GetString("StructuredConfiguration_colChecked_Tooltip", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StructuredConfiguration_colIconColumn_Tooltip() As String
            Get
                Return ResourceManager.GetString("StructuredConfiguration_colIconColumn_Tooltip", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StructuredConfiguration_colKeyColumn_Tooltip() As String
            Get
                Return ResourceManager.GetString("StructuredConfiguration_colKeyColumn_Tooltip", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StructuredConfiguration_FieldSelection_Msg_NoFields() As String
            Get
                Return ResourceManager.GetString("StructuredConfiguration_FieldSelection_Msg_NoFields", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StructuredConfiguration_FieldSelection_Title() As String
            Get
                Return ResourceManager.GetString("StructuredConfiguration_FieldSelection_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StructuredConfiguration_Msg_AddClass() As String
            Get
                Return ResourceManager.GetString("StructuredConfiguration_Msg_AddClass", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StructuredConfiguration_Msg_DeleteClass() As String
            Get
                Return ResourceManager.GetString("StructuredConfiguration_Msg_DeleteClass", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StructuredConfiguration_Msg_DeleteClassQuestion() As String
            Get
                Return ResourceManager.GetString("StructuredConfiguration_Msg_DeleteClassQuestion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StructuredConfiguration_Msg_DeleteColumn() As String
            Get
                Return ResourceManager.GetString("StructuredConfiguration_Msg_DeleteColumn", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StructuredConfiguration_Msg_DeleteColumnQuestion() As String
            Get
                Return ResourceManager.GetString("StructuredConfiguration_Msg_DeleteColumnQuestion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StructuredConfiguration_Msg_DeleteField() As String
            Get
                Return ResourceManager.GetString("StructuredConfiguration_Msg_DeleteField", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StructuredConfiguration_Msg_DeleteFieldQuestion() As String
            Get
                Return ResourceManager.GetString("StructuredConfiguration_Msg_DeleteFieldQuestion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StructuredConfiguration_Msg_EnterColumnName() As String
            Get
                Return ResourceManager.GetString("StructuredConfiguration_Msg_EnterColumnName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StructuredConfiguration_Msg_RenameColumn() As String
            Get
                Return ResourceManager.GetString("StructuredConfiguration_Msg_RenameColumn", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StructuredConfiguration_Row_Icon() As String
            Get
                Return ResourceManager.GetString("StructuredConfiguration_Row_Icon", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StructuredConfiguration_Row_Key() As String
            Get
                Return ResourceManager.GetString("StructuredConfiguration_Row_Key", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StructuredConfiguration_Row_Visible() As String
            Get
                Return ResourceManager.GetString("StructuredConfiguration_Row_Visible", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
