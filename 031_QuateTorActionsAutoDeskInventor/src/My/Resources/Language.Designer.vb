Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class Language

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend Sub New()
            MyBase.New
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("QuateTor.Actions.AutoDeskInventor.Language", GetType(Language).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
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

        Friend Shared ReadOnly Property BomTableToTempDb_BomTableTemplate_Description() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_BomTableTemplate_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_BomTableTemplate_DisplayName() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_BomTableTemplate_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_BomType_Description() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_BomType_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_BomType_DisplayName() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_BomType_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_BomType_Enum_IndentedNumberingTypeDetailed() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_BomType_Enum_IndentedNumberingTypeDetailed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_BomType_Enum_IndentedNumberingTypeDetailedDetailedCutList() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_BomType_Enum_IndentedNumberingTypeDetailedDetailedCutList", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_BomType_Enum_IndentedNumberingTypeFlat() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_BomType_Enum_IndentedNumberingTypeFlat", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_BomType_Enum_IndentedNumberingTypeFlatDetailedCutList() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_BomType_Enum_IndentedNumberingTypeFlatDetailedCutList", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_BomType_Enum_IndentedNumberingTypeNone() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_BomType_Enum_IndentedNumberingTypeNone", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_BomType_Enum_IndentedNumberingTypeNoneDetailedCutList() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_BomType_Enum_IndentedNumberingTypeNoneDetailedCutList", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_BomType_Enum_PartsOnly() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_BomType_Enum_PartsOnly", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_BomType_Enum_TopLevelOnly() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_BomType_Enum_TopLevelOnly", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_Category() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_Category", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_Category_CreateBomTable() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_Category_CreateBomTable", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_ColumnFilename_Description() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_ColumnFilename_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_ColumnFilename_DisplayName() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_ColumnFilename_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_ColumnPosition_Description() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_ColumnPosition_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_ColumnPosition_DisplayName() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_ColumnPosition_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_CreateBomTable_Description() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_CreateBomTable_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_CreateBomTable_DisplayName() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_CreateBomTable_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_CreateBomTable_Enum_Always() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_CreateBomTable_Enum_Always", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_CreateBomTable_Enum_Never() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_CreateBomTable_Enum_Never", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_CreateBomTable_Enum_Unavailable() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_CreateBomTable_Enum_Unavailable", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_CreateBomTable_Enum_UnavailableAndKeepAndDoNotChangeItemNumber() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_CreateBomTable_Enum_UnavailableAndKeepAndDoNotChangeItemNumber", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_Description() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_IntegratedSecurity_Description() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_IntegratedSecurity_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_IntegratedSecurity_DisplayName() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_IntegratedSecurity_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_MainAssemblyProperties_Description() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_MainAssemblyProperties_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_MainAssemblyProperties_DisplayName() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_MainAssemblyProperties_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_MetaDataAlias_Description() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_MetaDataAlias_Description", resourceCulture)
            End Get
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

        Friend Shared ReadOnly Property BomTableToTempDb_Msg_ConnectionError() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_Msg_ConnectionError", resourceCulture)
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

        Friend Shared ReadOnly Property BomTableToTempDb_Msg_WriteError() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_Msg_WriteError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_ParentChildAlias_Description() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_ParentChildAlias_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_ParentChildAlias_DisplayName() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_ParentChildAlias_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_PartConfigurationGrouping_Description() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_PartConfigurationGrouping_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_PartConfigurationGrouping_DisplayName() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_PartConfigurationGrouping_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_PartConfigurationGrouping_Enum_AllConfigurationOfSamePartAsOneItem() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_PartConfigurationGrouping_Enum_AllConfigurationOfSamePartAsOneItem", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_PartConfigurationGrouping_Enum_ConfigurationOfSamePartAsSeparateItem() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_PartConfigurationGrouping_Enum_ConfigurationOfSamePartAsSeparateItem", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_PartConfigurationGrouping_Enum_ConfigurationWithSameNameAsOneItem() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_PartConfigurationGrouping_Enum_ConfigurationWithSameNameAsOneItem", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_ProcessID_Description() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_ProcessID_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_ProcessID_DisplayName() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_ProcessID_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BomTableToTempDb_Title() As String
            Get
                Return ResourceManager.GetString("BomTableToTempDb_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ChangeLayerVisibleState_Description() As String
            Get
                Return ResourceManager.GetString("ChangeLayerVisibleState_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ChangeLayerVisibleState_Name_Description() As String
            Get
                Return ResourceManager.GetString("ChangeLayerVisibleState_Name_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ChangeLayerVisibleState_Name_DisplayName() As String
            Get
                Return ResourceManager.GetString("ChangeLayerVisibleState_Name_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ChangeLayerVisibleState_Show_Description() As String
            Get
                Return ResourceManager.GetString("ChangeLayerVisibleState_Show_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ChangeLayerVisibleState_Show_DisplayName() As String
            Get
                Return ResourceManager.GetString("ChangeLayerVisibleState_Show_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ChangeLayerVisibleState_Title() As String
            Get
                Return ResourceManager.GetString("ChangeLayerVisibleState_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CheckSolidWorks_Description() As String
            Get
                Return ResourceManager.GetString("CheckSolidWorks_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CheckSolidWorks_Msg_NoVariableForOK() As String
            Get
                Return ResourceManager.GetString("CheckSolidWorks_Msg_NoVariableForOK", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CheckSolidWorks_Ok_Description() As String
            Get
                Return ResourceManager.GetString("CheckSolidWorks_Ok_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CheckSolidWorks_Ok_DisplayName() As String
            Get
                Return ResourceManager.GetString("CheckSolidWorks_Ok_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CheckSolidWorks_Title() As String
            Get
                Return ResourceManager.GetString("CheckSolidWorks_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CloseAllDocuments_Description() As String
            Get
                Return ResourceManager.GetString("CloseAllDocuments_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CloseAllDocuments_singleFile_Description() As String
            Get
                Return ResourceManager.GetString("CloseAllDocuments_singleFile_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CloseAllDocuments_singleFile_DisplayName() As String
            Get
                Return ResourceManager.GetString("CloseAllDocuments_singleFile_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CloseAllDocuments_Title() As String
            Get
                Return ResourceManager.GetString("CloseAllDocuments_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CloseAllDocuments_Unsaved_Description() As String
            Get
                Return ResourceManager.GetString("CloseAllDocuments_Unsaved_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CloseAllDocuments_Unsaved_DisplayName() As String
            Get
                Return ResourceManager.GetString("CloseAllDocuments_Unsaved_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CloseSolidWorks_All_Description() As String
            Get
                Return ResourceManager.GetString("CloseSolidWorks_All_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CloseSolidWorks_All_DisplayName() As String
            Get
                Return ResourceManager.GetString("CloseSolidWorks_All_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CloseSolidWorks_Description() As String
            Get
                Return ResourceManager.GetString("CloseSolidWorks_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CloseSolidWorks_Msg_CouldntCloseSwx() As String
            Get
                Return ResourceManager.GetString("CloseSolidWorks_Msg_CouldntCloseSwx", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CloseSolidWorks_Title() As String
            Get
                Return ResourceManager.GetString("CloseSolidWorks_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CloseSolidWorks_WaitTime_Description() As String
            Get
                Return ResourceManager.GetString("CloseSolidWorks_WaitTime_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CloseSolidWorks_WaitTime_DisplayName() As String
            Get
                Return ResourceManager.GetString("CloseSolidWorks_WaitTime_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ComparePictures_ComparisonPicture_Description() As String
            Get
                Return ResourceManager.GetString("ComparePictures_ComparisonPicture_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ComparePictures_ComparisonPicture_DisplayName() As String
            Get
                Return ResourceManager.GetString("ComparePictures_ComparisonPicture_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ComparePictures_Description() As String
            Get
                Return ResourceManager.GetString("ComparePictures_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ComparePictures_Msg_PicWasNotSubmitted() As String
            Get
                Return ResourceManager.GetString("ComparePictures_Msg_PicWasNotSubmitted", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ComparePictures_OverlappingOfOriginal_Description() As String
            Get
                Return ResourceManager.GetString("ComparePictures_OverlappingOfOriginal_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ComparePictures_OverlappingOfOriginal_DisplayName() As String
            Get
                Return ResourceManager.GetString("ComparePictures_OverlappingOfOriginal_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ComparePictures_Pic1_Description() As String
            Get
                Return ResourceManager.GetString("ComparePictures_Pic1_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ComparePictures_Pic1_DisplayName() As String
            Get
                Return ResourceManager.GetString("ComparePictures_Pic1_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ComparePictures_Pic2_Description() As String
            Get
                Return ResourceManager.GetString("ComparePictures_Pic2_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ComparePictures_Pic2_DisplayName() As String
            Get
                Return ResourceManager.GetString("ComparePictures_Pic2_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ComparePictures_Title() As String
            Get
                Return ResourceManager.GetString("ComparePictures_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CreateTiff_CompressionType_Description() As String
            Get
                Return ResourceManager.GetString("CreateTiff_CompressionType_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CreateTiff_CompressionType_DisplayName() As String
            Get
                Return ResourceManager.GetString("CreateTiff_CompressionType_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CreateTiff_Description() As String
            Get
                Return ResourceManager.GetString("CreateTiff_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CreateTiff_Dpi_Description() As String
            Get
                Return ResourceManager.GetString("CreateTiff_Dpi_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CreateTiff_Dpi_DisplayName() As String
            Get
                Return ResourceManager.GetString("CreateTiff_Dpi_DisplayName", resourceCulture)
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

        Friend Shared ReadOnly Property CreateTiff_PictureType_Description() As String
            Get
                Return ResourceManager.GetString("CreateTiff_PictureType_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CreateTiff_PictureType_DisplayName() As String
            Get
                Return ResourceManager.GetString("CreateTiff_PictureType_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CreateTiff_SavePath_Description() As String
            Get
                Return ResourceManager.GetString("CreateTiff_SavePath_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CreateTiff_SavePath_DisplayName() As String
            Get
                Return ResourceManager.GetString("CreateTiff_SavePath_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CreateTiff_Title() As String
            Get
                Return ResourceManager.GetString("CreateTiff_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeleteProperty_Configuration_Description() As String
            Get
                Return ResourceManager.GetString("DeleteProperty_Configuration_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeleteProperty_Description() As String
            Get
                Return ResourceManager.GetString("DeleteProperty_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeleteProperty_Name_Description() As String
            Get
                Return ResourceManager.GetString("DeleteProperty_Name_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeleteProperty_Title() As String
            Get
                Return ResourceManager.GetString("DeleteProperty_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DesignChecker_AutoCorrect_Description() As String
            Get
                Return ResourceManager.GetString("DesignChecker_AutoCorrect_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DesignChecker_AutoCorrect_DisplayName() As String
            Get
                Return ResourceManager.GetString("DesignChecker_AutoCorrect_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DesignChecker_Category() As String
            Get
                Return ResourceManager.GetString("DesignChecker_Category", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DesignChecker_Description() As String
            Get
                Return ResourceManager.GetString("DesignChecker_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DesignChecker_ErrorCountCritical_Description() As String
            Get
                Return ResourceManager.GetString("DesignChecker_ErrorCountCritical_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DesignChecker_ErrorCountCritical_DisplayName() As String
            Get
                Return ResourceManager.GetString("DesignChecker_ErrorCountCritical_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DesignChecker_ErrorCountHigh_Description() As String
            Get
                Return ResourceManager.GetString("DesignChecker_ErrorCountHigh_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DesignChecker_ErrorCountHigh_DisplayName() As String
            Get
                Return ResourceManager.GetString("DesignChecker_ErrorCountHigh_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DesignChecker_ErrorCountLow_Description() As String
            Get
                Return ResourceManager.GetString("DesignChecker_ErrorCountLow_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DesignChecker_ErrorCountLow_DisplayName() As String
            Get
                Return ResourceManager.GetString("DesignChecker_ErrorCountLow_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DesignChecker_ErrorCountMedium_Description() As String
            Get
                Return ResourceManager.GetString("DesignChecker_ErrorCountMedium_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DesignChecker_ErrorCountMedium_DisplayName() As String
            Get
                Return ResourceManager.GetString("DesignChecker_ErrorCountMedium_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DesignChecker_ErrorCountTotal_Description() As String
            Get
                Return ResourceManager.GetString("DesignChecker_ErrorCountTotal_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DesignChecker_ErrorCountTotal_DisplayName() As String
            Get
                Return ResourceManager.GetString("DesignChecker_ErrorCountTotal_DisplayName", resourceCulture)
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

        Friend Shared ReadOnly Property DesignChecker_ReportDirectory_Description() As String
            Get
                Return ResourceManager.GetString("DesignChecker_ReportDirectory_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DesignChecker_ReportDirectory_DisplayName() As String
            Get
                Return ResourceManager.GetString("DesignChecker_ReportDirectory_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DesignChecker_ReportDirectory_Filter() As String
            Get
                Return ResourceManager.GetString("DesignChecker_ReportDirectory_Filter", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DesignChecker_ReportDirectory_Title() As String
            Get
                Return ResourceManager.GetString("DesignChecker_ReportDirectory_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DesignChecker_StandardFile_Description() As String
            Get
                Return ResourceManager.GetString("DesignChecker_StandardFile_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DesignChecker_StandardFile_DisplayName() As String
            Get
                Return ResourceManager.GetString("DesignChecker_StandardFile_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DesignChecker_Title() As String
            Get
                Return ResourceManager.GetString("DesignChecker_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GetComponents_Components_Description() As String
            Get
                Return ResourceManager.GetString("GetComponents_Components_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GetComponents_Components_DisplayName() As String
            Get
                Return ResourceManager.GetString("GetComponents_Components_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GetComponents_Description() As String
            Get
                Return ResourceManager.GetString("GetComponents_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GetComponents_Title() As String
            Get
                Return ResourceManager.GetString("GetComponents_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GetComponents_TopLevelOnly_Description() As String
            Get
                Return ResourceManager.GetString("GetComponents_TopLevelOnly_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GetComponents_TopLevelOnly_DisplayName() As String
            Get
                Return ResourceManager.GetString("GetComponents_TopLevelOnly_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GetConfigurations_Configurations_Description() As String
            Get
                Return ResourceManager.GetString("GetConfigurations_Configurations_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GetConfigurations_Configurations_DisplayName() As String
            Get
                Return ResourceManager.GetString("GetConfigurations_Configurations_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GetConfigurations_Description() As String
            Get
                Return ResourceManager.GetString("GetConfigurations_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GetConfigurations_Title() As String
            Get
                Return ResourceManager.GetString("GetConfigurations_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GetOpenSolidWorks_Description() As String
            Get
                Return ResourceManager.GetString("GetOpenSolidWorks_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GetOpenSolidWorks_Msg_NoOpenSwxFound() As String
            Get
                Return ResourceManager.GetString("GetOpenSolidWorks_Msg_NoOpenSwxFound", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GetOpenSolidWorks_Title() As String
            Get
                Return ResourceManager.GetString("GetOpenSolidWorks_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GetPIDFromSWX_Description() As String
            Get
                Return ResourceManager.GetString("GetPIDFromSWX_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GetPIDFromSWX_Msg_VariableNameNotSubmitted() As String
            Get
                Return ResourceManager.GetString("GetPIDFromSWX_Msg_VariableNameNotSubmitted", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GetPIDFromSWX_Title() As String
            Get
                Return ResourceManager.GetString("GetPIDFromSWX_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GetPIDFromSWX_Variable_Description() As String
            Get
                Return ResourceManager.GetString("GetPIDFromSWX_Variable_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GetPIDFromSWX_Variable_DisplayName() As String
            Get
                Return ResourceManager.GetString("GetPIDFromSWX_Variable_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Gloabl_Msg_NoDocument() As String
            Get
                Return ResourceManager.GetString("Gloabl_Msg_NoDocument", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Category_Datasource() As String
            Get
                Return ResourceManager.GetString("Global_Category_Datasource", resourceCulture)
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

        Friend Shared ReadOnly Property Global_Category_SqlInput() As String
            Get
                Return ResourceManager.GetString("Global_Category_SqlInput", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Datasource_DefaultValue() As String
            Get
                Return ResourceManager.GetString("Global_Datasource_DefaultValue", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Datasource_Description() As String
            Get
                Return ResourceManager.GetString("Global_Datasource_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Datasource_DisplayName() As String
            Get
                Return ResourceManager.GetString("Global_Datasource_DisplayName", resourceCulture)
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

        Friend Shared ReadOnly Property Global_Msg_CouldntSpecifyFiletype() As String
            Get
                Return ResourceManager.GetString("Global_Msg_CouldntSpecifyFiletype", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_FilePropertyCouldNotBeDeleted() As String
            Get
                Return ResourceManager.GetString("Global_Msg_FilePropertyCouldNotBeDeleted", resourceCulture)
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

        Friend Shared ReadOnly Property Global_Msg_NewNameEmptyException() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NewNameEmptyException", resourceCulture)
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

        Friend Shared ReadOnly Property Global_Str_VariableForSolidWorks() As String
            Get
                Return ResourceManager.GetString("Global_Str_VariableForSolidWorks", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_TreeCategory_Analyse() As String
            Get
                Return ResourceManager.GetString("Global_TreeCategory_Analyse", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_TreeCategory_Options() As String
            Get
                Return ResourceManager.GetString("Global_TreeCategory_Options", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_UseAliasSets_Description() As String
            Get
                Return ResourceManager.GetString("Global_UseAliasSets_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_UseAliasSets_DisplayName() As String
            Get
                Return ResourceManager.GetString("Global_UseAliasSets_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_AutoRunImportDiagnostics_Description() As String
            Get
                Return ResourceManager.GetString("ImportOptions_AutoRunImportDiagnostics_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_AutoRunImportDiagnostics_DisplayName() As String
            Get
                Return ResourceManager.GetString("ImportOptions_AutoRunImportDiagnostics_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_Category() As String
            Get
                Return ResourceManager.GetString("ImportOptions_Category", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_Category_General() As String
            Get
                Return ResourceManager.GetString("ImportOptions_Category_General", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_Category_NX() As String
            Get
                Return ResourceManager.GetString("ImportOptions_Category_NX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_Category_STEP() As String
            Get
                Return ResourceManager.GetString("ImportOptions_Category_STEP", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_Category_Unit() As String
            Get
                Return ResourceManager.GetString("ImportOptions_Category_Unit", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_CheckAndRepair_Description() As String
            Get
                Return ResourceManager.GetString("ImportOptions_CheckAndRepair_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_CheckAndRepair_DisplayName() As String
            Get
                Return ResourceManager.GetString("ImportOptions_CheckAndRepair_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_CustomizedImportTolerance_Description() As String
            Get
                Return ResourceManager.GetString("ImportOptions_CustomizedImportTolerance_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_CustomizedImportTolerance_DisplayName() As String
            Get
                Return ResourceManager.GetString("ImportOptions_CustomizedImportTolerance_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_CustomToleranceValue_Description() As String
            Get
                Return ResourceManager.GetString("ImportOptions_CustomToleranceValue_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_CustomToleranceValue_DisplayName() As String
            Get
                Return ResourceManager.GetString("ImportOptions_CustomToleranceValue_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_Description() As String
            Get
                Return ResourceManager.GetString("ImportOptions_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_GeneralImportAs3DCurves_Enum_Resolved() As String
            Get
                Return ResourceManager.GetString("ImportOptions_GeneralImportAs3DCurves_Enum_Resolved", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_GeneralImportAsSketches_Enum_Resolved() As String
            Get
                Return ResourceManager.GetString("ImportOptions_GeneralImportAsSketches_Enum_Resolved", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_GeneralImportDocumentTemplateSpecifiedUnit_Enum_Resolved() As String
            Get
                Return ResourceManager.GetString("ImportOptions_GeneralImportDocumentTemplateSpecifiedUnit_Enum_Resolved", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_GeneralImportDoNotKnit_Enum_Resolved() As String
            Get
                Return ResourceManager.GetString("ImportOptions_GeneralImportDoNotKnit_Enum_Resolved", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_GeneralImportFileSpecifiedUnit_Enum_Resolved() As String
            Get
                Return ResourceManager.GetString("ImportOptions_GeneralImportFileSpecifiedUnit_Enum_Resolved", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_GeneralImportKnitSurfaces_Enum_Resolved() As String
            Get
                Return ResourceManager.GetString("ImportOptions_GeneralImportKnitSurfaces_Enum_Resolved", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_GeneralImportTryFormingSolids_Enum_Resolved() As String
            Get
                Return ResourceManager.GetString("ImportOptions_GeneralImportTryFormingSolids_Enum_Resolved", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_ImportFreeCurveOptions_Description() As String
            Get
                Return ResourceManager.GetString("ImportOptions_ImportFreeCurveOptions_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_ImportFreeCurveOptions_DisplayName() As String
            Get
                Return ResourceManager.GetString("ImportOptions_ImportFreeCurveOptions_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_ImportFreeCurves_Description() As String
            Get
                Return ResourceManager.GetString("ImportOptions_ImportFreeCurves_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_ImportFreeCurves_DisplayName() As String
            Get
                Return ResourceManager.GetString("ImportOptions_ImportFreeCurves_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_ImportSolidSurface_Description() As String
            Get
                Return ResourceManager.GetString("ImportOptions_ImportSolidSurface_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_ImportSolidSurface_DisplayName() As String
            Get
                Return ResourceManager.GetString("ImportOptions_ImportSolidSurface_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_ImportStepConfigData_Description() As String
            Get
                Return ResourceManager.GetString("ImportOptions_ImportStepConfigData_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_ImportStepConfigData_DisplayName() As String
            Get
                Return ResourceManager.GetString("ImportOptions_ImportStepConfigData_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_ImportUGToolBodies_Description() As String
            Get
                Return ResourceManager.GetString("ImportOptions_ImportUGToolBodies_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_ImportUGToolBodies_DisplayName() As String
            Get
                Return ResourceManager.GetString("ImportOptions_ImportUGToolBodies_DisplayName", resourceCulture)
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

        Friend Shared ReadOnly Property ImportOptions_MultBodyAsPart_Description() As String
            Get
                Return ResourceManager.GetString("ImportOptions_MultBodyAsPart_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_MultBodyAsPart_DisplayName() As String
            Get
                Return ResourceManager.GetString("ImportOptions_MultBodyAsPart_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_SpecifiedUnit_Description() As String
            Get
                Return ResourceManager.GetString("ImportOptions_SpecifiedUnit_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_SpecifiedUnit_DisplayName() As String
            Get
                Return ResourceManager.GetString("ImportOptions_SpecifiedUnit_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_SurfaceSolidEntityOptions_Description() As String
            Get
                Return ResourceManager.GetString("ImportOptions_SurfaceSolidEntityOptions_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_SurfaceSolidEntityOptions_DisplayName() As String
            Get
                Return ResourceManager.GetString("ImportOptions_SurfaceSolidEntityOptions_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_Title() As String
            Get
                Return ResourceManager.GetString("ImportOptions_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_UseBrep_Description() As String
            Get
                Return ResourceManager.GetString("ImportOptions_UseBrep_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportOptions_UseBrep_DisplayName() As String
            Get
                Return ResourceManager.GetString("ImportOptions_UseBrep_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenDoc_Category() As String
            Get
                Return ResourceManager.GetString("OpenDoc_Category", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenDoc_Description() As String
            Get
                Return ResourceManager.GetString("OpenDoc_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenDoc_FilePath_Description() As String
            Get
                Return ResourceManager.GetString("OpenDoc_FilePath_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenDoc_FilePath_DialogFilter() As String
            Get
                Return ResourceManager.GetString("OpenDoc_FilePath_DialogFilter", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenDoc_FilePath_DialogTitle() As String
            Get
                Return ResourceManager.GetString("OpenDoc_FilePath_DialogTitle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenDoc_FilePath_DisplayName() As String
            Get
                Return ResourceManager.GetString("OpenDoc_FilePath_DisplayName", resourceCulture)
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

        Friend Shared ReadOnly Property OpenDoc_Msg_FileDoesntExist() As String
            Get
                Return ResourceManager.GetString("OpenDoc_Msg_FileDoesntExist", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenDoc_Msg_FilePathIsIncorrect() As String
            Get
                Return ResourceManager.GetString("OpenDoc_Msg_FilePathIsIncorrect", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenDoc_OpenMode_Description() As String
            Get
                Return ResourceManager.GetString("OpenDoc_OpenMode_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenDoc_OpenMode_DisplayName() As String
            Get
                Return ResourceManager.GetString("OpenDoc_OpenMode_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenDoc_OpenMode_Enum_LargeDesignReview() As String
            Get
                Return ResourceManager.GetString("OpenDoc_OpenMode_Enum_LargeDesignReview", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenDoc_OpenMode_Enum_LightWeight() As String
            Get
                Return ResourceManager.GetString("OpenDoc_OpenMode_Enum_LightWeight", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenDoc_OpenMode_Enum_QuickView() As String
            Get
                Return ResourceManager.GetString("OpenDoc_OpenMode_Enum_QuickView", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenDoc_OpenMode_Enum_Resolved() As String
            Get
                Return ResourceManager.GetString("OpenDoc_OpenMode_Enum_Resolved", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenDoc_ReadOnly_Description() As String
            Get
                Return ResourceManager.GetString("OpenDoc_ReadOnly_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenDoc_ReadOnly_DisplayName() As String
            Get
                Return ResourceManager.GetString("OpenDoc_ReadOnly_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenDoc_Title() As String
            Get
                Return ResourceManager.GetString("OpenDoc_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenSolidWorks_Description() As String
            Get
                Return ResourceManager.GetString("OpenSolidWorks_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenSolidWorks_LoadAddins_Description() As String
            Get
                Return ResourceManager.GetString("OpenSolidWorks_LoadAddins_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenSolidWorks_LoadAddins_DisplayName() As String
            Get
                Return ResourceManager.GetString("OpenSolidWorks_LoadAddins_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenSolidWorks_Msg_CouldntStartSolidWorks() As String
            Get
                Return ResourceManager.GetString("OpenSolidWorks_Msg_CouldntStartSolidWorks", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenSolidWorks_Title() As String
            Get
                Return ResourceManager.GetString("OpenSolidWorks_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenSolidWorks_Version_Description() As String
            Get
                Return ResourceManager.GetString("OpenSolidWorks_Version_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenSolidWorks_Version_DisplayName() As String
            Get
                Return ResourceManager.GetString("OpenSolidWorks_Version_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PDFExportoptions_Description() As String
            Get
                Return ResourceManager.GetString("PDFExportoptions_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PDFExportoptions_EmbedFonts_Description() As String
            Get
                Return ResourceManager.GetString("PDFExportoptions_EmbedFonts_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PDFExportoptions_EmbedFonts_DisplayName() As String
            Get
                Return ResourceManager.GetString("PDFExportoptions_EmbedFonts_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PDFExportoptions_HighQuality_Description() As String
            Get
                Return ResourceManager.GetString("PDFExportoptions_HighQuality_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PDFExportoptions_HighQuality_DisplayName() As String
            Get
                Return ResourceManager.GetString("PDFExportoptions_HighQuality_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PDFExportoptions_InColour_Description() As String
            Get
                Return ResourceManager.GetString("PDFExportoptions_InColour_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PDFExportoptions_InColour_DisplayName() As String
            Get
                Return ResourceManager.GetString("PDFExportoptions_InColour_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PDFExportoptions_PrintHeader_Description() As String
            Get
                Return ResourceManager.GetString("PDFExportoptions_PrintHeader_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PDFExportoptions_PrintHeader_DisplayName() As String
            Get
                Return ResourceManager.GetString("PDFExportoptions_PrintHeader_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PDFExportoptions_PrintLineWeights_Description() As String
            Get
                Return ResourceManager.GetString("PDFExportoptions_PrintLineWeights_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PDFExportoptions_PrintLineWeights_DisplayName() As String
            Get
                Return ResourceManager.GetString("PDFExportoptions_PrintLineWeights_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PDFExportoptions_Title() As String
            Get
                Return ResourceManager.GetString("PDFExportoptions_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PropertyActions_Category() As String
            Get
                Return ResourceManager.GetString("PropertyActions_Category", resourceCulture)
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

        Friend Shared ReadOnly Property PropertyActions_CustomPropertyType_Enum_Date() As String
            Get
                Return ResourceManager.GetString("PropertyActions_CustomPropertyType_Enum_Date", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PropertyActions_CustomPropertyType_Enum_Double() As String
            Get
                Return ResourceManager.GetString("PropertyActions_CustomPropertyType_Enum_Double", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PropertyActions_CustomPropertyType_Enum_Integer() As String
            Get
                Return ResourceManager.GetString("PropertyActions_CustomPropertyType_Enum_Integer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PropertyActions_CustomPropertyType_Enum_Text() As String
            Get
                Return ResourceManager.GetString("PropertyActions_CustomPropertyType_Enum_Text", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PropertyActions_CustomPropertyType_Enum_Unknown() As String
            Get
                Return ResourceManager.GetString("PropertyActions_CustomPropertyType_Enum_Unknown", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PropertyActions_CustomPropertyType_Enum_YesNo() As String
            Get
                Return ResourceManager.GetString("PropertyActions_CustomPropertyType_Enum_YesNo", resourceCulture)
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

        Friend Shared ReadOnly Property PropertyActions_Exclusion_Description() As String
            Get
                Return ResourceManager.GetString("PropertyActions_Exclusion_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PropertyActions_Exclusion_DisplayName() As String
            Get
                Return ResourceManager.GetString("PropertyActions_Exclusion_DisplayName", resourceCulture)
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

        Friend Shared ReadOnly Property PropertyActions_NewName_Description() As String
            Get
                Return ResourceManager.GetString("PropertyActions_NewName_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PropertyActions_NewName_DisplayName() As String
            Get
                Return ResourceManager.GetString("PropertyActions_NewName_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PropertyActions_SolidWorks_Description() As String
            Get
                Return ResourceManager.GetString("PropertyActions_SolidWorks_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PropertyActions_SolidWorks_DisplayName() As String
            Get
                Return ResourceManager.GetString("PropertyActions_SolidWorks_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PropertyActions_Type_Description() As String
            Get
                Return ResourceManager.GetString("PropertyActions_Type_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PropertyActions_Type_DisplayName() As String
            Get
                Return ResourceManager.GetString("PropertyActions_Type_DisplayName", resourceCulture)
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

        Friend Shared ReadOnly Property RenameProperty_Description() As String
            Get
                Return ResourceManager.GetString("RenameProperty_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RenameProperty_Title() As String
            Get
                Return ResourceManager.GetString("RenameProperty_Title", resourceCulture)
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

        Friend Shared ReadOnly Property SolidWorksApplication_Category() As String
            Get
                Return ResourceManager.GetString("SolidWorksApplication_Category", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StepExportoptions_Category() As String
            Get
                Return ResourceManager.GetString("StepExportoptions_Category", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StepExportoptions_Description() As String
            Get
                Return ResourceManager.GetString("StepExportoptions_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StepExportoptions_ExportEDCurveFeat_Description() As String
            Get
                Return ResourceManager.GetString("StepExportoptions_ExportEDCurveFeat_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StepExportoptions_ExportEDCurveFeat_Displayname() As String
            Get
                Return ResourceManager.GetString("StepExportoptions_ExportEDCurveFeat_Displayname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StepExportoptions_ExportProperties_Description() As String
            Get
                Return ResourceManager.GetString("StepExportoptions_ExportProperties_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StepExportoptions_ExportProperties_Displayname() As String
            Get
                Return ResourceManager.GetString("StepExportoptions_ExportProperties_Displayname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StepExportoptions_ExportSketchElements_Displayname() As String
            Get
                Return ResourceManager.GetString("StepExportoptions_ExportSketchElements_Displayname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StepExportoptions_Exportstyle_Description() As String
            Get
                Return ResourceManager.GetString("StepExportoptions_Exportstyle_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StepExportoptions_Exportstyle_Displayname() As String
            Get
                Return ResourceManager.GetString("StepExportoptions_Exportstyle_Displayname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StepExportoptions_SplitPeriodicFaces_Description() As String
            Get
                Return ResourceManager.GetString("StepExportoptions_SplitPeriodicFaces_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StepExportoptions_SplitPeriodicFaces_Displayname() As String
            Get
                Return ResourceManager.GetString("StepExportoptions_SplitPeriodicFaces_Displayname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StepExportoptions_StepAp203_Displayname() As String
            Get
                Return ResourceManager.GetString("StepExportoptions_StepAp203_Displayname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StepExportoptions_StepAp214_Displayname() As String
            Get
                Return ResourceManager.GetString("StepExportoptions_StepAp214_Displayname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StepExportoptions_Surfacegeometry_Displayname() As String
            Get
                Return ResourceManager.GetString("StepExportoptions_Surfacegeometry_Displayname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StepExportoptions_Title() As String
            Get
                Return ResourceManager.GetString("StepExportoptions_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StepExportoptions_Version_Description() As String
            Get
                Return ResourceManager.GetString("StepExportoptions_Version_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StepExportoptions_Version_Displayname() As String
            Get
                Return ResourceManager.GetString("StepExportoptions_Version_Displayname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StepExportoptions_WireFrame_Displayname() As String
            Get
                Return ResourceManager.GetString("StepExportoptions_WireFrame_Displayname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SuppressComponent_Msg_NoComponent() As String
            Get
                Return ResourceManager.GetString("SuppressComponent_Msg_NoComponent", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SuppressComponents_Component_Description() As String
            Get
                Return ResourceManager.GetString("SuppressComponents_Component_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SuppressComponents_Component_DisplayName() As String
            Get
                Return ResourceManager.GetString("SuppressComponents_Component_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SuppressComponents_Description() As String
            Get
                Return ResourceManager.GetString("SuppressComponents_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SuppressComponents_FullyLightweight_Displayname() As String
            Get
                Return ResourceManager.GetString("SuppressComponents_FullyLightweight_Displayname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SuppressComponents_FullyResolved_Displayname() As String
            Get
                Return ResourceManager.GetString("SuppressComponents_FullyResolved_Displayname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SuppressComponents_Lightweight_Displayname() As String
            Get
                Return ResourceManager.GetString("SuppressComponents_Lightweight_Displayname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SuppressComponents_Resolved_Displayname() As String
            Get
                Return ResourceManager.GetString("SuppressComponents_Resolved_Displayname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SuppressComponents_Suppressed_Displayname() As String
            Get
                Return ResourceManager.GetString("SuppressComponents_Suppressed_Displayname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SuppressComponents_SuppressionState_Description() As String
            Get
                Return ResourceManager.GetString("SuppressComponents_SuppressionState_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SuppressComponents_SuppressionState_DisplayName() As String
            Get
                Return ResourceManager.GetString("SuppressComponents_SuppressionState_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SuppressComponents_Title() As String
            Get
                Return ResourceManager.GetString("SuppressComponents_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SwitchConfiguration_Configuration_Description() As String
            Get
                Return ResourceManager.GetString("SwitchConfiguration_Configuration_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SwitchConfiguration_Configuration_DisplayName() As String
            Get
                Return ResourceManager.GetString("SwitchConfiguration_Configuration_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SwitchConfiguration_Description() As String
            Get
                Return ResourceManager.GetString("SwitchConfiguration_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SwitchConfiguration_Msg_NoValidConfigName() As String
            Get
                Return ResourceManager.GetString("SwitchConfiguration_Msg_NoValidConfigName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SwitchConfiguration_Title() As String
            Get
                Return ResourceManager.GetString("SwitchConfiguration_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SwxVersion_Description() As String
            Get
                Return ResourceManager.GetString("SwxVersion_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WriteProperty_Description() As String
            Get
                Return ResourceManager.GetString("WriteProperty_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WriteProperty_Title() As String
            Get
                Return ResourceManager.GetString("WriteProperty_Title", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
