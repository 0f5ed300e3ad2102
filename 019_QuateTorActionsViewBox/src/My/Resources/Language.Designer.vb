Namespace My.Resources

    '''<summary>A strongly-typed resource class for the resources QuateTor.Actions.ViewBox.Language.</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Friend Class Language

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("QuateTor.Actions.ViewBox.Language", GetType(Language).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property Global_Title() As String
            Get
                Return ResourceManager.GetString("Global_Title", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Global_Category_Input() As String
            Get
                Return ResourceManager.GetString("Global_Category_Input", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Global_Category_Options() As String
            Get
                Return ResourceManager.GetString("Global_Category_Options", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Global_Category_Output() As String
            Get
                Return ResourceManager.GetString("Global_Category_Output", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Global_Error_NoDPSTaksID() As String
            Get
                Return ResourceManager.GetString("Global_Error_NoDPSTaksID", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBox_Category() As String
            Get
                Return ResourceManager.GetString("ViewBox_Category", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Msg_ViewBoxEditor_ErrorDate() As String
            Get
                Return ResourceManager.GetString("Msg_ViewBoxEditor_ErrorDate", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Msg_ViewBoxEditor_ErrorLength() As String
            Get
                Return ResourceManager.GetString("Msg_ViewBoxEditor_ErrorLength", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Msg_ViewBoxEditor_ErrorNumber() As String
            Get
                Return ResourceManager.GetString("Msg_ViewBoxEditor_ErrorNumber", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property UpdateMetaAndParentChild_Title() As String
            Get
                Return ResourceManager.GetString("UpdateMetaAndParentChild_Title", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property UpdateMetaAndParentChild_Description() As String
            Get
                Return ResourceManager.GetString("UpdateMetaAndParentChild_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property UpdateMetaAndParentChild_Category_Input_Meta() As String
            Get
                Return ResourceManager.GetString("UpdateMetaAndParentChild_Category_Input_Meta", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property UpdateMetaAndParentChild_Category_Input_ParentChild() As String
            Get
                Return ResourceManager.GetString("UpdateMetaAndParentChild_Category_Input_ParentChild", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property UpdateMetaAndParentChild_DpsSource_DisplayName() As String
            Get
                Return ResourceManager.GetString("UpdateMetaAndParentChild_DpsSource_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property UpdateMetaAndParentChild_DpsSource_Description() As String
            Get
                Return ResourceManager.GetString("UpdateMetaAndParentChild_DpsSource_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property UpdateMetaAndParentChild_DpsTaskId_DisplayName() As String
            Get
                Return ResourceManager.GetString("UpdateMetaAndParentChild_DpsTaskId_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property UpdateMetaAndParentChild_DpsTaskId_Description() As String
            Get
                Return ResourceManager.GetString("UpdateMetaAndParentChild_DpsTaskId_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property UpdateMetaAndParentChild_MetaDataTableSource_DisplayName() As String
            Get
                Return ResourceManager.GetString("UpdateMetaAndParentChild_MetaDataTableSource_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property UpdateMetaAndParentChild_MetaDataTableSource_Description() As String
            Get
                Return ResourceManager.GetString("UpdateMetaAndParentChild_MetaDataTableSource_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property UpdateMetaAndParentChild_ParentChildTableSource_DisplayName() As String
            Get
                Return ResourceManager.GetString("UpdateMetaAndParentChild_ParentChildTableSource_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property UpdateMetaAndParentChild_ParentChildTableSource_Description() As String
            Get
                Return ResourceManager.GetString("UpdateMetaAndParentChild_ParentChildTableSource_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property UpdateMetaAndParentChild_Log_ReadMetaDataSource() As String
            Get
                Return ResourceManager.GetString("UpdateMetaAndParentChild_Log_ReadMetaDataSource", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property UpdateMetaAndParentChild_Log_ReadParentChildSource() As String
            Get
                Return ResourceManager.GetString("UpdateMetaAndParentChild_Log_ReadParentChildSource", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property UpdateMetaAndParentChild_Log_ReadParentChildDestination() As String
            Get
                Return ResourceManager.GetString("UpdateMetaAndParentChild_Log_ReadParentChildDestination", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property UpdateMetaAndParentChild_Run_MissingFieldsInMetaData() As String
            Get
                Return ResourceManager.GetString("UpdateMetaAndParentChild_Run_MissingFieldsInMetaData", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property UpdateMetaAndParentChild_Run_MissingFieldsInParentChild() As String
            Get
                Return ResourceManager.GetString("UpdateMetaAndParentChild_Run_MissingFieldsInParentChild", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property UpdateMetaAndParentChild_Run_NoConnectedClassFound() As String
            Get
                Return ResourceManager.GetString("UpdateMetaAndParentChild_Run_NoConnectedClassFound", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property UpdateMetaAndParentChild_Run_NoMetaDataTableDestination() As String
            Get
                Return ResourceManager.GetString("UpdateMetaAndParentChild_Run_NoMetaDataTableDestination", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property UpdateMetaAndParentChild_Run_NoMetaDataTableSource() As String
            Get
                Return ResourceManager.GetString("UpdateMetaAndParentChild_Run_NoMetaDataTableSource", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property UpdateMetaAndParentChild_Run_NoParentChildTableDestination() As String
            Get
                Return ResourceManager.GetString("UpdateMetaAndParentChild_Run_NoParentChildTableDestination", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property UpdateMetaAndParentChild_Run_NoParentChildTableSource() As String
            Get
                Return ResourceManager.GetString("UpdateMetaAndParentChild_Run_NoParentChildTableSource", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxDatasourceInfo_Title() As String
            Get
                Return ResourceManager.GetString("ViewBoxDatasourceInfo_Title", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxDatasourceInfo_Description() As String
            Get
                Return ResourceManager.GetString("ViewBoxDatasourceInfo_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxDatasourceInfo_Informations_DisplayName() As String
            Get
                Return ResourceManager.GetString("ViewBoxDatasourceInfo_Informations_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxDatasourceInfo_Informations_Description() As String
            Get
                Return ResourceManager.GetString("ViewBoxDatasourceInfo_Informations_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxEditorForm_dgvData_colValue() As String
            Get
                Return ResourceManager.GetString("ViewBoxEditorForm_dgvData_colValue", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxEditor_Title() As String
            Get
                Return ResourceManager.GetString("ViewBoxEditor_Title", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxEditor_Description() As String
            Get
                Return ResourceManager.GetString("ViewBoxEditor_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxEditor_Editor_DisplayName() As String
            Get
                Return ResourceManager.GetString("ViewBoxEditor_Editor_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxEditor_Editor_Description() As String
            Get
                Return ResourceManager.GetString("ViewBoxEditor_Editor_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxEditor_EditorEnum_Edit() As String
            Get
                Return ResourceManager.GetString("ViewBoxEditor_EditorEnum_Edit", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxEditor_EditorEnum_New() As String
            Get
                Return ResourceManager.GetString("ViewBoxEditor_EditorEnum_New", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxEditor_Run_EditorNewInLinkAreaNotPossible() As String
            Get
                Return ResourceManager.GetString("ViewBoxEditor_Run_EditorNewInLinkAreaNotPossible", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxEditor_Run_NoClassExists() As String
            Get
                Return ResourceManager.GetString("ViewBoxEditor_Run_NoClassExists", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxEditor_Run_NoClassGuid() As String
            Get
                Return ResourceManager.GetString("ViewBoxEditor_Run_NoClassGuid", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxEditor_Run_NoDataRead() As String
            Get
                Return ResourceManager.GetString("ViewBoxEditor_Run_NoDataRead", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxEditor_Run_NoSolrotiaGuid() As String
            Get
                Return ResourceManager.GetString("ViewBoxEditor_Run_NoSolrotiaGuid", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxEditor_Run_NoViewWrite() As String
            Get
                Return ResourceManager.GetString("ViewBoxEditor_Run_NoViewWrite", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_Title() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_Title", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_Description() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_Category_ClassInput() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_Category_ClassInput", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_Category_ClassOutput() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_Category_ClassOutput", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_Category_ConnectedClassInput() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_Category_ConnectedClassInput", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_Category_ConnectedClassOutput() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_Category_ConnectedClassOutput", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_ClassAreaGuid_DisplayName() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_ClassAreaGuid_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_ClassAreaGuid_Description() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_ClassAreaGuid_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_ClassDatasourceIndex_DisplayName() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_ClassDatasourceIndex_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_ClassDatasourceIndex_Description() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_ClassDatasourceIndex_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_ClassDatasourcePreview_DisplayName() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_ClassDatasourcePreview_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_ClassDatasourcePreview_Description() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_ClassDatasourcePreview_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_ClassDatasourceViewRead_DisplayName() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_ClassDatasourceViewRead_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_ClassDatasourceViewRead_Description() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_ClassDatasourceViewRead_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_ClassDatasourceViewWrite_DisplayName() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_ClassDatasourceViewWrite_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_ClassDatasourceViewWrite_Description() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_ClassDatasourceViewWrite_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_ClassGuid_DisplayName() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_ClassGuid_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_ClassGuid_Description() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_ClassGuid_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_ClassName_DisplayName() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_ClassName_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_ClassName_Description() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_ClassName_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_ConnectedClassAttributes_DisplayName() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_ConnectedClassAttributes_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_ConnectedClassAttributes_Description() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_ConnectedClassAttributes_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_ConnectedClassName_DisplayName() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_ConnectedClassName_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_ConnectedClassName_Description() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_ConnectedClassName_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_ConnectedClassTableRead_DisplayName() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_ConnectedClassTableRead_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_ConnectedClassTableRead_Description() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_ConnectedClassTableRead_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_ConnectedClassTableWrite_DisplayName() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_ConnectedClassTableWrite_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_ConnectedClassTableWrite_Description() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_ConnectedClassTableWrite_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_ConnectedClasses_DisplayName() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_ConnectedClasses_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_ConnectedClasses_Description() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_ConnectedClasses_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_ConnectedDestinationClassGuids_DisplayName() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_ConnectedDestinationClassGuids_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_ConnectedDestinationClassGuids_Description() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_ConnectedDestinationClassGuids_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_LinkAreaGuid_DisplayName() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_LinkAreaGuid_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_LinkAreaGuid_Description() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_LinkAreaGuid_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxInfo_Run_NoClassFound() As String
            Get
                Return ResourceManager.GetString("ViewBoxInfo_Run_NoClassFound", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxReturn_Title() As String
            Get
                Return ResourceManager.GetString("ViewBoxReturn_Title", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxReturn_Description() As String
            Get
                Return ResourceManager.GetString("ViewBoxReturn_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxReturn_CloseViewBox_DisplayName() As String
            Get
                Return ResourceManager.GetString("ViewBoxReturn_CloseViewBox_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxReturn_CloseViewBox_Description() As String
            Get
                Return ResourceManager.GetString("ViewBoxReturn_CloseViewBox_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxReturn_Error_DisplayName() As String
            Get
                Return ResourceManager.GetString("ViewBoxReturn_Error_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxReturn_Error_Description() As String
            Get
                Return ResourceManager.GetString("ViewBoxReturn_Error_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxReturn_RefreshClassArea_DisplayName() As String
            Get
                Return ResourceManager.GetString("ViewBoxReturn_RefreshClassArea_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxReturn_RefreshClassArea_Description() As String
            Get
                Return ResourceManager.GetString("ViewBoxReturn_RefreshClassArea_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxReturn_RefreshLinkArea_DisplayName() As String
            Get
                Return ResourceManager.GetString("ViewBoxReturn_RefreshLinkArea_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxReturn_RefreshLinkArea_Description() As String
            Get
                Return ResourceManager.GetString("ViewBoxReturn_RefreshLinkArea_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxSql_Title() As String
            Get
                Return ResourceManager.GetString("ViewBoxSql_Title", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxSql_Description() As String
            Get
                Return ResourceManager.GetString("ViewBoxSql_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxSql_ClassGuid_DisplayName() As String
            Get
                Return ResourceManager.GetString("ViewBoxSql_ClassGuid_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxSql_ClassGuid_Description() As String
            Get
                Return ResourceManager.GetString("ViewBoxSql_ClassGuid_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxSql_Datasource_DisplayName() As String
            Get
                Return ResourceManager.GetString("ViewBoxSql_Datasource_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxSql_Datasource_Description() As String
            Get
                Return ResourceManager.GetString("ViewBoxSql_Datasource_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxSql_DatasourceOriginEnum_Class() As String
            Get
                Return ResourceManager.GetString("ViewBoxSql_DatasourceOriginEnum_Class", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxSql_DatasourceOriginEnum_ViewBox() As String
            Get
                Return ResourceManager.GetString("ViewBoxSql_DatasourceOriginEnum_ViewBox", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxSql_Datatable_DefaultValue() As String
            Get
                Return ResourceManager.GetString("ViewBoxSql_Datatable_DefaultValue", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxSql_Datatable_DisplayName() As String
            Get
                Return ResourceManager.GetString("ViewBoxSql_Datatable_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxSql_Datatable_Description() As String
            Get
                Return ResourceManager.GetString("ViewBoxSql_Datatable_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxSql_SqlStatement_DisplayName() As String
            Get
                Return ResourceManager.GetString("ViewBoxSql_SqlStatement_DisplayName", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxSql_SqlStatement_Description() As String
            Get
                Return ResourceManager.GetString("ViewBoxSql_SqlStatement_Description", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxSql_SqlStatement_DialogFilter() As String
            Get
                Return ResourceManager.GetString("ViewBoxSql_SqlStatement_DialogFilter", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxSql_SqlStatement_DialogTitle() As String
            Get
                Return ResourceManager.GetString("ViewBoxSql_SqlStatement_DialogTitle", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxSql_Run_NoClassFound() As String
            Get
                Return ResourceManager.GetString("ViewBoxSql_Run_NoClassFound", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxSql_Run_NoClassGuid() As String
            Get
                Return ResourceManager.GetString("ViewBoxSql_Run_NoClassGuid", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxSql_Run_NoClassGuidVariable() As String
            Get
                Return ResourceManager.GetString("ViewBoxSql_Run_NoClassGuidVariable", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxSql_Run_NoResultListVariable() As String
            Get
                Return ResourceManager.GetString("ViewBoxSql_Run_NoResultListVariable", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxSql_Run_NoSqlStatement() As String
            Get
                Return ResourceManager.GetString("ViewBoxSql_Run_NoSqlStatement", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBoxSql_Run_SqlFileNotFound() As String
            Get
                Return ResourceManager.GetString("ViewBoxSql_Run_SqlFileNotFound", Culture)
            End Get
        End Property

    End Class

End Namespace
