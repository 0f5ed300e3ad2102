Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>The project's language strings (Language.resx beside this file).</summary>
    Friend Class Language

        Private Shared resourceMan As Global.System.Resources.ResourceManager
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("QuateTor.Actions.SolidWorks.Language", GetType(Language).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_MetaDataAlias_DisplayName() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_MetaDataAlias_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_Msg_AliasSetNameNotFoundForMainAssemblyProperties() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_Msg_AliasSetNameNotFoundForMainAssemblyProperties", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_Msg_AliasSetNameNotFoundForMetaData() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_Msg_AliasSetNameNotFoundForMetaData", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_Msg_AliasSetNameNotFoundForParentChild() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_Msg_AliasSetNameNotFoundForParentChild", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_Msg_AliasSetNotFoundForMainAssemblyProperties() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_Msg_AliasSetNotFoundForMainAssemblyProperties", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_Msg_AliasSetNotFoundForMetaData() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_Msg_AliasSetNotFoundForMetaData", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_Msg_AliasSetNotFoundForParentChild() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_Msg_AliasSetNotFoundForParentChild", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_Msg_BomTableTemplateIsEmpty() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_Msg_BomTableTemplateIsEmpty", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_Msg_BomTableTemplateUnavailible() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_Msg_BomTableTemplateUnavailible", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_Msg_ColumnNotExistsInAddedBom() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_Msg_ColumnNotExistsInAddedBom", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_Msg_ColumnNotExistsInExistingBom() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_Msg_ColumnNotExistsInExistingBom", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_Msg_NoBomTableFoundError() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_Msg_NoBomTableFoundError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_Msg_NoOpenDrawingFoundError() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_Msg_NoOpenDrawingFoundError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_Msg_NoViewInDrawing() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_Msg_NoViewInDrawing", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_ParentChildAlias_DisplayName() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_ParentChildAlias_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ChangeLayerVisibleState_Msg_LayerNotFound() As String
            Get
                Return ResourceManager.GetString("ChangeLayerVisibleState_Msg_LayerNotFound", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CheckSolidWorks_Msg_NoVariableForOK() As String
            Get
                Return ResourceManager.GetString("CheckSolidWorks_Msg_NoVariableForOK", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CloseSolidWorks_Msg_CouldntCloseSwx() As String
            Get
                Return ResourceManager.GetString("CloseSolidWorks_Msg_CouldntCloseSwx", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ComparePictures_Msg_PicWasNotSubmitted() As String
            Get
                Return ResourceManager.GetString("ComparePictures_Msg_PicWasNotSubmitted", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CreateTiff_Msg_CouldntSetCompressionSchema() As String
            Get
                Return ResourceManager.GetString("CreateTiff_Msg_CouldntSetCompressionSchema", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CreateTiff_Msg_CouldntSetDpi() As String
            Get
                Return ResourceManager.GetString("CreateTiff_Msg_CouldntSetDpi", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CreateTiff_Msg_CouldntSetPictureType() As String
            Get
                Return ResourceManager.GetString("CreateTiff_Msg_CouldntSetPictureType", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CreateTiff_Msg_SavePathWasNotSubmitted() As String
            Get
                Return ResourceManager.GetString("CreateTiff_Msg_SavePathWasNotSubmitted", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DesignChecker_Msg_AlreadyRunning() As String
            Get
                Return ResourceManager.GetString("DesignChecker_Msg_AlreadyRunning", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DesignChecker_Msg_ApiError() As String
            Get
                Return ResourceManager.GetString("DesignChecker_Msg_ApiError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DesignChecker_Msg_Error() As String
            Get
                Return ResourceManager.GetString("DesignChecker_Msg_Error", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DesignChecker_Msg_ErrorCreatingReportDirectory() As String
            Get
                Return ResourceManager.GetString("DesignChecker_Msg_ErrorCreatingReportDirectory", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DesignChecker_Msg_NoReportDirectory() As String
            Get
                Return ResourceManager.GetString("DesignChecker_Msg_NoReportDirectory", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DesignChecker_Msg_NoStandardFile() As String
            Get
                Return ResourceManager.GetString("DesignChecker_Msg_NoStandardFile", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DesignChecker_Msg_ReportAlreadyExists() As String
            Get
                Return ResourceManager.GetString("DesignChecker_Msg_ReportAlreadyExists", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DesignChecker_Msg_ReportNameIsInvalid() As String
            Get
                Return ResourceManager.GetString("DesignChecker_Msg_ReportNameIsInvalid", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DesignChecker_Msg_StandardFileIsInvalid() As String
            Get
                Return ResourceManager.GetString("DesignChecker_Msg_StandardFileIsInvalid", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DesignChecker_Msg_UnknownError() As String
            Get
                Return ResourceManager.GetString("DesignChecker_Msg_UnknownError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GetOpenSolidWorks_Msg_NoOpenSwxFound() As String
            Get
                Return ResourceManager.GetString("GetOpenSolidWorks_Msg_NoOpenSwxFound", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GetPIDFromSWX_Msg_VariableNameNotSubmitted() As String
            Get
                Return ResourceManager.GetString("GetPIDFromSWX_Msg_VariableNameNotSubmitted", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Gloabl_Msg_NoDocument() As String
            Get
                Return ResourceManager.GetString("Gloabl_Msg_NoDocument", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Category_ExtendedOptions() As String
            Get
                Return ResourceManager.GetString("Global_Category_ExtendedOptions", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Category_Input() As String
            Get
                Return ResourceManager.GetString("Global_Category_Input", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Category_Options() As String
            Get
                Return ResourceManager.GetString("Global_Category_Options", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Category_Output() As String
            Get
                Return ResourceManager.GetString("Global_Category_Output", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Category_SolidWorks() As String
            Get
                Return ResourceManager.GetString("Global_Category_SolidWorks", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Category_SolidWorksDocument() As String
            Get
                Return ResourceManager.GetString("Global_Category_SolidWorksDocument", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Category_SolidWorksProperty() As String
            Get
                Return ResourceManager.GetString("Global_Category_SolidWorksProperty", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Datasource_DefaultValue() As String
            Get
                Return ResourceManager.GetString("Global_Datasource_DefaultValue", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_ActiveDocumentIsNotADrawing() As String
            Get
                Return ResourceManager.GetString("Global_Msg_ActiveDocumentIsNotADrawing", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_ConfigurationDoesntExist() As String
            Get
                Return ResourceManager.GetString("Global_Msg_ConfigurationDoesntExist", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_FilePropertyCouldNotBeWritten() As String
            Get
                Return ResourceManager.GetString("Global_Msg_FilePropertyCouldNotBeWritten", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_FilePropertyDoesntExist() As String
            Get
                Return ResourceManager.GetString("Global_Msg_FilePropertyDoesntExist", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_NameEmptyException() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NameEmptyException", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_NoAliasSets() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoAliasSets", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_NoAssembly() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoAssembly", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_NoDatasourceInVariable() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoDatasourceInVariable", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_NoDocOpenToReadProperties() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoDocOpenToReadProperties", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_NoDocumentOpenToEdit() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoDocumentOpenToEdit", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_NoPartOrAssembly() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoPartOrAssembly", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_NoRunningSolidWorksInVariable() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoRunningSolidWorksInVariable", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_NoSolidWorksDesignChecker() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoSolidWorksDesignChecker", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_NoSolidWorksInVariable() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoSolidWorksInVariable", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_NoVariable() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoVariable", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_NoVariableForDatasource() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoVariableForDatasource", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_NoVariableForSolidWorks() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoVariableForSolidWorks", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_OnlyMicrosoftSql() As String
            Get
                Return ResourceManager.GetString("Global_Msg_OnlyMicrosoftSql", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_SolidWorks_Description() As String
            Get
                Return ResourceManager.GetString("Global_SolidWorks_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_SolidWorks_DisplayName() As String
            Get
                Return ResourceManager.GetString("Global_SolidWorks_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_Msg_CustomToleranceValueConversionFailed() As String
            Get
                Return ResourceManager.GetString("ImportOptions_Msg_CustomToleranceValueConversionFailed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_Msg_NoCustomToleranceValue() As String
            Get
                Return ResourceManager.GetString("ImportOptions_Msg_NoCustomToleranceValue", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_Msg_NoCustomToleranceValueInVariable() As String
            Get
                Return ResourceManager.GetString("ImportOptions_Msg_NoCustomToleranceValueInVariable", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenDoc_IgnoreNotifications_Description() As String
            Get
                Return ResourceManager.GetString("OpenDoc_IgnoreNotifications_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenDoc_IgnoreNotifications_DisplayName() As String
            Get
                Return ResourceManager.GetString("OpenDoc_IgnoreNotifications_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenDoc_Msg_FileCouldntBeOpened() As String
            Get
                Return ResourceManager.GetString("OpenDoc_Msg_FileCouldntBeOpened", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenDoc_Msg_FileCouldntBeOpenedWithError() As String
            Get
                Return ResourceManager.GetString("OpenDoc_Msg_FileCouldntBeOpenedWithError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenDoc_Msg_FileDoesntExist() As String
            Get
                Return ResourceManager.GetString("OpenDoc_Msg_FileDoesntExist", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenDoc_Msg_FileNotFoundError() As String
            Get
                Return ResourceManager.GetString("OpenDoc_Msg_FileNotFoundError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenDoc_Msg_FilePathIsIncorrect() As String
            Get
                Return ResourceManager.GetString("OpenDoc_Msg_FilePathIsIncorrect", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenSolidWorks_Msg_CouldntStartSolidWorks() As String
            Get
                Return ResourceManager.GetString("OpenSolidWorks_Msg_CouldntStartSolidWorks", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PropertyActions_Configuration_Description() As String
            Get
                Return ResourceManager.GetString("PropertyActions_Configuration_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PropertyActions_Configuration_DisplayName() As String
            Get
                Return ResourceManager.GetString("PropertyActions_Configuration_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PropertyActions_EvaluatedValue_Description() As String
            Get
                Return ResourceManager.GetString("PropertyActions_EvaluatedValue_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PropertyActions_EvaluatedValue_DisplayName() As String
            Get
                Return ResourceManager.GetString("PropertyActions_EvaluatedValue_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PropertyActions_Name_Description() As String
            Get
                Return ResourceManager.GetString("PropertyActions_Name_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PropertyActions_Name_DisplayName() As String
            Get
                Return ResourceManager.GetString("PropertyActions_Name_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PropertyActions_SolidWorks_Description() As String
            Get
                Return ResourceManager.GetString("PropertyActions_SolidWorks_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PropertyActions_Value_Description() As String
            Get
                Return ResourceManager.GetString("PropertyActions_Value_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PropertyActions_Value_DisplayName() As String
            Get
                Return ResourceManager.GetString("PropertyActions_Value_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ReadProperty_Description() As String
            Get
                Return ResourceManager.GetString("ReadProperty_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ReadProperty_Title() As String
            Get
                Return ResourceManager.GetString("ReadProperty_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RebuildDocument_Description() As String
            Get
                Return ResourceManager.GetString("RebuildDocument_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RebuildDocument_JustTopArea_Description() As String
            Get
                Return ResourceManager.GetString("RebuildDocument_JustTopArea_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RebuildDocument_JustTopArea_DisplayName() As String
            Get
                Return ResourceManager.GetString("RebuildDocument_JustTopArea_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RebuildDocument_Msg_ErrorRebuildingDocument() As String
            Get
                Return ResourceManager.GetString("RebuildDocument_Msg_ErrorRebuildingDocument", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RebuildDocument_Title() As String
            Get
                Return ResourceManager.GetString("RebuildDocument_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Resultlist_Datatable_DefaultValue() As String
            Get
                Return ResourceManager.GetString("Resultlist_Datatable_DefaultValue", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RunMacro_Description() As String
            Get
                Return ResourceManager.GetString("RunMacro_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RunMacro_Macro_Description() As String
            Get
                Return ResourceManager.GetString("RunMacro_Macro_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RunMacro_Macro_DisplayName() As String
            Get
                Return ResourceManager.GetString("RunMacro_Macro_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RunMacro_Module_Description() As String
            Get
                Return ResourceManager.GetString("RunMacro_Module_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RunMacro_Module_DisplayName() As String
            Get
                Return ResourceManager.GetString("RunMacro_Module_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RunMacro_Msg_MacroCouldntBeExecuted() As String
            Get
                Return ResourceManager.GetString("RunMacro_Msg_MacroCouldntBeExecuted", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RunMacro_Msg_MacroPathMustBeSubmitted() As String
            Get
                Return ResourceManager.GetString("RunMacro_Msg_MacroPathMustBeSubmitted", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RunMacro_Procedure_Description() As String
            Get
                Return ResourceManager.GetString("RunMacro_Procedure_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RunMacro_Procedure_DisplayName() As String
            Get
                Return ResourceManager.GetString("RunMacro_Procedure_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RunMacro_Title() As String
            Get
                Return ResourceManager.GetString("RunMacro_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SaveDoc_AvoidRebuild_Description() As String
            Get
                Return ResourceManager.GetString("SaveDoc_AvoidRebuild_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SaveDoc_AvoidRebuild_DisplayName() As String
            Get
                Return ResourceManager.GetString("SaveDoc_AvoidRebuild_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SaveDoc_Description() As String
            Get
                Return ResourceManager.GetString("SaveDoc_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SaveDoc_FilePath_Description() As String
            Get
                Return ResourceManager.GetString("SaveDoc_FilePath_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SaveDoc_FilePath_DisplayName() As String
            Get
                Return ResourceManager.GetString("SaveDoc_FilePath_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SaveDoc_Msg_CouldntSaveFileTo() As String
            Get
                Return ResourceManager.GetString("SaveDoc_Msg_CouldntSaveFileTo", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SaveDoc_PhasedDrawing_Description() As String
            Get
                Return ResourceManager.GetString("SaveDoc_PhasedDrawing_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SaveDoc_PhasedDrawing_DisplayName() As String
            Get
                Return ResourceManager.GetString("SaveDoc_PhasedDrawing_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SaveDoc_RefreshViews_Description() As String
            Get
                Return ResourceManager.GetString("SaveDoc_RefreshViews_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SaveDoc_RefreshViews_DisplayName() As String
            Get
                Return ResourceManager.GetString("SaveDoc_RefreshViews_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SaveDoc_SaveAsCopy_Description() As String
            Get
                Return ResourceManager.GetString("SaveDoc_SaveAsCopy_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SaveDoc_SaveAsCopy_DisplayName() As String
            Get
                Return ResourceManager.GetString("SaveDoc_SaveAsCopy_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SaveDoc_SaveReferences_Description() As String
            Get
                Return ResourceManager.GetString("SaveDoc_SaveReferences_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SaveDoc_SaveReferences_DisplayName() As String
            Get
                Return ResourceManager.GetString("SaveDoc_SaveReferences_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SaveDoc_Title() As String
            Get
                Return ResourceManager.GetString("SaveDoc_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SuppressComponent_Msg_NoComponent() As String
            Get
                Return ResourceManager.GetString("SuppressComponent_Msg_NoComponent", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SwitchConfiguration_Msg_NoValidConfigName() As String
            Get
                Return ResourceManager.GetString("SwitchConfiguration_Msg_NoValidConfigName", resourceCulture)
            End Get
        End Property

    End Class

End Namespace
