Namespace My.Resources

    '''<summary>A strongly-typed resource class for the resources ViewBox.Language.</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Friend Class Language

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("ViewBox.Language", GetType(Language).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property Global_Title() As String
            Get
                Return ResourceManager.GetString("Global_Title", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Attribute() As String
            Get
                Return ResourceManager.GetString("Attribute", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Icon_ImageFileSelection_Filter() As String
            Get
                Return ResourceManager.GetString("Icon_ImageFileSelection_Filter", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property StructuredClass_MainClass() As String
            Get
                Return ResourceManager.GetString("StructuredClass_MainClass", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Msg_ErrorExecutingJob() As String
            Get
                Return ResourceManager.GetString("Msg_ErrorExecutingJob", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Msg_ExecutingJob_JobNotFound() As String
            Get
                Return ResourceManager.GetString("Msg_ExecutingJob_JobNotFound", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Msg_ExecutingJob_JobHasNotLoadedActions() As String
            Get
                Return ResourceManager.GetString("Msg_ExecutingJob_JobHasNotLoadedActions", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Msg_ErrorCreateActionXml() As String
            Get
                Return ResourceManager.GetString("Msg_ErrorCreateActionXml", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Msg_ErrorCreateClassXml() As String
            Get
                Return ResourceManager.GetString("Msg_ErrorCreateClassXml", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Msg_ErrorCreateDatasourceXml() As String
            Get
                Return ResourceManager.GetString("Msg_ErrorCreateDatasourceXml", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Msg_ErrorCreateIconXml() As String
            Get
                Return ResourceManager.GetString("Msg_ErrorCreateIconXml", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Msg_ErrorCreateXml() As String
            Get
                Return ResourceManager.GetString("Msg_ErrorCreateXml", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Msg_ErrorConnectingDatabase() As String
            Get
                Return ResourceManager.GetString("Msg_ErrorConnectingDatabase", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Msg_ErrorCreatingDatabase() As String
            Get
                Return ResourceManager.GetString("Msg_ErrorCreatingDatabase", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Msg_ErrorCreatingTables() As String
            Get
                Return ResourceManager.GetString("Msg_ErrorCreatingTables", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Msg_ErrorDatabaseNotExists() As String
            Get
                Return ResourceManager.GetString("Msg_ErrorDatabaseNotExists", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Msg_ErrorTablesNotExists() As String
            Get
                Return ResourceManager.GetString("Msg_ErrorTablesNotExists", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Msg_DatabaseSuccessfullyCreated() As String
            Get
                Return ResourceManager.GetString("Msg_DatabaseSuccessfullyCreated", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Msg_ErrorExecutingSqlOnDatabase() As String
            Get
                Return ResourceManager.GetString("Msg_ErrorExecutingSqlOnDatabase", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Msg_ErrorWritingToDatabase() As String
            Get
                Return ResourceManager.GetString("Msg_ErrorWritingToDatabase", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Msg_ErrorLoadingSettings() As String
            Get
                Return ResourceManager.GetString("Msg_ErrorLoadingSettings", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ActionJob_Catergory_Job() As String
            Get
                Return ResourceManager.GetString("ActionJob_Catergory_Job", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ActionJob_Job_Description() As String
            Get
                Return ResourceManager.GetString("ActionJob_Job_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ActionJob_Job_DialogFilter() As String
            Get
                Return ResourceManager.GetString("ActionJob_Job_DialogFilter", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ActionJob_Job_DialogTitle() As String
            Get
                Return ResourceManager.GetString("ActionJob_Job_DialogTitle", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ActionJob_Job_DisplayName() As String
            Get
                Return ResourceManager.GetString("ActionJob_Job_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Action_Category_Appearance() As String
            Get
                Return ResourceManager.GetString("Action_Category_Appearance", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Action_Icon_Description() As String
            Get
                Return ResourceManager.GetString("Action_Icon_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Action_Icon_DisplayName() As String
            Get
                Return ResourceManager.GetString("Action_Icon_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Class_Icon_Description() As String
            Get
                Return ResourceManager.GetString("Class_Icon_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Class_Icon_DisplayName() As String
            Get
                Return ResourceManager.GetString("Class_Icon_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ConnectedClass_AllowChild_Description() As String
            Get
                Return ResourceManager.GetString("ConnectedClass_AllowChild_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ConnectedClass_AllowChild_DisplayName() As String
            Get
                Return ResourceManager.GetString("ConnectedClass_AllowChild_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ConnectedClass_AllowEqual_Description() As String
            Get
                Return ResourceManager.GetString("ConnectedClass_AllowEqual_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ConnectedClass_AllowEqual_DisplayName() As String
            Get
                Return ResourceManager.GetString("ConnectedClass_AllowEqual_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ConnectedClass_AllowParent_Description() As String
            Get
                Return ResourceManager.GetString("ConnectedClass_AllowParent_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ConnectedClass_AllowParent_DisplayName() As String
            Get
                Return ResourceManager.GetString("ConnectedClass_AllowParent_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ConnectedClass_Category_Option() As String
            Get
                Return ResourceManager.GetString("ConnectedClass_Category_Option", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ConnectedClass_ConnectionActive_Description() As String
            Get
                Return ResourceManager.GetString("ConnectedClass_ConnectionActive_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ConnectedClass_ConnectionActive_DisplayName() As String
            Get
                Return ResourceManager.GetString("ConnectedClass_ConnectionActive_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ConnectedClass_ConnectionAddAction_Description() As String
            Get
                Return ResourceManager.GetString("ConnectedClass_ConnectionAddAction_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ConnectedClass_ConnectionAddAction_DisplayName() As String
            Get
                Return ResourceManager.GetString("ConnectedClass_ConnectionAddAction_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ConnectedClass_DoubleclickAction_Description() As String
            Get
                Return ResourceManager.GetString("ConnectedClass_DoubleclickAction_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ConnectedClass_DoubleclickAction_DisplayName() As String
            Get
                Return ResourceManager.GetString("ConnectedClass_DoubleclickAction_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ConnectedClass_Name_Description() As String
            Get
                Return ResourceManager.GetString("ConnectedClass_Name_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ConnectedClass_Name_DisplayName() As String
            Get
                Return ResourceManager.GetString("ConnectedClass_Name_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ConnectedClass_TableRead_Description() As String
            Get
                Return ResourceManager.GetString("ConnectedClass_TableRead_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ConnectedClass_TableRead_DisplayName() As String
            Get
                Return ResourceManager.GetString("ConnectedClass_TableRead_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ConnectedClass_TableWrite_Description() As String
            Get
                Return ResourceManager.GetString("ConnectedClass_TableWrite_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ConnectedClass_TableWrite_DisplayName() As String
            Get
                Return ResourceManager.GetString("ConnectedClass_TableWrite_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property DatabaseSql_Category_Authenticate() As String
            Get
                Return ResourceManager.GetString("DatabaseSql_Category_Authenticate", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property DatabaseSql_Category_Database() As String
            Get
                Return ResourceManager.GetString("DatabaseSql_Category_Database", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property DatabaseSql_Database_Description() As String
            Get
                Return ResourceManager.GetString("DatabaseSql_Database_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property DatabaseSql_Database_DisplayName() As String
            Get
                Return ResourceManager.GetString("DatabaseSql_Database_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property DatabaseSql_Password_Description() As String
            Get
                Return ResourceManager.GetString("DatabaseSql_Password_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property DatabaseSql_Password_DisplayName() As String
            Get
                Return ResourceManager.GetString("DatabaseSql_Password_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property DatabaseSql_Server_Description() As String
            Get
                Return ResourceManager.GetString("DatabaseSql_Server_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property DatabaseSql_Server_DisplayName() As String
            Get
                Return ResourceManager.GetString("DatabaseSql_Server_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property DatabaseSql_User_Description() As String
            Get
                Return ResourceManager.GetString("DatabaseSql_User_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property DatabaseSql_User_DisplayName() As String
            Get
                Return ResourceManager.GetString("DatabaseSql_User_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property DatabaseSql_WindowsAuthentication_Description() As String
            Get
                Return ResourceManager.GetString("DatabaseSql_WindowsAuthentication_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property DatabaseSql_WindowsAuthentication_DisplayName() As String
            Get
                Return ResourceManager.GetString("DatabaseSql_WindowsAuthentication_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Datasource_Category_Origin() As String
            Get
                Return ResourceManager.GetString("Datasource_Category_Origin", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Datasource_Category_Views() As String
            Get
                Return ResourceManager.GetString("Datasource_Category_Views", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Datasource_DatasourceName_Description() As String
            Get
                Return ResourceManager.GetString("Datasource_DatasourceName_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Datasource_DatasourceName_DisplayName() As String
            Get
                Return ResourceManager.GetString("Datasource_DatasourceName_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Datasource_Index_Description() As String
            Get
                Return ResourceManager.GetString("Datasource_Index_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Datasource_Index_DisplayName() As String
            Get
                Return ResourceManager.GetString("Datasource_Index_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Datasource_MaxRows_Description() As String
            Get
                Return ResourceManager.GetString("Datasource_MaxRows_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Datasource_MaxRows_DisplayName() As String
            Get
                Return ResourceManager.GetString("Datasource_MaxRows_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Datasource_Preview_Description() As String
            Get
                Return ResourceManager.GetString("Datasource_Preview_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Datasource_Preview_DisplayName() As String
            Get
                Return ResourceManager.GetString("Datasource_Preview_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Datasource_ViewRead_Description() As String
            Get
                Return ResourceManager.GetString("Datasource_ViewRead_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Datasource_ViewRead_DisplayName() As String
            Get
                Return ResourceManager.GetString("Datasource_ViewRead_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Datasource_ViewWrite_Description() As String
            Get
                Return ResourceManager.GetString("Datasource_ViewWrite_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Datasource_ViewWrite_DisplayName() As String
            Get
                Return ResourceManager.GetString("Datasource_ViewWrite_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Enums_ConnectionEnum_Child() As String
            Get
                Return ResourceManager.GetString("Enums_ConnectionEnum_Child", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Enums_ConnectionEnum_Equal() As String
            Get
                Return ResourceManager.GetString("Enums_ConnectionEnum_Equal", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Enums_ConnectionEnum_Parent() As String
            Get
                Return ResourceManager.GetString("Enums_ConnectionEnum_Parent", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Enums_ConnectionsEnum_Child() As String
            Get
                Return ResourceManager.GetString("Enums_ConnectionsEnum_Child", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Enums_ConnectionsEnum_ChildEqual() As String
            Get
                Return ResourceManager.GetString("Enums_ConnectionsEnum_ChildEqual", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Enums_ConnectionsEnum_Equal() As String
            Get
                Return ResourceManager.GetString("Enums_ConnectionsEnum_Equal", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Enums_ConnectionsEnum_Parent() As String
            Get
                Return ResourceManager.GetString("Enums_ConnectionsEnum_Parent", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Enums_ConnectionsEnum_ParentEqual() As String
            Get
                Return ResourceManager.GetString("Enums_ConnectionsEnum_ParentEqual", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Global_Category_Actions() As String
            Get
                Return ResourceManager.GetString("Global_Category_Actions", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Global_Category_Appearance() As String
            Get
                Return ResourceManager.GetString("Global_Category_Appearance", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Global_Category_Connected() As String
            Get
                Return ResourceManager.GetString("Global_Category_Connected", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Global_Category_Properties() As String
            Get
                Return ResourceManager.GetString("Global_Category_Properties", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Icon_Identification_Description() As String
            Get
                Return ResourceManager.GetString("Icon_Identification_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Icon_Identification_DisplayName() As String
            Get
                Return ResourceManager.GetString("Icon_Identification_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Icon_Image_Description() As String
            Get
                Return ResourceManager.GetString("Icon_Image_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Icon_Image_DisplayName() As String
            Get
                Return ResourceManager.GetString("Icon_Image_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property StructuredClass_Connections_Description() As String
            Get
                Return ResourceManager.GetString("StructuredClass_Connections_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property StructuredClass_Connections_DisplayName() As String
            Get
                Return ResourceManager.GetString("StructuredClass_Connections_DisplayName", Culture)
            End Get
        End Property

    End Class

End Namespace
