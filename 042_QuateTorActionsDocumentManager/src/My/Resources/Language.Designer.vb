Option Strict On
Option Explicit On


Namespace My.Resources

<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Friend Class Language
    
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    Friend Sub New()
        MyBase.New()
    End Sub
    
    '<summary>
    '  Returns the cached ResourceManager instance used by this class.
    '</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("QuateTor.Actions.DocumentManager.Language", GetType(Language).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property
    
    '<summary>
    '  Overrides the current thread's CurrentUICulture property for all
    '  resource lookups using this strongly typed resource class.
    '</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property
    
    Friend Shared ReadOnly Property ChangeReference_Changed_Description() As String
        Get
            Return ResourceManager.GetString("ChangeReference_Changed_Description", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeReference_Changed_DisplayName() As String
        Get
            Return ResourceManager.GetString("ChangeReference_Changed_DisplayName", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeReference_CouldNotOpenDocument() As String
        Get
            Return ResourceManager.GetString("ChangeReference_CouldNotOpenDocument", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeReference_Currentfile_Description() As String
        Get
            Return ResourceManager.GetString("ChangeReference_Currentfile_Description", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeReference_Currentfile_Title() As String
        Get
            Return ResourceManager.GetString("ChangeReference_Currentfile_Title", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeReference_Description() As String
        Get
            Return ResourceManager.GetString("ChangeReference_Description", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeReference_Newfile_Description() As String
        Get
            Return ResourceManager.GetString("ChangeReference_Newfile_Description", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeReference_Newfile_NoFullPath() As String
        Get
            Return ResourceManager.GetString("ChangeReference_Newfile_NoFullPath", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeReference_Newfile_NoPath() As String
        Get
            Return ResourceManager.GetString("ChangeReference_Newfile_NoPath", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeReference_Newfile_Title() As String
        Get
            Return ResourceManager.GetString("ChangeReference_Newfile_Title", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeReference_NoMatchingReferenceFound() As String
        Get
            Return ResourceManager.GetString("ChangeReference_NoMatchingReferenceFound", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeReference_Oldfile_NoPath() As String
        Get
            Return ResourceManager.GetString("ChangeReference_Oldfile_NoPath", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeReference_Title() As String
        Get
            Return ResourceManager.GetString("ChangeReference_Title", resourceCulture)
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
    
    Friend Shared ReadOnly Property DocManProperties_Configuration_Description() As String
        Get
            Return ResourceManager.GetString("DocManProperties_Configuration_Description", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property DocManProperties_Configuration_DisplayName() As String
        Get
            Return ResourceManager.GetString("DocManProperties_Configuration_DisplayName", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property DocManProperties_Exclusion_Description() As String
        Get
            Return ResourceManager.GetString("DocManProperties_Exclusion_Description", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property DocManProperties_Exclusion_DisplayName() As String
        Get
            Return ResourceManager.GetString("DocManProperties_Exclusion_DisplayName", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property DocManProperties_Name_Description() As String
        Get
            Return ResourceManager.GetString("DocManProperties_Name_Description", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property DocManProperties_Name_DisplayName() As String
        Get
            Return ResourceManager.GetString("DocManProperties_Name_DisplayName", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property DocManProperties_NewName_Description() As String
        Get
            Return ResourceManager.GetString("DocManProperties_NewName_Description", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property DocManProperties_NewName_DisplayName() As String
        Get
            Return ResourceManager.GetString("DocManProperties_NewName_DisplayName", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property DocManProperties_Type_Description() As String
        Get
            Return ResourceManager.GetString("DocManProperties_Type_Description", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property DocManProperties_Type_DisplayName() As String
        Get
            Return ResourceManager.GetString("DocManProperties_Type_DisplayName", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property DocManProperties_Value_Description() As String
        Get
            Return ResourceManager.GetString("DocManProperties_Value_Description", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property DocManProperties_Value_DisplayName() As String
        Get
            Return ResourceManager.GetString("DocManProperties_Value_DisplayName", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property DocumentManager_Category() As String
        Get
            Return ResourceManager.GetString("DocumentManager_Category", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property DocumentManager_CustomPropertyType_Enum_Date() As String
        Get
            Return ResourceManager.GetString("DocumentManager_CustomPropertyType_Enum_Date", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property DocumentManager_CustomPropertyType_Enum_Double() As String
        Get
            Return ResourceManager.GetString("DocumentManager_CustomPropertyType_Enum_Double", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property DocumentManager_CustomPropertyType_Enum_Integer() As String
        Get
            Return ResourceManager.GetString("DocumentManager_CustomPropertyType_Enum_Integer", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property DocumentManager_CustomPropertyType_Enum_Text() As String
        Get
            Return ResourceManager.GetString("DocumentManager_CustomPropertyType_Enum_Text", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property DocumentManager_CustomPropertyType_Enum_Unknown() As String
        Get
            Return ResourceManager.GetString("DocumentManager_CustomPropertyType_Enum_Unknown", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property DocumentManager_CustomPropertyType_Enum_YesNo() As String
        Get
            Return ResourceManager.GetString("DocumentManager_CustomPropertyType_Enum_YesNo", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property DocumentManager_PropertyActions_Category() As String
        Get
            Return ResourceManager.GetString("DocumentManager_PropertyActions_Category", resourceCulture)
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
    
    Friend Shared ReadOnly Property GetDocumentManager_Description() As String
        Get
            Return ResourceManager.GetString("GetDocumentManager_Description", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property GetDocumentManager_DocumentManager_DefaultValue() As String
        Get
            Return ResourceManager.GetString("GetDocumentManager_DocumentManager_DefaultValue", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property GetDocumentManager_DocumentManager_Description() As String
        Get
            Return ResourceManager.GetString("GetDocumentManager_DocumentManager_Description", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property GetDocumentManager_DocumentManager_DisplayName() As String
        Get
            Return ResourceManager.GetString("GetDocumentManager_DocumentManager_DisplayName", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property GetDocumentManager_Msg_NoVariableForDocumentManager() As String
        Get
            Return ResourceManager.GetString("GetDocumentManager_Msg_NoVariableForDocumentManager", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property GetDocumentManager_Title() As String
        Get
            Return ResourceManager.GetString("GetDocumentManager_Title", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property GetPreviewPicture_BitmapFile_Description() As String
        Get
            Return ResourceManager.GetString("GetPreviewPicture_BitmapFile_Description", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property GetPreviewPicture_BitmapFile_DisplayName() As String
        Get
            Return ResourceManager.GetString("GetPreviewPicture_BitmapFile_DisplayName", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property GetPreviewPicture_Configuration_Description() As String
        Get
            Return ResourceManager.GetString("GetPreviewPicture_Configuration_Description", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property GetPreviewPicture_Configuration_DisplayName() As String
        Get
            Return ResourceManager.GetString("GetPreviewPicture_Configuration_DisplayName", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property GetPreviewPicture_Description() As String
        Get
            Return ResourceManager.GetString("GetPreviewPicture_Description", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property GetPreviewPicture_Msg_NutSupportetFileExtension() As String
        Get
            Return ResourceManager.GetString("GetPreviewPicture_Msg_NutSupportetFileExtension", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property GetPreviewPicture_Title() As String
        Get
            Return ResourceManager.GetString("GetPreviewPicture_Title", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property GetReferences_Description() As String
        Get
            Return ResourceManager.GetString("GetReferences_Description", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property GetReferences_References_Description() As String
        Get
            Return ResourceManager.GetString("GetReferences_References_Description", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property GetReferences_References_DisplayName() As String
        Get
            Return ResourceManager.GetString("GetReferences_References_DisplayName", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property GetReferences_Title() As String
        Get
            Return ResourceManager.GetString("GetReferences_Title", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property GetReferences_TopLevelOnly_Description() As String
        Get
            Return ResourceManager.GetString("GetReferences_TopLevelOnly_Description", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property GetReferences_TopLevelOnly_DisplayName() As String
        Get
            Return ResourceManager.GetString("GetReferences_TopLevelOnly_DisplayName", resourceCulture)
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
    
    Friend Shared ReadOnly Property Global_Msg_CantOpenFile() As String
        Get
            Return ResourceManager.GetString("Global_Msg_CantOpenFile", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Global_Msg_ConfigurationDoesNotExists() As String
        Get
            Return ResourceManager.GetString("Global_Msg_ConfigurationDoesNotExists", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Global_Msg_CouldntSpecifyFiletype() As String
        Get
            Return ResourceManager.GetString("Global_Msg_CouldntSpecifyFiletype", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Global_Msg_DrawingDontHaveConfigSpecificProperties() As String
        Get
            Return ResourceManager.GetString("Global_Msg_DrawingDontHaveConfigSpecificProperties", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Global_Msg_FileIsReadOnly() As String
        Get
            Return ResourceManager.GetString("Global_Msg_FileIsReadOnly", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Global_Msg_FileNotFoundException() As String
        Get
            Return ResourceManager.GetString("Global_Msg_FileNotFoundException", resourceCulture)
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
    
    Friend Shared ReadOnly Property Global_Msg_NotAnSwxDoc() As String
        Get
            Return ResourceManager.GetString("Global_Msg_NotAnSwxDoc", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Global_Msg_NoVariable() As String
        Get
            Return ResourceManager.GetString("Global_Msg_NoVariable", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Global_Msg_NoVariableForSolidWorksFile() As String
        Get
            Return ResourceManager.GetString("Global_Msg_NoVariableForSolidWorksFile", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Global_Msg_VersionNotSupported() As String
        Get
            Return ResourceManager.GetString("Global_Msg_VersionNotSupported", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Global_SolidWorksFile_Description() As String
        Get
            Return ResourceManager.GetString("Global_SolidWorksFile_Description", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Global_SolidWorksFile_DisplayName() As String
        Get
            Return ResourceManager.GetString("Global_SolidWorksFile_DisplayName", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Global_Str_VariableForSolidWorks() As String
        Get
            Return ResourceManager.GetString("Global_Str_VariableForSolidWorks", resourceCulture)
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
    
    Friend Shared ReadOnly Property Util_NoDocMgrObject() As String
        Get
            Return ResourceManager.GetString("Util_NoDocMgrObject", resourceCulture)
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
