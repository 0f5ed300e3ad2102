Option Strict On
Option Explicit On


Namespace My.Resources
    
    '''<summary>
    '''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class Language
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("QuateTor.Actions.SWOOD.Language", GetType(Language).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
        '''  Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Public Shared ReadOnly Property AmsPostprocessor_Description() As String
            Get
                Return ResourceManager.GetString("AmsPostprocessor_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AmsPostprocessor_ExportFile_Description() As String
            Get
                Return ResourceManager.GetString("AmsPostprocessor_ExportFile_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AmsPostprocessor_ExportFile_DisplayName() As String
            Get
                Return ResourceManager.GetString("AmsPostprocessor_ExportFile_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AmsPostprocessor_Title() As String
            Get
                Return ResourceManager.GetString("AmsPostprocessor_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomImport_BomTableMainAssemblyProperties_Description() As String
            Get
                Return ResourceManager.GetString("BomImport_BomTableMainAssemblyProperties_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomImport_BomTableMainAssemblyProperties_DisplayName() As String
            Get
                Return ResourceManager.GetString("BomImport_BomTableMainAssemblyProperties_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomImport_BomTableMetaDataAlias_Description() As String
            Get
                Return ResourceManager.GetString("BomImport_BomTableMetaDataAlias_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomImport_BomTableMetaDataAlias_DisplayName() As String
            Get
                Return ResourceManager.GetString("BomImport_BomTableMetaDataAlias_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomImport_BomTableParentChildAlias_Description() As String
            Get
                Return ResourceManager.GetString("BomImport_BomTableParentChildAlias_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomImport_BomTableParentChildAlias_DisplayName() As String
            Get
                Return ResourceManager.GetString("BomImport_BomTableParentChildAlias_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomImport_BomTableTemplate_Description() As String
            Get
                Return ResourceManager.GetString("BomImport_BomTableTemplate_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomImport_BomTableTemplate_DisplayName() As String
            Get
                Return ResourceManager.GetString("BomImport_BomTableTemplate_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomImport_BomType_Description() As String
            Get
                Return ResourceManager.GetString("BomImport_BomType_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomImport_BomType_DisplayName() As String
            Get
                Return ResourceManager.GetString("BomImport_BomType_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomImport_BomType_Enum_IndentedNumberingTypeDetailed() As String
            Get
                Return ResourceManager.GetString("BomImport_BomType_Enum_IndentedNumberingTypeDetailed", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomImport_BomType_Enum_IndentedNumberingTypeFlat() As String
            Get
                Return ResourceManager.GetString("BomImport_BomType_Enum_IndentedNumberingTypeFlat", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomImport_BomType_Enum_IndentedNumberingTypeNone() As String
            Get
                Return ResourceManager.GetString("BomImport_BomType_Enum_IndentedNumberingTypeNone", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomImport_BomType_Enum_PartsOnly() As String
            Get
                Return ResourceManager.GetString("BomImport_BomType_Enum_PartsOnly", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomImport_BomType_Enum_TopLevelOnly() As String
            Get
                Return ResourceManager.GetString("BomImport_BomType_Enum_TopLevelOnly", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomImport_Category_SolidWorks() As String
            Get
                Return ResourceManager.GetString("BomImport_Category_SolidWorks", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomImport_CreateBomTable_Description() As String
            Get
                Return ResourceManager.GetString("BomImport_CreateBomTable_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomImport_CreateBomTable_DisplayName() As String
            Get
                Return ResourceManager.GetString("BomImport_CreateBomTable_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomImport_CreateBomTable_Enum_Always() As String
            Get
                Return ResourceManager.GetString("BomImport_CreateBomTable_Enum_Always", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomImport_CreateBomTable_Enum_Never() As String
            Get
                Return ResourceManager.GetString("BomImport_CreateBomTable_Enum_Never", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomImport_CreateBomTable_Enum_Unavailable() As String
            Get
                Return ResourceManager.GetString("BomImport_CreateBomTable_Enum_Unavailable", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomImport_DeleteSwoodMetaData_Description() As String
            Get
                Return ResourceManager.GetString("BomImport_DeleteSwoodMetaData_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomImport_DeleteSwoodMetaData_DisplayName() As String
            Get
                Return ResourceManager.GetString("BomImport_DeleteSwoodMetaData_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomImport_Description() As String
            Get
                Return ResourceManager.GetString("BomImport_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomImport_Msg_Error() As String
            Get
                Return ResourceManager.GetString("BomImport_Msg_Error", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomImport_PartConfigurationGrouping_Description() As String
            Get
                Return ResourceManager.GetString("BomImport_PartConfigurationGrouping_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomImport_PartConfigurationGrouping_DisplayName() As String
            Get
                Return ResourceManager.GetString("BomImport_PartConfigurationGrouping_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomImport_PartConfigurationGrouping_Enum_AllConfigurationOfSamePartAsOneItem() As String
            Get
                Return ResourceManager.GetString("BomImport_PartConfigurationGrouping_Enum_AllConfigurationOfSamePartAsOneItem", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomImport_PartConfigurationGrouping_Enum_ConfigurationOfSamePartAsSeparateItem() As String
            Get
                Return ResourceManager.GetString("BomImport_PartConfigurationGrouping_Enum_ConfigurationOfSamePartAsSeparateItem", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomImport_PartConfigurationGrouping_Enum_ConfigurationWithSameNameAsOneItem() As String
            Get
                Return ResourceManager.GetString("BomImport_PartConfigurationGrouping_Enum_ConfigurationWithSameNameAsOneItem", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomImport_ReportPath_Description() As String
            Get
                Return ResourceManager.GetString("BomImport_ReportPath_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomImport_ReportPath_DisplayName() As String
            Get
                Return ResourceManager.GetString("BomImport_ReportPath_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomImport_Title() As String
            Get
                Return ResourceManager.GetString("BomImport_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomMerge_Description() As String
            Get
                Return ResourceManager.GetString("BomMerge_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomMerge_DpsTaskId_Description() As String
            Get
                Return ResourceManager.GetString("BomMerge_DpsTaskId_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomMerge_DpsTaskId_DisplayName() As String
            Get
                Return ResourceManager.GetString("BomMerge_DpsTaskId_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomMerge_DpsTaskId1_Description() As String
            Get
                Return ResourceManager.GetString("BomMerge_DpsTaskId1_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomMerge_DpsTaskId1_DisplayName() As String
            Get
                Return ResourceManager.GetString("BomMerge_DpsTaskId1_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomMerge_DpsTaskId2_Description() As String
            Get
                Return ResourceManager.GetString("BomMerge_DpsTaskId2_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomMerge_DpsTaskId2_DisplayName() As String
            Get
                Return ResourceManager.GetString("BomMerge_DpsTaskId2_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomMerge_Index_Description() As String
            Get
                Return ResourceManager.GetString("BomMerge_Index_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomMerge_Index_DisplayName() As String
            Get
                Return ResourceManager.GetString("BomMerge_Index_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomMerge_MetaDataAlias1_Description() As String
            Get
                Return ResourceManager.GetString("BomMerge_MetaDataAlias1_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomMerge_MetaDataAlias1_DisplayName() As String
            Get
                Return ResourceManager.GetString("BomMerge_MetaDataAlias1_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomMerge_MetaDataAlias2_Description() As String
            Get
                Return ResourceManager.GetString("BomMerge_MetaDataAlias2_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomMerge_MetaDataAlias2_DisplayName() As String
            Get
                Return ResourceManager.GetString("BomMerge_MetaDataAlias2_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomMerge_Msg_AliasSetNameNotFound() As String
            Get
                Return ResourceManager.GetString("BomMerge_Msg_AliasSetNameNotFound", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomMerge_Msg_AliasSetNotFound() As String
            Get
                Return ResourceManager.GetString("BomMerge_Msg_AliasSetNotFound", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomMerge_Title() As String
            Get
                Return ResourceManager.GetString("BomMerge_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomMerge2_Description() As String
            Get
                Return ResourceManager.GetString("BomMerge2_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomMerge2_DpsTaskId_Description() As String
            Get
                Return ResourceManager.GetString("BomMerge2_DpsTaskId_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomMerge2_DpsTaskId_DisplayName() As String
            Get
                Return ResourceManager.GetString("BomMerge2_DpsTaskId_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomMerge2_DpsTaskIdSwood_Description() As String
            Get
                Return ResourceManager.GetString("BomMerge2_DpsTaskIdSwood_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomMerge2_DpsTaskIdSwood_DisplayName() As String
            Get
                Return ResourceManager.GetString("BomMerge2_DpsTaskIdSwood_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomMerge2_DpsTaskIdSwx_Description() As String
            Get
                Return ResourceManager.GetString("BomMerge2_DpsTaskIdSwx_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomMerge2_DpsTaskIdSwx_DisplayName() As String
            Get
                Return ResourceManager.GetString("BomMerge2_DpsTaskIdSwx_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomMerge2_Title() As String
            Get
                Return ResourceManager.GetString("BomMerge2_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomXmlExport2_Description() As String
            Get
                Return ResourceManager.GetString("BomXmlExport2_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomXmlExport2_Title() As String
            Get
                Return ResourceManager.GetString("BomXmlExport2_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomXmlImport2_Description() As String
            Get
                Return ResourceManager.GetString("BomXmlImport2_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomXmlImport2_Title() As String
            Get
                Return ResourceManager.GetString("BomXmlImport2_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomXmlImport2_XmlFile_Description() As String
            Get
                Return ResourceManager.GetString("BomXmlImport2_XmlFile_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BomXmlImport2_XmlFile_DisplayName() As String
            Get
                Return ResourceManager.GetString("BomXmlImport2_XmlFile_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreateReport_CncPrograms_Description() As String
            Get
                Return ResourceManager.GetString("CreateReport_CncPrograms_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreateReport_CncPrograms_DisplayName() As String
            Get
                Return ResourceManager.GetString("CreateReport_CncPrograms_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreateReport_Description() As String
            Get
                Return ResourceManager.GetString("CreateReport_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreateReport_ExportPath_Description() As String
            Get
                Return ResourceManager.GetString("CreateReport_ExportPath_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreateReport_ExportPath_DisplayName() As String
            Get
                Return ResourceManager.GetString("CreateReport_ExportPath_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreateReport_Feedback_Description() As String
            Get
                Return ResourceManager.GetString("CreateReport_Feedback_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreateReport_Feedback_DisplayName() As String
            Get
                Return ResourceManager.GetString("CreateReport_Feedback_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreateReport_Msg_CantDeactivateSwoodCam() As String
            Get
                Return ResourceManager.GetString("CreateReport_Msg_CantDeactivateSwoodCam", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreateReport_Msg_ExportPathMustBeSubmitted() As String
            Get
                Return ResourceManager.GetString("CreateReport_Msg_ExportPathMustBeSubmitted", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreateReport_Msg_NoActiveSwoodAddin() As String
            Get
                Return ResourceManager.GetString("CreateReport_Msg_NoActiveSwoodAddin", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreateReport_Msg_NoExportPathInVariable() As String
            Get
                Return ResourceManager.GetString("CreateReport_Msg_NoExportPathInVariable", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreateReport_Run_DirectoryNotExists() As String
            Get
                Return ResourceManager.GetString("CreateReport_Run_DirectoryNotExists", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreateReport_Title() As String
            Get
                Return ResourceManager.GetString("CreateReport_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreateReport_UserInteraction_Description() As String
            Get
                Return ResourceManager.GetString("CreateReport_UserInteraction_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreateReport_UserInteraction_DisplayName() As String
            Get
                Return ResourceManager.GetString("CreateReport_UserInteraction_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreateReport_UserInteraction_Msg_CreateReport() As String
            Get
                Return ResourceManager.GetString("CreateReport_UserInteraction_Msg_CreateReport", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreateReport_UserInteraction_Msg_DeleteAndCreate() As String
            Get
                Return ResourceManager.GetString("CreateReport_UserInteraction_Msg_DeleteAndCreate", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErpPreprocessor_Description() As String
            Get
                Return ResourceManager.GetString("ErpPreprocessor_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErpPreprocessor_PartLines_Description() As String
            Get
                Return ResourceManager.GetString("ErpPreprocessor_PartLines_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErpPreprocessor_PartLines_DisplayName() As String
            Get
                Return ResourceManager.GetString("ErpPreprocessor_PartLines_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErpPreprocessor_QuantityType_Description() As String
            Get
                Return ResourceManager.GetString("ErpPreprocessor_QuantityType_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErpPreprocessor_QuantityType_DisplayName() As String
            Get
                Return ResourceManager.GetString("ErpPreprocessor_QuantityType_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErpPreprocessor_QuantityTypeEnum_SwxBom() As String
            Get
                Return ResourceManager.GetString("ErpPreprocessor_QuantityTypeEnum_SwxBom", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErpPreprocessor_QuantityTypeEnum_TotalQuantity() As String
            Get
                Return ResourceManager.GetString("ErpPreprocessor_QuantityTypeEnum_TotalQuantity", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErpPreprocessor_Title() As String
            Get
                Return ResourceManager.GetString("ErpPreprocessor_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErpPreprocessor_XmlFile_Description() As String
            Get
                Return ResourceManager.GetString("ErpPreprocessor_XmlFile_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErpPreprocessor_XmlFile_DisplayName() As String
            Get
                Return ResourceManager.GetString("ErpPreprocessor_XmlFile_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Category_Datasource() As String
            Get
                Return ResourceManager.GetString("Global_Category_Datasource", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Category_ExtendedOptions() As String
            Get
                Return ResourceManager.GetString("Global_Category_ExtendedOptions", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Category_Input() As String
            Get
                Return ResourceManager.GetString("Global_Category_Input", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Category_Options() As String
            Get
                Return ResourceManager.GetString("Global_Category_Options", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Category_Output() As String
            Get
                Return ResourceManager.GetString("Global_Category_Output", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Category_Swood() As String
            Get
                Return ResourceManager.GetString("Global_Category_Swood", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Category_Swood2() As String
            Get
                Return ResourceManager.GetString("Global_Category_Swood2", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Category_SwoodCenter() As String
            Get
                Return ResourceManager.GetString("Global_Category_SwoodCenter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Category_SwoodExport2() As String
            Get
                Return ResourceManager.GetString("Global_Category_SwoodExport2", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Category_SwoodExportOld() As String
            Get
                Return ResourceManager.GetString("Global_Category_SwoodExportOld", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Category_SwoodExportPost() As String
            Get
                Return ResourceManager.GetString("Global_Category_SwoodExportPost", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Category_SwoodExportPost2() As String
            Get
                Return ResourceManager.GetString("Global_Category_SwoodExportPost2", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Category_SwoodExportPre() As String
            Get
                Return ResourceManager.GetString("Global_Category_SwoodExportPre", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Category_SwoodExportPre2() As String
            Get
                Return ResourceManager.GetString("Global_Category_SwoodExportPre2", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Category_SwoodImport() As String
            Get
                Return ResourceManager.GetString("Global_Category_SwoodImport", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Category_SwoodImport2() As String
            Get
                Return ResourceManager.GetString("Global_Category_SwoodImport2", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Category_SwoodImportOld() As String
            Get
                Return ResourceManager.GetString("Global_Category_SwoodImportOld", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Category_ViewBox() As String
            Get
                Return ResourceManager.GetString("Global_Category_ViewBox", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Datasource_DefaultValue() As String
            Get
                Return ResourceManager.GetString("Global_Datasource_DefaultValue", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Datasource_Description() As String
            Get
                Return ResourceManager.GetString("Global_Datasource_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Datasource_DisplayName() As String
            Get
                Return ResourceManager.GetString("Global_Datasource_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_DpsTaksId_DisplayName() As String
            Get
                Return ResourceManager.GetString("Global_DpsTaksId_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_DpsTaksId_Export_Description() As String
            Get
                Return ResourceManager.GetString("Global_DpsTaksId_Export_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_DpsTaksId_Import_Description() As String
            Get
                Return ResourceManager.GetString("Global_DpsTaksId_Import_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Export_XmlFile_Description() As String
            Get
                Return ResourceManager.GetString("Global_Export_XmlFile_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Export_XmlFile_DisplayName() As String
            Get
                Return ResourceManager.GetString("Global_Export_XmlFile_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Import_XmlFile_Description() As String
            Get
                Return ResourceManager.GetString("Global_Import_XmlFile_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Import_XmlFile_DisplayName() As String
            Get
                Return ResourceManager.GetString("Global_Import_XmlFile_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_IndividualPostName_Description() As String
            Get
                Return ResourceManager.GetString("Global_IndividualPostName_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_IndividualPostName_DisplayName() As String
            Get
                Return ResourceManager.GetString("Global_IndividualPostName_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_MetaDataAlias_Description() As String
            Get
                Return ResourceManager.GetString("Global_MetaDataAlias_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_MetaDataAlias_DisplayName() As String
            Get
                Return ResourceManager.GetString("Global_MetaDataAlias_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Msg_AliasSetNameNotFound() As String
            Get
                Return ResourceManager.GetString("Global_Msg_AliasSetNameNotFound", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Msg_AliasSetNameNotFoundForMetaData() As String
            Get
                Return ResourceManager.GetString("Global_Msg_AliasSetNameNotFoundForMetaData", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Msg_AliasSetNameNotFoundForParentChild() As String
            Get
                Return ResourceManager.GetString("Global_Msg_AliasSetNameNotFoundForParentChild", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Msg_AliasSetNotFound() As String
            Get
                Return ResourceManager.GetString("Global_Msg_AliasSetNotFound", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Msg_AliasSetNotFoundForMetaData() As String
            Get
                Return ResourceManager.GetString("Global_Msg_AliasSetNotFoundForMetaData", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Msg_AliasSetNotFoundForParentChild() As String
            Get
                Return ResourceManager.GetString("Global_Msg_AliasSetNotFoundForParentChild", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Msg_ExportFileMustBeSubmitted() As String
            Get
                Return ResourceManager.GetString("Global_Msg_ExportFileMustBeSubmitted", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Msg_LoadXmlError() As String
            Get
                Return ResourceManager.GetString("Global_Msg_LoadXmlError", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Msg_NoAliasSets() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoAliasSets", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Msg_NoConnectionToSWOODDesignAddin() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoConnectionToSWOODDesignAddin", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Msg_NoDatasourceInVariable() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoDatasourceInVariable", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Msg_NoDpsTaksId() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoDpsTaksId", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Msg_NoSolidWorksInVariable() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoSolidWorksInVariable", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Msg_NoVariableForDatasource() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoVariableForDatasource", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Msg_NoXmlControlFileInVariable() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoXmlControlFileInVariable", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Msg_OnlyMicrosoftSql() As String
            Get
                Return ResourceManager.GetString("Global_Msg_OnlyMicrosoftSql", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Msg_XmlControlFileMustBeSubmitted() As String
            Get
                Return ResourceManager.GetString("Global_Msg_XmlControlFileMustBeSubmitted", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Msg_XmlControlNodeMustBeSubmitted() As String
            Get
                Return ResourceManager.GetString("Global_Msg_XmlControlNodeMustBeSubmitted", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Msg_XmlFileNotDefinied() As String
            Get
                Return ResourceManager.GetString("Global_Msg_XmlFileNotDefinied", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_ParentChildAlias_DisplayName() As String
            Get
                Return ResourceManager.GetString("Global_ParentChildAlias_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_SolidWorks_DisplayName() As String
            Get
                Return ResourceManager.GetString("Global_SolidWorks_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_Str_VariableForSolidWorks() As String
            Get
                Return ResourceManager.GetString("Global_Str_VariableForSolidWorks", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_SwoodHelperXml_Description() As String
            Get
                Return ResourceManager.GetString("Global_SwoodHelperXml_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_SwoodHelperXml_DialogFilter() As String
            Get
                Return ResourceManager.GetString("Global_SwoodHelperXml_DialogFilter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_SwoodHelperXml_DialogTitle() As String
            Get
                Return ResourceManager.GetString("Global_SwoodHelperXml_DialogTitle", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_SwoodHelperXml_DisplayName() As String
            Get
                Return ResourceManager.GetString("Global_SwoodHelperXml_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_UseAliasSets_Description() As String
            Get
                Return ResourceManager.GetString("Global_UseAliasSets_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_UseAliasSets_DisplayName() As String
            Get
                Return ResourceManager.GetString("Global_UseAliasSets_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_XmlControlFile_Description() As String
            Get
                Return ResourceManager.GetString("Global_XmlControlFile_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_XmlControlFile_DialogFilter() As String
            Get
                Return ResourceManager.GetString("Global_XmlControlFile_DialogFilter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_XmlControlFile_DialogTitle() As String
            Get
                Return ResourceManager.GetString("Global_XmlControlFile_DialogTitle", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_XmlControlFile_DisplayName() As String
            Get
                Return ResourceManager.GetString("Global_XmlControlFile_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_XmlNode_Description() As String
            Get
                Return ResourceManager.GetString("Global_XmlNode_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Global_XmlNode_DisplayName() As String
            Get
                Return ResourceManager.GetString("Global_XmlNode_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HomagControllerMESPostprocessor_Description() As String
            Get
                Return ResourceManager.GetString("HomagControllerMESPostprocessor_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HomagControllerMESPostprocessor_ExportFile_Description() As String
            Get
                Return ResourceManager.GetString("HomagControllerMESPostprocessor_ExportFile_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HomagControllerMESPostprocessor_ExportFile_DisplayName() As String
            Get
                Return ResourceManager.GetString("HomagControllerMESPostprocessor_ExportFile_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HomagControllerMESPostprocessor_Title() As String
            Get
                Return ResourceManager.GetString("HomagControllerMESPostprocessor_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HomagProductionManagerPostprocessor_Description() As String
            Get
                Return ResourceManager.GetString("HomagProductionManagerPostprocessor_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HomagProductionManagerPostprocessor_ExportPath_Description() As String
            Get
                Return ResourceManager.GetString("HomagProductionManagerPostprocessor_ExportPath_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HomagProductionManagerPostprocessor_ExportPath_DisplayName() As String
            Get
                Return ResourceManager.GetString("HomagProductionManagerPostprocessor_ExportPath_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HomagProductionManagerPostprocessor_Title() As String
            Get
                Return ResourceManager.GetString("HomagProductionManagerPostprocessor_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HomagProductionManagerPostprocessor_ZipFile_Description() As String
            Get
                Return ResourceManager.GetString("HomagProductionManagerPostprocessor_ZipFile_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HomagProductionManagerPostprocessor_ZipFile_DisplayName() As String
            Get
                Return ResourceManager.GetString("HomagProductionManagerPostprocessor_ZipFile_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValmetraPostprocessor_CornerProcessing_Description() As String
            Get
                Return ResourceManager.GetString("ValmetraPostprocessor_CornerProcessing_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValmetraPostprocessor_CornerProcessing_DisplayName() As String
            Get
                Return ResourceManager.GetString("ValmetraPostprocessor_CornerProcessing_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValmetraPostprocessor_Description() As String
            Get
                Return ResourceManager.GetString("ValmetraPostprocessor_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValmetraPostprocessor_DummyEdge_Description() As String
            Get
                Return ResourceManager.GetString("ValmetraPostprocessor_DummyEdge_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValmetraPostprocessor_DummyEdge_DisplayName() As String
            Get
                Return ResourceManager.GetString("ValmetraPostprocessor_DummyEdge_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValmetraPostprocessor_ExportFile_Description() As String
            Get
                Return ResourceManager.GetString("ValmetraPostprocessor_ExportFile_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValmetraPostprocessor_ExportFile_DisplayName() As String
            Get
                Return ResourceManager.GetString("ValmetraPostprocessor_ExportFile_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValmetraPostprocessor_LayerRows_Description() As String
            Get
                Return ResourceManager.GetString("ValmetraPostprocessor_LayerRows_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValmetraPostprocessor_LayerRows_DisplayName() As String
            Get
                Return ResourceManager.GetString("ValmetraPostprocessor_LayerRows_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValmetraPostprocessor_MainPosition_Description() As String
            Get
                Return ResourceManager.GetString("ValmetraPostprocessor_MainPosition_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValmetraPostprocessor_MainPosition_DisplayName() As String
            Get
                Return ResourceManager.GetString("ValmetraPostprocessor_MainPosition_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValmetraPostprocessor_Title() As String
            Get
                Return ResourceManager.GetString("ValmetraPostprocessor_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValmetraPostprocessor2_Description() As String
            Get
                Return ResourceManager.GetString("ValmetraPostprocessor2_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValmetraPostprocessor2_DpsTaksId_Description() As String
            Get
                Return ResourceManager.GetString("ValmetraPostprocessor2_DpsTaksId_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValmetraPostprocessor2_Title() As String
            Get
                Return ResourceManager.GetString("ValmetraPostprocessor2_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MaterialExport_Description() As String
            Get
                Return ResourceManager.GetString("MaterialExport_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MaterialExport_ErrorMessage() As String
            Get
                Return ResourceManager.GetString("MaterialExport_ErrorMessage", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MaterialExport_MetaDataAlias_Description() As String
            Get
                Return ResourceManager.GetString("MaterialExport_MetaDataAlias_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MaterialExport_Msg_AliasNotExists() As String
            Get
                Return ResourceManager.GetString("MaterialExport_Msg_AliasNotExists", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MaterialExport_Msg_AliasSetNameNotFound() As String
            Get
                Return ResourceManager.GetString("MaterialExport_Msg_AliasSetNameNotFound", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MaterialExport_Msg_AliasSetNotFound() As String
            Get
                Return ResourceManager.GetString("MaterialExport_Msg_AliasSetNotFound", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MaterialExport_Msg_ExeNotFound() As String
            Get
                Return ResourceManager.GetString("MaterialExport_Msg_ExeNotFound", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MaterialExport_Msg_MissingAlias() As String
            Get
                Return ResourceManager.GetString("MaterialExport_Msg_MissingAlias", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MaterialExport_Msg_SwoodAddinNotFound() As String
            Get
                Return ResourceManager.GetString("MaterialExport_Msg_SwoodAddinNotFound", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MaterialExport_MsgImportHelperNotFound() As String
            Get
                Return ResourceManager.GetString("MaterialExport_MsgImportHelperNotFound", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MaterialExport_NoConnectionToSwood() As String
            Get
                Return ResourceManager.GetString("MaterialExport_NoConnectionToSwood", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MaterialExport_ParentChildAlias_Description() As String
            Get
                Return ResourceManager.GetString("MaterialExport_ParentChildAlias_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MaterialExport_SaveXml_Description() As String
            Get
                Return ResourceManager.GetString("MaterialExport_SaveXml_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MaterialExport_SaveXml_DisplayName() As String
            Get
                Return ResourceManager.GetString("MaterialExport_SaveXml_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MaterialExport_Sort_Description() As String
            Get
                Return ResourceManager.GetString("MaterialExport_Sort_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MaterialExport_Sort_DisplayName() As String
            Get
                Return ResourceManager.GetString("MaterialExport_Sort_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MaterialExport_SuccessMessage() As String
            Get
                Return ResourceManager.GetString("MaterialExport_SuccessMessage", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MaterialExport_Title() As String
            Get
                Return ResourceManager.GetString("MaterialExport_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MaterialExport_TransferMode_Description() As String
            Get
                Return ResourceManager.GetString("MaterialExport_TransferMode_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MaterialExport_TransferMode_DisplayName() As String
            Get
                Return ResourceManager.GetString("MaterialExport_TransferMode_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MaterialImport_Description() As String
            Get
                Return ResourceManager.GetString("MaterialImport_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MaterialImport_Title() As String
            Get
                Return ResourceManager.GetString("MaterialImport_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OsdExport_Description() As String
            Get
                Return ResourceManager.GetString("OsdExport_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OsdExport_FileName_Description() As String
            Get
                Return ResourceManager.GetString("OsdExport_FileName_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OsdExport_FileName_DisplayName() As String
            Get
                Return ResourceManager.GetString("OsdExport_FileName_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OsdExport_SqlStatement_Description() As String
            Get
                Return ResourceManager.GetString("OsdExport_SqlStatement_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OsdExport_SqlStatement_DialogFilter() As String
            Get
                Return ResourceManager.GetString("OsdExport_SqlStatement_DialogFilter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OsdExport_SqlStatement_DialogTitle() As String
            Get
                Return ResourceManager.GetString("OsdExport_SqlStatement_DialogTitle", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OsdExport_SqlStatement_DisplayName() As String
            Get
                Return ResourceManager.GetString("OsdExport_SqlStatement_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OsdExport_Title() As String
            Get
                Return ResourceManager.GetString("OsdExport_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OsdExport_Version_Description() As String
            Get
                Return ResourceManager.GetString("OsdExport_Version_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OsdExport_Version_DisplayName() As String
            Get
                Return ResourceManager.GetString("OsdExport_Version_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OsdPostprocessor_Description() As String
            Get
                Return ResourceManager.GetString("OsdPostprocessor_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OsdPostprocessor_StkFile_Description() As String
            Get
                Return ResourceManager.GetString("OsdPostprocessor_StkFile_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OsdPostprocessor_StkFile_DisplayName() As String
            Get
                Return ResourceManager.GetString("OsdPostprocessor_StkFile_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OsdPostprocessor_Title() As String
            Get
                Return ResourceManager.GetString("OsdPostprocessor_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OsdPostprocessorOld_Title() As String
            Get
                Return ResourceManager.GetString("OsdPostprocessorOld_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OsdPreprocessor_Description() As String
            Get
                Return ResourceManager.GetString("OsdPreprocessor_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OsdPreprocessor_Msg_NoXmlFileInVariable() As String
            Get
                Return ResourceManager.GetString("OsdPreprocessor_Msg_NoXmlFileInVariable", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OsdPreprocessor_Msg_XmlFileMustBeSubmitted() As String
            Get
                Return ResourceManager.GetString("OsdPreprocessor_Msg_XmlFileMustBeSubmitted", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OsdPreprocessor_QuantityType_Description() As String
            Get
                Return ResourceManager.GetString("OsdPreprocessor_QuantityType_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OsdPreprocessor_QuantityType_DisplayName() As String
            Get
                Return ResourceManager.GetString("OsdPreprocessor_QuantityType_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OsdPreprocessor_QuantityTypeEnum_StructuralQuantitySecondLevel() As String
            Get
                Return ResourceManager.GetString("OsdPreprocessor_QuantityTypeEnum_StructuralQuantitySecondLevel", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OsdPreprocessor_QuantityTypeEnum_TotalQuantity() As String
            Get
                Return ResourceManager.GetString("OsdPreprocessor_QuantityTypeEnum_TotalQuantity", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OsdPreprocessor_Title() As String
            Get
                Return ResourceManager.GetString("OsdPreprocessor_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OsdPreprocessor_XmlFile_Description() As String
            Get
                Return ResourceManager.GetString("OsdPreprocessor_XmlFile_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OsdPreprocessor_XmlFile_DialogFilter() As String
            Get
                Return ResourceManager.GetString("OsdPreprocessor_XmlFile_DialogFilter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OsdPreprocessor_XmlFile_DialogTitle() As String
            Get
                Return ResourceManager.GetString("OsdPreprocessor_XmlFile_DialogTitle", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OsdPreprocessor_XmlFile_DisplayName() As String
            Get
                Return ResourceManager.GetString("OsdPreprocessor_XmlFile_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Postprocessor_Msg_WrongXmlFormatMissingNode() As String
            Get
                Return ResourceManager.GetString("Postprocessor_Msg_WrongXmlFormatMissingNode", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Postprocessor_Msg_WrongXmlFormatMoreThanOneNode() As String
            Get
                Return ResourceManager.GetString("Postprocessor_Msg_WrongXmlFormatMoreThanOneNode", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Postprocessor_Msg_XmlFormatMissingNode() As String
            Get
                Return ResourceManager.GetString("Postprocessor_Msg_XmlFormatMissingNode", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadOptions_Description() As String
            Get
                Return ResourceManager.GetString("ReadOptions_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadOptions_Title() As String
            Get
                Return ResourceManager.GetString("ReadOptions_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StandardPost_Description() As String
            Get
                Return ResourceManager.GetString("StandardPost_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StandardPost_EmptyNodes_Description() As String
            Get
                Return ResourceManager.GetString("StandardPost_EmptyNodes_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StandardPost_EmptyNodes_DisplayName() As String
            Get
                Return ResourceManager.GetString("StandardPost_EmptyNodes_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StandardPost_ExportFile_Description() As String
            Get
                Return ResourceManager.GetString("StandardPost_ExportFile_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StandardPost_ExportFile_DisplayName() As String
            Get
                Return ResourceManager.GetString("StandardPost_ExportFile_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StandardPost_Title() As String
            Get
                Return ResourceManager.GetString("StandardPost_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartSwoodCenter_Title() As String
            Get
                Return ResourceManager.GetString("StartSwoodCenter_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StdPost_Msg_FormatError() As String
            Get
                Return ResourceManager.GetString("StdPost_Msg_FormatError", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StdPre_Description() As String
            Get
                Return ResourceManager.GetString("StdPre_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StdPre_ErpType_Description() As String
            Get
                Return ResourceManager.GetString("StdPre_ErpType_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StdPre_ErpType_DisplayName() As String
            Get
                Return ResourceManager.GetString("StdPre_ErpType_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StdPre_PaQuantity_Description() As String
            Get
                Return ResourceManager.GetString("StdPre_PaQuantity_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StdPre_PaQuantity_DisplayName() As String
            Get
                Return ResourceManager.GetString("StdPre_PaQuantity_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StdPre_PartLines_Description() As String
            Get
                Return ResourceManager.GetString("StdPre_PartLines_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StdPre_PartLines_DisplayName() As String
            Get
                Return ResourceManager.GetString("StdPre_PartLines_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StdPre_QuantityType_Description() As String
            Get
                Return ResourceManager.GetString("StdPre_QuantityType_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StdPre_QuantityType_DisplayName() As String
            Get
                Return ResourceManager.GetString("StdPre_QuantityType_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StdPre_QuantityTypeEnum_StructuralQuantitySecondLevel() As String
            Get
                Return ResourceManager.GetString("StdPre_QuantityTypeEnum_StructuralQuantitySecondLevel", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StdPre_QuantityTypeEnum_StructuralQuantityThirdLevel() As String
            Get
                Return ResourceManager.GetString("StdPre_QuantityTypeEnum_StructuralQuantityThirdLevel", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StdPre_QuantityTypeEnum_SwxBom() As String
            Get
                Return ResourceManager.GetString("StdPre_QuantityTypeEnum_SwxBom", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StdPre_QuantityTypeEnum_TotalQuantity() As String
            Get
                Return ResourceManager.GetString("StdPre_QuantityTypeEnum_TotalQuantity", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StdPre_Title() As String
            Get
                Return ResourceManager.GetString("StdPre_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StdPre2_Description() As String
            Get
                Return ResourceManager.GetString("StdPre2_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StdPre2_Title() As String
            Get
                Return ResourceManager.GetString("StdPre2_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StdXml_Msg_InParameterColumnNotExistsInTable() As String
            Get
                Return ResourceManager.GetString("StdXml_Msg_InParameterColumnNotExistsInTable", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StdXml_Msg_MissingAttributeFieldOrEmpty() As String
            Get
                Return ResourceManager.GetString("StdXml_Msg_MissingAttributeFieldOrEmpty", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StdXml_Msg_MissingParameterOrTableEmpty() As String
            Get
                Return ResourceManager.GetString("StdXml_Msg_MissingParameterOrTableEmpty", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SWOOD_MaterialExport_TransferMode_Enum_Overwrite() As String
            Get
                Return ResourceManager.GetString("SWOOD_MaterialExport_TransferMode_Enum_Overwrite", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SWOOD_MaterialExport_TransferMode_Enum_Update() As String
            Get
                Return ResourceManager.GetString("SWOOD_MaterialExport_TransferMode_Enum_Update", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterEditor_ClassGuid_Description() As String
            Get
                Return ResourceManager.GetString("SwoodCenterEditor_ClassGuid_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterEditor_ConnectedClassGuid_Description() As String
            Get
                Return ResourceManager.GetString("SwoodCenterEditor_ConnectedClassGuid_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterEditor_Description() As String
            Get
                Return ResourceManager.GetString("SwoodCenterEditor_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterEditor_Editor_Description() As String
            Get
                Return ResourceManager.GetString("SwoodCenterEditor_Editor_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterEditor_Editor_DisplayName() As String
            Get
                Return ResourceManager.GetString("SwoodCenterEditor_Editor_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterEditor_EditorEnum_Edit() As String
            Get
                Return ResourceManager.GetString("SwoodCenterEditor_EditorEnum_Edit", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterEditor_EditorEnum_New() As String
            Get
                Return ResourceManager.GetString("SwoodCenterEditor_EditorEnum_New", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterEditor_Msg_NoXmlFileInVariable() As String
            Get
                Return ResourceManager.GetString("SwoodCenterEditor_Msg_NoXmlFileInVariable", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterEditor_Msg_XmlFileMustBeSubmitted() As String
            Get
                Return ResourceManager.GetString("SwoodCenterEditor_Msg_XmlFileMustBeSubmitted", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterEditor_ParameterSort_Description() As String
            Get
                Return ResourceManager.GetString("SwoodCenterEditor_ParameterSort_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterEditor_ParameterSort_DisplayName() As String
            Get
                Return ResourceManager.GetString("SwoodCenterEditor_ParameterSort_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterEditor_PositionClassGuid_DisplayName() As String
            Get
                Return ResourceManager.GetString("SwoodCenterEditor_PositionClassGuid_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterEditor_PositionClassIndex_Description() As String
            Get
                Return ResourceManager.GetString("SwoodCenterEditor_PositionClassIndex_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterEditor_PositionClassIndex_DisplayName() As String
            Get
                Return ResourceManager.GetString("SwoodCenterEditor_PositionClassIndex_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterEditor_PositionClassTable_Description() As String
            Get
                Return ResourceManager.GetString("SwoodCenterEditor_PositionClassTable_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterEditor_PositionClassTable_DisplayName() As String
            Get
                Return ResourceManager.GetString("SwoodCenterEditor_PositionClassTable_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterEditor_ProjectClassDpsGuid_Description() As String
            Get
                Return ResourceManager.GetString("SwoodCenterEditor_ProjectClassDpsGuid_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterEditor_ProjectClassDpsGuid_DisplayName() As String
            Get
                Return ResourceManager.GetString("SwoodCenterEditor_ProjectClassDpsGuid_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterEditor_ProjectClassGuid_DisplayName() As String
            Get
                Return ResourceManager.GetString("SwoodCenterEditor_ProjectClassGuid_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterEditor_ProjectPositionConnectedAliassets_Description() As String
            Get
                Return ResourceManager.GetString("SwoodCenterEditor_ProjectPositionConnectedAliassets_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterEditor_ProjectPositionConnectedAliassets_DisplayName() As String
            Get
                Return ResourceManager.GetString("SwoodCenterEditor_ProjectPositionConnectedAliassets_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterEditor_ProjectPositionConnectedArticleColumn_Description() As String
            Get
                Return ResourceManager.GetString("SwoodCenterEditor_ProjectPositionConnectedArticleColumn_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterEditor_ProjectPositionConnectedArticleColumn_DisplayName() As String
            Get
                Return ResourceManager.GetString("SwoodCenterEditor_ProjectPositionConnectedArticleColumn_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterEditor_ProjectPositionConnectedGuid_Description() As String
            Get
                Return ResourceManager.GetString("SwoodCenterEditor_ProjectPositionConnectedGuid_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterEditor_ProjectPositionConnectedGuid_DisplayName() As String
            Get
                Return ResourceManager.GetString("SwoodCenterEditor_ProjectPositionConnectedGuid_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterEditor_ProjectPositionConnectedTable_Description() As String
            Get
                Return ResourceManager.GetString("SwoodCenterEditor_ProjectPositionConnectedTable_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterEditor_ProjectPositionConnectedTable_DisplayName() As String
            Get
                Return ResourceManager.GetString("SwoodCenterEditor_ProjectPositionConnectedTable_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterEditor_ProjectPositionConnectedXmlColumn_Description() As String
            Get
                Return ResourceManager.GetString("SwoodCenterEditor_ProjectPositionConnectedXmlColumn_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterEditor_ProjectPositionConnectedXmlColumn_DisplayName() As String
            Get
                Return ResourceManager.GetString("SwoodCenterEditor_ProjectPositionConnectedXmlColumn_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterEditor_Title() As String
            Get
                Return ResourceManager.GetString("SwoodCenterEditor_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterEditor_ViewBox_Description() As String
            Get
                Return ResourceManager.GetString("SwoodCenterEditor_ViewBox_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterEditor_ViewBox_DisplayName() As String
            Get
                Return ResourceManager.GetString("SwoodCenterEditor_ViewBox_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterEditor_XmlFiles_Description() As String
            Get
                Return ResourceManager.GetString("SwoodCenterEditor_XmlFiles_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterEditor_XmlFiles_DisplayName() As String
            Get
                Return ResourceManager.GetString("SwoodCenterEditor_XmlFiles_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterRun_ARTICLECOPY_Description() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_ARTICLECOPY_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterRun_ARTICLECOPY_DisplayName() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_ARTICLECOPY_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterRun_ArticleCopyPath_Description() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_ArticleCopyPath_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterRun_ArticleCopyPath_DisplayName() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_ArticleCopyPath_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterRun_IPCName_DefaultValue() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_IPCName_DefaultValue", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterRun_IPCName_Description() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_IPCName_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterRun_IPCName_DisplayName() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_IPCName_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterRun_ServerType_DefaultValue() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_ServerType_DefaultValue", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterRun_ServerType_Description() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_ServerType_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterRun_ServerType_DisplayName() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_ServerType_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterRun_ServerType_IPC() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_ServerType_IPC", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterRun_ServerType_TCP() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_ServerType_TCP", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterRun_TCPHost_DefaultValue() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_TCPHost_DefaultValue", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterRun_TCPHost_Description() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_TCPHost_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterRun_TCPHost_DisplayName() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_TCPHost_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterRun_TCPPort_DefaultValue() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_TCPPort_DefaultValue", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterRun_TCPPort_Description() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_TCPPort_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterRun_TCPPort_DisplayName() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_TCPPort_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterRun_Title() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterRun_TrackPerformance_Description() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_TrackPerformance_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodCenterRun_TrackPerformance_DisplayName() As String
            Get
                Return ResourceManager.GetString("SwoodCenterRun_TrackPerformance_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodXmlImport_Description() As String
            Get
                Return ResourceManager.GetString("SwoodXmlImport_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodXmlImport_Ignore2_Description() As String
            Get
                Return ResourceManager.GetString("SwoodXmlImport_Ignore2_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodXmlImport_Ignore2_DisplayName() As String
            Get
                Return ResourceManager.GetString("SwoodXmlImport_Ignore2_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodXmlImport_IgnoreBody_Description() As String
            Get
                Return ResourceManager.GetString("SwoodXmlImport_IgnoreBody_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodXmlImport_IgnoreBodyDisplayName() As String
            Get
                Return ResourceManager.GetString("SwoodXmlImport_IgnoreBodyDisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodXmlImport_Msg_AliasSetNameNotFoundForNodesAliassets() As String
            Get
                Return ResourceManager.GetString("SwoodXmlImport_Msg_AliasSetNameNotFoundForNodesAliassets", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodXmlImport_Msg_NoXmlFileInVariable() As String
            Get
                Return ResourceManager.GetString("SwoodXmlImport_Msg_NoXmlFileInVariable", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodXmlImport_Msg_WrongXmlFormat() As String
            Get
                Return ResourceManager.GetString("SwoodXmlImport_Msg_WrongXmlFormat", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodXmlImport_Msg_XmlFileMustBeSubmitted() As String
            Get
                Return ResourceManager.GetString("SwoodXmlImport_Msg_XmlFileMustBeSubmitted", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodXmlImport_NodesAliassets_Description() As String
            Get
                Return ResourceManager.GetString("SwoodXmlImport_NodesAliassets_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodXmlImport_NodesAliassets_DisplayName() As String
            Get
                Return ResourceManager.GetString("SwoodXmlImport_NodesAliassets_DisplayName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodXmlImport_Title() As String
            Get
                Return ResourceManager.GetString("SwoodXmlImport_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodXmlImport2_Title() As String
            Get
                Return ResourceManager.GetString("SwoodXmlImport2_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodXmlImportOld_Description() As String
            Get
                Return ResourceManager.GetString("SwoodXmlImportOld_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodXmlImportOld_Msg_DpsTaskIdVariableNotDefinied() As String
            Get
                Return ResourceManager.GetString("SwoodXmlImportOld_Msg_DpsTaskIdVariableNotDefinied", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodXmlImportOld_Msg_PropertyVariableNotDefinied() As String
            Get
                Return ResourceManager.GetString("SwoodXmlImportOld_Msg_PropertyVariableNotDefinied", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodXmlImportOld_Msg_ResolvePropertyValueFailed() As String
            Get
                Return ResourceManager.GetString("SwoodXmlImportOld_Msg_ResolvePropertyValueFailed", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodXmlImportOld_Msg_SqlUserNotDefined() As String
            Get
                Return ResourceManager.GetString("SwoodXmlImportOld_Msg_SqlUserNotDefined", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodXmlImportOld_Msg_TableDoesNotContainRequiredColumn() As String
            Get
                Return ResourceManager.GetString("SwoodXmlImportOld_Msg_TableDoesNotContainRequiredColumn", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodXmlImportOld_Msg_TableDoesNotContainRequiredCountOfAttributeColumns() As String
            Get
                Return ResourceManager.GetString("SwoodXmlImportOld_Msg_TableDoesNotContainRequiredCountOfAttributeColumns", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwoodXmlImportOld_Title() As String
            Get
                Return ResourceManager.GetString("SwoodXmlImportOld_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property XmlUtils_Msg_Attribute01IsEmpty() As String
            Get
                Return ResourceManager.GetString("XmlUtils_Msg_Attribute01IsEmpty", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property XmlUtils_Msg_ErrorReadingAliasSet() As String
            Get
                Return ResourceManager.GetString("XmlUtils_Msg_ErrorReadingAliasSet", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property XmlUtils_Msg_MoreThanOneMainRowFoundForGuid() As String
            Get
                Return ResourceManager.GetString("XmlUtils_Msg_MoreThanOneMainRowFoundForGuid", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property XmlUtils_Msg_NoAliasSetForNodeName() As String
            Get
                Return ResourceManager.GetString("XmlUtils_Msg_NoAliasSetForNodeName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property XmlUtils_Msg_NodeNameNotExistsOrNotAttribute01() As String
            Get
                Return ResourceManager.GetString("XmlUtils_Msg_NodeNameNotExistsOrNotAttribute01", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property XmlUtils_Msg_NoMainRowFoundForGuid() As String
            Get
                Return ResourceManager.GetString("XmlUtils_Msg_NoMainRowFoundForGuid", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property XmlUtils_Msg_NoMetaDataRowForGuid() As String
            Get
                Return ResourceManager.GetString("XmlUtils_Msg_NoMetaDataRowForGuid", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
