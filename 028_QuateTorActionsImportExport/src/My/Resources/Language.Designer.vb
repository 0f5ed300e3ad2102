Option Strict On
Option Explicit On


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
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("QuateTor.Actions.Import_Export.Language", GetType(Language).Assembly)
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
        
        Friend Shared ReadOnly Property AbasBomExport_Description() As String
            Get
                Return ResourceManager.GetString("AbasBomExport_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AbasBomExport_Title() As String
            Get
                Return ResourceManager.GetString("AbasBomExport_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AbasExport_Filename_Description() As String
            Get
                Return ResourceManager.GetString("AbasExport_Filename_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AbasExport_Filename_DisplayName() As String
            Get
                Return ResourceManager.GetString("AbasExport_Filename_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AbasExport_Msg_ColumnForFileNameNotExistsInMetaData() As String
            Get
                Return ResourceManager.GetString("AbasExport_Msg_ColumnForFileNameNotExistsInMetaData", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AbasExport_Msg_ExportIncomplete() As String
            Get
                Return ResourceManager.GetString("AbasExport_Msg_ExportIncomplete", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AbasExport_Msg_MissingAttributeForFilename() As String
            Get
                Return ResourceManager.GetString("AbasExport_Msg_MissingAttributeForFilename", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AbasPartExport_Description() As String
            Get
                Return ResourceManager.GetString("AbasPartExport_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AbasPartExport_Title() As String
            Get
                Return ResourceManager.GetString("AbasPartExport_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AliasSets_AliasSetFile_Description() As String
            Get
                Return ResourceManager.GetString("AliasSets_AliasSetFile_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AliasSets_AliasSetFile_DisplayName() As String
            Get
                Return ResourceManager.GetString("AliasSets_AliasSetFile_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AliasSets_Description() As String
            Get
                Return ResourceManager.GetString("AliasSets_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AliasSets_Editor_Cancel() As String
            Get
                Return ResourceManager.GetString("AliasSets_Editor_Cancel", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AliasSets_Editor_ChangesWillBeDiscarded() As String
            Get
                Return ResourceManager.GetString("AliasSets_Editor_ChangesWillBeDiscarded", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AliasSets_Editor_ClearContens() As String
            Get
                Return ResourceManager.GetString("AliasSets_Editor_ClearContens", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AliasSets_Editor_Copy() As String
            Get
                Return ResourceManager.GetString("AliasSets_Editor_Copy", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AliasSets_Editor_Cut() As String
            Get
                Return ResourceManager.GetString("AliasSets_Editor_Cut", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AliasSets_Editor_FileDialogFilter() As String
            Get
                Return ResourceManager.GetString("AliasSets_Editor_FileDialogFilter", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AliasSets_Editor_FileDialogTitle() As String
            Get
                Return ResourceManager.GetString("AliasSets_Editor_FileDialogTitle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AliasSets_Editor_Ok() As String
            Get
                Return ResourceManager.GetString("AliasSets_Editor_Ok", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AliasSets_Editor_Paste() As String
            Get
                Return ResourceManager.GetString("AliasSets_Editor_Paste", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AliasSets_Editor_Title() As String
            Get
                Return ResourceManager.GetString("AliasSets_Editor_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AliasSets_Msg_ErrorLoadingFile() As String
            Get
                Return ResourceManager.GetString("AliasSets_Msg_ErrorLoadingFile", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AliasSets_Msg_FileNotExists() As String
            Get
                Return ResourceManager.GetString("AliasSets_Msg_FileNotExists", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AliasSets_Msg_FilepathMustBeSubmitted() As String
            Get
                Return ResourceManager.GetString("AliasSets_Msg_FilepathMustBeSubmitted", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AliasSets_Title() As String
            Get
                Return ResourceManager.GetString("AliasSets_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CleanTempTable_Description() As String
            Get
                Return ResourceManager.GetString("CleanTempTable_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CleanTempTable_DpsTaskId_Description() As String
            Get
                Return ResourceManager.GetString("CleanTempTable_DpsTaskId_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CleanTempTable_Title() As String
            Get
                Return ResourceManager.GetString("CleanTempTable_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CsvImport_CsvFile_Description() As String
            Get
                Return ResourceManager.GetString("CsvImport_CsvFile_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CsvImport_CsvFile_DisplayName() As String
            Get
                Return ResourceManager.GetString("CsvImport_CsvFile_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CsvImport_Delimiter_Description() As String
            Get
                Return ResourceManager.GetString("CsvImport_Delimiter_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CsvImport_Delimiter_DisplayName() As String
            Get
                Return ResourceManager.GetString("CsvImport_Delimiter_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CsvImport_Description() As String
            Get
                Return ResourceManager.GetString("CsvImport_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CsvImport_Encoding_Description() As String
            Get
                Return ResourceManager.GetString("CsvImport_Encoding_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CsvImport_Encoding_DisplayName() As String
            Get
                Return ResourceManager.GetString("CsvImport_Encoding_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CsvImport_FirstLineAreColumnHeaders_Description() As String
            Get
                Return ResourceManager.GetString("CsvImport_FirstLineAreColumnHeaders_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CsvImport_FirstLineAreColumnHeaders_DisplayName() As String
            Get
                Return ResourceManager.GetString("CsvImport_FirstLineAreColumnHeaders_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CsvImport_MetaDataAlias_Description() As String
            Get
                Return ResourceManager.GetString("CsvImport_MetaDataAlias_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CsvImport_Msg_NoDelimiter() As String
            Get
                Return ResourceManager.GetString("CsvImport_Msg_NoDelimiter", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CsvImport_Msg_NoFileName() As String
            Get
                Return ResourceManager.GetString("CsvImport_Msg_NoFileName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CsvImport_TextQualifier_Description() As String
            Get
                Return ResourceManager.GetString("CsvImport_TextQualifier_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CsvImport_TextQualifierEnd_DisplayName() As String
            Get
                Return ResourceManager.GetString("CsvImport_TextQualifierEnd_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CsvImport_TextQualifierStart_DisplayName() As String
            Get
                Return ResourceManager.GetString("CsvImport_TextQualifierStart_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CsvImport_Title() As String
            Get
                Return ResourceManager.GetString("CsvImport_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property eEvolutionExport_Description() As String
            Get
                Return ResourceManager.GetString("eEvolutionExport_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property eEvolutionExport_MetaDataAlias_Description() As String
            Get
                Return ResourceManager.GetString("eEvolutionExport_MetaDataAlias_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property eEvolutionExport_Msg_RootNodenameIsNotUnique() As String
            Get
                Return ResourceManager.GetString("eEvolutionExport_Msg_RootNodenameIsNotUnique", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property eEvolutionExport_ParentChildAlias_Description() As String
            Get
                Return ResourceManager.GetString("eEvolutionExport_ParentChildAlias_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property eEvolutionExport_Title() As String
            Get
                Return ResourceManager.GetString("eEvolutionExport_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XML_BACKUPFOLDER() As String
            Get
                Return ResourceManager.GetString("EPDM_XML_BACKUPFOLDER", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XML_BACKUPFOLDER_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("EPDM_XML_BACKUPFOLDER_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XML_EXPORT_DATA_ISSUE() As String
            Get
                Return ResourceManager.GetString("EPDM_XML_EXPORT_DATA_ISSUE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XML_EXPORT_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("EPDM_XML_EXPORT_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XML_EXPORT_DPSGUID_DIDNT_EXIST() As String
            Get
                Return ResourceManager.GetString("EPDM_XML_EXPORT_DPSGUID_DIDNT_EXIST", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XML_EXPORT_DPSTaksID_DIDNT_EXIST() As String
            Get
                Return ResourceManager.GetString("EPDM_XML_EXPORT_DPSTaksID_DIDNT_EXIST", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XML_EXPORT_DPSTaksID_WITH_DPSGUID_DIDNT_EXIST() As String
            Get
                Return ResourceManager.GetString("EPDM_XML_EXPORT_DPSTaksID_WITH_DPSGUID_DIDNT_EXIST", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XML_EXPORT_TITLE() As String
            Get
                Return ResourceManager.GetString("EPDM_XML_EXPORT_TITLE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XML_FILE_DOES_NOT_EXIST() As String
            Get
                Return ResourceManager.GetString("EPDM_XML_FILE_DOES_NOT_EXIST", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XML_IMPORT_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("EPDM_XML_IMPORT_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XML_IMPORT_DPSTaksID_ALLREADY_USED() As String
            Get
                Return ResourceManager.GetString("EPDM_XML_IMPORT_DPSTaksID_ALLREADY_USED", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XML_IMPORT_FILE() As String
            Get
                Return ResourceManager.GetString("EPDM_XML_IMPORT_FILE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XML_IMPORT_FILE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("EPDM_XML_IMPORT_FILE_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XML_IMPORT_PARENTNODE_NOT_FOUND() As String
            Get
                Return ResourceManager.GetString("EPDM_XML_IMPORT_PARENTNODE_NOT_FOUND", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XML_IMPORT_TITLE() As String
            Get
                Return ResourceManager.GetString("EPDM_XML_IMPORT_TITLE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XML_IMPORT_UNKOWN_XML_FORMAT() As String
            Get
                Return ResourceManager.GetString("EPDM_XML_IMPORT_UNKOWN_XML_FORMAT", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XML_METADATA_TABLE() As String
            Get
                Return ResourceManager.GetString("EPDM_XML_METADATA_TABLE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XML_METADATA_TABLE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("EPDM_XML_METADATA_TABLE_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XML_OUTPUT_FILE() As String
            Get
                Return ResourceManager.GetString("EPDM_XML_OUTPUT_FILE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XML_OUTPUT_FILE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("EPDM_XML_OUTPUT_FILE_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XML_OUTPUT_FOLDER_NOT_EXISTING() As String
            Get
                Return ResourceManager.GetString("EPDM_XML_OUTPUT_FOLDER_NOT_EXISTING", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XML_PARENTCHILD_TABLE() As String
            Get
                Return ResourceManager.GetString("EPDM_XML_PARENTCHILD_TABLE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XML_PARENTCHILD_TABLE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("EPDM_XML_PARENTCHILD_TABLE_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XML_POS_COLUMN() As String
            Get
                Return ResourceManager.GetString("EPDM_XML_POS_COLUMN", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XML_POS_COLUMN_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("EPDM_XML_POS_COLUMN_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XML_QUANTITY_COLUMN() As String
            Get
                Return ResourceManager.GetString("EPDM_XML_QUANTITY_COLUMN", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XML_QUANTITY_COLUMN_Description() As String
            Get
                Return ResourceManager.GetString("EPDM_XML_QUANTITY_COLUMN_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XML_TYPE() As String
            Get
                Return ResourceManager.GetString("EPDM_XML_TYPE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XML_TYPE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("EPDM_XML_TYPE_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XML_TYPE_STRUCTURED() As String
            Get
                Return ResourceManager.GetString("EPDM_XML_TYPE_STRUCTURED", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XML_TYPE_TABULARY() As String
            Get
                Return ResourceManager.GetString("EPDM_XML_TYPE_TABULARY", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XMLEXPORT_CreateXMLForChildComponents() As String
            Get
                Return ResourceManager.GetString("EPDM_XMLEXPORT_CreateXMLForChildComponents", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XMLEXPORT_CreateXMLForChildComponents_DESCIRPTION() As String
            Get
                Return ResourceManager.GetString("EPDM_XMLEXPORT_CreateXMLForChildComponents_DESCIRPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XMLEXPORT_DPSGUID() As String
            Get
                Return ResourceManager.GetString("EPDM_XMLEXPORT_DPSGUID", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XMLEXPORT_DPSGUID_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("EPDM_XMLEXPORT_DPSGUID_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XMLEXPORT_EXPORTMARKER() As String
            Get
                Return ResourceManager.GetString("EPDM_XMLEXPORT_EXPORTMARKER", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EPDM_XMLEXPORT_EXPORTMARKER_DESCIRPTION() As String
            Get
                Return ResourceManager.GetString("EPDM_XMLEXPORT_EXPORTMARKER_DESCIRPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LANDETRA_BOM_XML_IMPORT_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("LANDETRA_BOM_XML_IMPORT_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LANDETRA_BOM_XML_IMPORT_EXTERNALMAINNAMEVALUE_EMPTY() As String
            Get
                Return ResourceManager.GetString("LANDETRA_BOM_XML_IMPORT_EXTERNALMAINNAMEVALUE_EMPTY", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LANDETRA_BOM_XML_IMPORT_IMPORT_ERROR() As String
            Get
                Return ResourceManager.GetString("LANDETRA_BOM_XML_IMPORT_IMPORT_ERROR", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LANDETRA_BOM_XML_IMPORT_TITLE() As String
            Get
                Return ResourceManager.GetString("LANDETRA_BOM_XML_IMPORT_TITLE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LANDETRA_PART_FORMAT_VERSION_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("LANDETRA_PART_FORMAT_VERSION_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LANDETRA_PART_FORMAT_VERSION_DISPLAYNAME() As String
            Get
                Return ResourceManager.GetString("LANDETRA_PART_FORMAT_VERSION_DISPLAYNAME", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LANDETRA_PART_FORMAT_VERSION_V1() As String
            Get
                Return ResourceManager.GetString("LANDETRA_PART_FORMAT_VERSION_V1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LANDETRA_PART_XML_EXPORT_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("LANDETRA_PART_XML_EXPORT_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LANDETRA_PART_XML_EXPORT_TITLE() As String
            Get
                Return ResourceManager.GetString("LANDETRA_PART_XML_EXPORT_TITLE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LANDETRA_PART_XML_IMPORT_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("LANDETRA_PART_XML_IMPORT_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LANDETRA_PART_XML_IMPORT_TITLE() As String
            Get
                Return ResourceManager.GetString("LANDETRA_PART_XML_IMPORT_TITLE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LANDETRA_PART_XML_VERSION_Enum_2_2022() As String
            Get
                Return ResourceManager.GetString("LANDETRA_PART_XML_VERSION_Enum_2_2022", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LANDETRA_PART_XML_VERSION_Enum_v1_before2022() As String
            Get
                Return ResourceManager.GetString("LANDETRA_PART_XML_VERSION_Enum_v1_before2022", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LANDETRA_PROJECT_XML_EXPORT_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("LANDETRA_PROJECT_XML_EXPORT_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LANDETRA_PROJECT_XML_EXPORT_TITLE() As String
            Get
                Return ResourceManager.GetString("LANDETRA_PROJECT_XML_EXPORT_TITLE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LANDETRA_PROJECT_XML_IMPORT_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("LANDETRA_PROJECT_XML_IMPORT_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LANDETRA_PROJECT_XML_IMPORT_TITLE() As String
            Get
                Return ResourceManager.GetString("LANDETRA_PROJECT_XML_IMPORT_TITLE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EXCEL_IMPORT_CATEGORY() As String
            Get
                Return ResourceManager.GetString("EXCEL_IMPORT_CATEGORY", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EXCEL_IMPORT_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("EXCEL_IMPORT_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EXCEL_IMPORT_FILE() As String
            Get
                Return ResourceManager.GetString("EXCEL_IMPORT_FILE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EXCEL_IMPORT_FILE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("EXCEL_IMPORT_FILE_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EXCEL_IMPORT_FIRSTLINEISHEADER() As String
            Get
                Return ResourceManager.GetString("EXCEL_IMPORT_FIRSTLINEISHEADER", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EXCEL_IMPORT_FIRSTLINEISHEADER_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("EXCEL_IMPORT_FIRSTLINEISHEADER_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EXCEL_IMPORT_TITLE() As String
            Get
                Return ResourceManager.GetString("EXCEL_IMPORT_TITLE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ExcelImport_Culture_Description() As String
            Get
                Return ResourceManager.GetString("ExcelImport_Culture_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ExcelImport_Culture_DisplayName() As String
            Get
                Return ResourceManager.GetString("ExcelImport_Culture_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ExcelImport_FormattedText_Description() As String
            Get
                Return ResourceManager.GetString("ExcelImport_FormattedText_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ExcelImport_FormattedText_DisplayName() As String
            Get
                Return ResourceManager.GetString("ExcelImport_FormattedText_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ExcelImport_MetaDataAlias_Description() As String
            Get
                Return ResourceManager.GetString("ExcelImport_MetaDataAlias_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ExcelImport_NoColumnTypes_Description() As String
            Get
                Return ResourceManager.GetString("ExcelImport_NoColumnTypes_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ExcelImport_NoColumnTypes_DisplayName() As String
            Get
                Return ResourceManager.GetString("ExcelImport_NoColumnTypes_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ExcelImport_ParentChildAlias_Description() As String
            Get
                Return ResourceManager.GetString("ExcelImport_ParentChildAlias_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Gloabl_Msg_ColumnNotExistsInMetaData() As String
            Get
                Return ResourceManager.GetString("Gloabl_Msg_ColumnNotExistsInMetaData", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Gloabl_Msg_ColumnNotExistsInParentChild() As String
            Get
                Return ResourceManager.GetString("Gloabl_Msg_ColumnNotExistsInParentChild", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Category_Csv() As String
            Get
                Return ResourceManager.GetString("Global_Category_Csv", resourceCulture)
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
        
        Friend Shared ReadOnly Property Global_Category_FileOutput() As String
            Get
                Return ResourceManager.GetString("Global_Category_FileOutput", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Category_Input() As String
            Get
                Return ResourceManager.GetString("Global_Category_Input", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Category_Input_Sql() As String
            Get
                Return ResourceManager.GetString("Global_Category_Input_Sql", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Category_Log() As String
            Get
                Return ResourceManager.GetString("Global_Category_Log", resourceCulture)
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
        
        Friend Shared ReadOnly Property Global_Category_XmlExport() As String
            Get
                Return ResourceManager.GetString("Global_Category_XmlExport", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Category_XmlImport() As String
            Get
                Return ResourceManager.GetString("Global_Category_XmlImport", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GLOBAL_DATABASE_NOT_EXISTS() As String
            Get
                Return ResourceManager.GetString("GLOBAL_DATABASE_NOT_EXISTS", resourceCulture)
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
        
        Friend Shared ReadOnly Property Global_DebugOutput_Description() As String
            Get
                Return ResourceManager.GetString("Global_DebugOutput_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_DebugOutput_DisplayName() As String
            Get
                Return ResourceManager.GetString("Global_DebugOutput_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_DpsTaskId_Description() As String
            Get
                Return ResourceManager.GetString("Global_DpsTaskId_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_DpsTaskId_DisplayName() As String
            Get
                Return ResourceManager.GetString("Global_DpsTaskId_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_MetaDataAlias_Description() As String
            Get
                Return ResourceManager.GetString("Global_MetaDataAlias_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_MetaDataAlias_DisplayName() As String
            Get
                Return ResourceManager.GetString("Global_MetaDataAlias_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Msg_AliasSetNameNotFoundForMetaData() As String
            Get
                Return ResourceManager.GetString("Global_Msg_AliasSetNameNotFoundForMetaData", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Msg_AliasSetNameNotFoundForParentChild() As String
            Get
                Return ResourceManager.GetString("Global_Msg_AliasSetNameNotFoundForParentChild", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Msg_AliasSetNotFoundForMetaData() As String
            Get
                Return ResourceManager.GetString("Global_Msg_AliasSetNotFoundForMetaData", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Msg_AliasSetNotFoundForParentChild() As String
            Get
                Return ResourceManager.GetString("Global_Msg_AliasSetNotFoundForParentChild", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Msg_Error() As String
            Get
                Return ResourceManager.GetString("Global_Msg_Error", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Msg_FileDoesNotExisit() As String
            Get
                Return ResourceManager.GetString("Global_Msg_FileDoesNotExisit", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Msg_NoAliasSets() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoAliasSets", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Msg_NoData() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoData", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Msg_NoDatasourceInVariable() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoDatasourceInVariable", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Msg_NoDpsTaskId() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoDpsTaskId", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Msg_NoDpsTaskId_AND_NO_DPSGUID() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoDpsTaskId_AND_NO_DPSGUID", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Msg_NoVariableForDatasource() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoVariableForDatasource", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Msg_OnlyMicrosoftSql() As String
            Get
                Return ResourceManager.GetString("Global_Msg_OnlyMicrosoftSql", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Msg_XmlDirNotDefinied() As String
            Get
                Return ResourceManager.GetString("Global_Msg_XmlDirNotDefinied", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Msg_XmlFileIsEmpty() As String
            Get
                Return ResourceManager.GetString("Global_Msg_XmlFileIsEmpty", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_ParentChildAlias_Description() As String
            Get
                Return ResourceManager.GetString("Global_ParentChildAlias_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_ParentChildAlias_DisplayName() As String
            Get
                Return ResourceManager.GetString("Global_ParentChildAlias_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GLOBAL_SQL_DATABASE_NOT_DEFINED() As String
            Get
                Return ResourceManager.GetString("GLOBAL_SQL_DATABASE_NOT_DEFINED", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GLOBAL_SQL_METADATA_TABLE_NOT_DEFINED() As String
            Get
                Return ResourceManager.GetString("GLOBAL_SQL_METADATA_TABLE_NOT_DEFINED", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GLOBAL_SQL_PARENTCHILD_TABLE_NOT_DEFINED() As String
            Get
                Return ResourceManager.GetString("GLOBAL_SQL_PARENTCHILD_TABLE_NOT_DEFINED", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GLOBAL_SQL_PASSWORD_NOT_DEFINED() As String
            Get
                Return ResourceManager.GetString("GLOBAL_SQL_PASSWORD_NOT_DEFINED", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GLOBAL_SQL_SERVER_NOT_DEFINED() As String
            Get
                Return ResourceManager.GetString("GLOBAL_SQL_SERVER_NOT_DEFINED", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GLOBAL_SQL_USER_NOT_DEFINED() As String
            Get
                Return ResourceManager.GetString("GLOBAL_SQL_USER_NOT_DEFINED", resourceCulture)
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
        
        Friend Shared ReadOnly Property GLOBAL_XML_KEYFIELD() As String
            Get
                Return ResourceManager.GetString("GLOBAL_XML_KEYFIELD", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GLOBAL_XML_KEYFIELD_DESCIRPTION() As String
            Get
                Return ResourceManager.GetString("GLOBAL_XML_KEYFIELD_DESCIRPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GLOBAL_XML_SQL_ERROR() As String
            Get
                Return ResourceManager.GetString("GLOBAL_XML_SQL_ERROR", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GLOBAL_XML_SQLDATABASE() As String
            Get
                Return ResourceManager.GetString("GLOBAL_XML_SQLDATABASE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GLOBAL_XML_SQLDATABASE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("GLOBAL_XML_SQLDATABASE_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GLOBAL_XML_SQLINTEGRATEDSECURITY() As String
            Get
                Return ResourceManager.GetString("GLOBAL_XML_SQLINTEGRATEDSECURITY", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GLOBAL_XML_SQLINTEGRATEDSECURITY_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("GLOBAL_XML_SQLINTEGRATEDSECURITY_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GLOBAL_XML_SQLPASSWORD() As String
            Get
                Return ResourceManager.GetString("GLOBAL_XML_SQLPASSWORD", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GLOBAL_XML_SQLPASSWORD_DESCIRPTION() As String
            Get
                Return ResourceManager.GetString("GLOBAL_XML_SQLPASSWORD_DESCIRPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GLOBAL_XML_SQLSERVER() As String
            Get
                Return ResourceManager.GetString("GLOBAL_XML_SQLSERVER", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GLOBAL_XML_SQLSERVER_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("GLOBAL_XML_SQLSERVER_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GLOBAL_XML_SQLUSER() As String
            Get
                Return ResourceManager.GetString("GLOBAL_XML_SQLUSER", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GLOBAL_XML_SQLUSER_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("GLOBAL_XML_SQLUSER_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GLOBAL_XML_XML_ERROR() As String
            Get
                Return ResourceManager.GetString("GLOBAL_XML_XML_ERROR", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_XmlDirectory_Description() As String
            Get
                Return ResourceManager.GetString("Global_XmlDirectory_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_XmlDirectory_DisplayName() As String
            Get
                Return ResourceManager.GetString("Global_XmlDirectory_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_XmlFile_Description() As String
            Get
                Return ResourceManager.GetString("Global_XmlFile_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_XmlFile_DisplayName() As String
            Get
                Return ResourceManager.GetString("Global_XmlFile_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property IFS_Article_XML_EXPORT_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("IFS_Article_XML_EXPORT_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property IFS_Article_XML_EXPORT_TITLE() As String
            Get
                Return ResourceManager.GetString("IFS_Article_XML_EXPORT_TITLE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property IFS_BOM_XML_Export_Description() As String
            Get
                Return ResourceManager.GetString("IFS_BOM_XML_Export_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property IFS_BOM_XML_Export_Title() As String
            Get
                Return ResourceManager.GetString("IFS_BOM_XML_Export_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property IFS_BOM_XML_METADATA_TABLE() As String
            Get
                Return ResourceManager.GetString("IFS_BOM_XML_METADATA_TABLE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property IFS_BOM_XML_METADATA_TABLE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("IFS_BOM_XML_METADATA_TABLE_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property IFS_BOM_XML_OUTPUT_FILE() As String
            Get
                Return ResourceManager.GetString("IFS_BOM_XML_OUTPUT_FILE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property IFS_BOM_XML_OUTPUT_FILE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("IFS_BOM_XML_OUTPUT_FILE_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property IFS_BOM_XML_PARENTCHILD_TABLE() As String
            Get
                Return ResourceManager.GetString("IFS_BOM_XML_PARENTCHILD_TABLE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property IFS_BOM_XML_PARENTCHILD_TABLE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("IFS_BOM_XML_PARENTCHILD_TABLE_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImportExport_Category() As String
            Get
                Return ResourceManager.GetString("ImportExport_Category", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property InforBomExport_Description() As String
            Get
                Return ResourceManager.GetString("InforBomExport_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property InforBomExport_Title() As String
            Get
                Return ResourceManager.GetString("InforBomExport_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property InforPartExport_Description() As String
            Get
                Return ResourceManager.GetString("InforPartExport_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property InforPartExport_Title() As String
            Get
                Return ResourceManager.GetString("InforPartExport_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MiCLAS_XML_Export_Description() As String
            Get
                Return ResourceManager.GetString("MiCLAS_XML_Export_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MiCLAS_XML_Export_DocumentId__Dexcription() As String
            Get
                Return ResourceManager.GetString("MiCLAS_XML_Export_DocumentId__Dexcription", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MiCLAS_XML_Export_DocumentId_DisplayName() As String
            Get
                Return ResourceManager.GetString("MiCLAS_XML_Export_DocumentId_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MiCLAS_XML_Export_Error_NoDocumentId() As String
            Get
                Return ResourceManager.GetString("MiCLAS_XML_Export_Error_NoDocumentId", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MiCLAS_XML_Export_Title() As String
            Get
                Return ResourceManager.GetString("MiCLAS_XML_Export_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MiCLAS_XML_Export_XmlFile_Description() As String
            Get
                Return ResourceManager.GetString("MiCLAS_XML_Export_XmlFile_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MiCLAS_XML_Export_XmlFile_DisplayName() As String
            Get
                Return ResourceManager.GetString("MiCLAS_XML_Export_XmlFile_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property RPSNeutralformatExport_Description() As String
            Get
                Return ResourceManager.GetString("RPSNeutralformatExport_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property RPSNeutralformatExport_Title() As String
            Get
                Return ResourceManager.GetString("RPSNeutralformatExport_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Sorter_CircularReferencesLog_Description() As String
            Get
                Return ResourceManager.GetString("Sorter_CircularReferencesLog_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Sorter_CircularReferencesLog_DisplayName() As String
            Get
                Return ResourceManager.GetString("Sorter_CircularReferencesLog_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Sorter_Description() As String
            Get
                Return ResourceManager.GetString("Sorter_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Sorter_MetaDataLevelField_Description() As String
            Get
                Return ResourceManager.GetString("Sorter_MetaDataLevelField_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Sorter_MetaDataLevelField_DisplayName() As String
            Get
                Return ResourceManager.GetString("Sorter_MetaDataLevelField_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Sorter_Msg_ErrorWritingInTable() As String
            Get
                Return ResourceManager.GetString("Sorter_Msg_ErrorWritingInTable", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Sorter_Title() As String
            Get
                Return ResourceManager.GetString("Sorter_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SouMatrixExport_Description() As String
            Get
                Return ResourceManager.GetString("SouMatrixExport_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SouMatrixExport_Title() As String
            Get
                Return ResourceManager.GetString("SouMatrixExport_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TruTopsFabMasterDataExport_CreateChildNodesInAssemblyXML_Description() As String
            Get
                Return ResourceManager.GetString("TruTopsFabMasterDataExport_CreateChildNodesInAssemblyXML_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TruTopsFabMasterDataExport_CreateChildNodesInAssemblyXML_DisplayName() As String
            Get
                Return ResourceManager.GetString("TruTopsFabMasterDataExport_CreateChildNodesInAssemblyXML_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TruTopsFabMasterDataExport_Description() As String
            Get
                Return ResourceManager.GetString("TruTopsFabMasterDataExport_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TruTopsFabMasterDataExport_Msg_MoreThanOneMainAssembly() As String
            Get
                Return ResourceManager.GetString("TruTopsFabMasterDataExport_Msg_MoreThanOneMainAssembly", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TruTopsFabMasterDataExport_Msg_NoMainAssembly() As String
            Get
                Return ResourceManager.GetString("TruTopsFabMasterDataExport_Msg_NoMainAssembly", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TruTopsFabMasterDataExport_Msg_NoXmlFile() As String
            Get
                Return ResourceManager.GetString("TruTopsFabMasterDataExport_Msg_NoXmlFile", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TruTopsFabMasterDataExport_Title() As String
            Get
                Return ResourceManager.GetString("TruTopsFabMasterDataExport_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Update_Category() As String
            Get
                Return ResourceManager.GetString("Update_Category", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
