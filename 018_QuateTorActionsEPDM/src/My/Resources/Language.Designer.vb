Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class Language

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("QuateTor.Actions.EPDM.Language", GetType(Language).Assembly)
                    resourceMan = temp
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

        Friend Shared ReadOnly Property AddShare_Description() As String
            Get
                Return ResourceManager.GetString("AddShare_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AddShare_FilePath_Description() As String
            Get
                Return ResourceManager.GetString("AddShare_FilePath_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AddShare_FilePath_Title() As String
            Get
                Return ResourceManager.GetString("AddShare_FilePath_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AddShare_FolderPath_Description() As String
            Get
                Return ResourceManager.GetString("AddShare_FolderPath_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AddShare_FolderPath_Title() As String
            Get
                Return ResourceManager.GetString("AddShare_FolderPath_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AddShare_Title() As String
            Get
                Return ResourceManager.GetString("AddShare_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CONNECTION_STATE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("CONNECTION_STATE_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CONNECTION_STATE_ISLOGGEDIN_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("CONNECTION_STATE_ISLOGGEDIN_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CONNECTION_STATE_ISLOGGEDIN_NAME() As String
            Get
                Return ResourceManager.GetString("CONNECTION_STATE_ISLOGGEDIN_NAME", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CONNECTION_STATE_TITLE() As String
            Get
                Return ResourceManager.GetString("CONNECTION_STATE_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_ADD_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_ADD_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_ADD_DOUBLE_FILENAME_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_ADD_DOUBLE_FILENAME_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_ADD_DOUBLE_FILENAME_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_ADD_DOUBLE_FILENAME_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_ADD_FOLDER_PATH_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_ADD_FOLDER_PATH_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_ADD_FOLDER_PATH_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_ADD_FOLDER_PATH_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_ADD_MESSAGE_DOUBLE_FILENAME() As String
            Get
                Return ResourceManager.GetString("FILE_ADD_MESSAGE_DOUBLE_FILENAME", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_ADD_MESSAGE_FILE_WITHIN_FOLDER() As String
            Get
                Return ResourceManager.GetString("FILE_ADD_MESSAGE_FILE_WITHIN_FOLDER", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_ADD_MESSAGE_SOURCEFILE_MISSING() As String
            Get
                Return ResourceManager.GetString("FILE_ADD_MESSAGE_SOURCEFILE_MISSING", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_ADD_MESSAGE_TARGETFOLDER_MISSING() As String
            Get
                Return ResourceManager.GetString("FILE_ADD_MESSAGE_TARGETFOLDER_MISSING", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_ADD_MESSAGE_TARGETFOLDER_PERMISSIONS() As String
            Get
                Return ResourceManager.GetString("FILE_ADD_MESSAGE_TARGETFOLDER_PERMISSIONS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_ADD_NEW_FILE_ID_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_ADD_NEW_FILE_ID_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_ADD_NEW_FILE_ID_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_ADD_NEW_FILE_ID_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_ADD_SOURCEPATH_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_ADD_SOURCEPATH_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_ADD_SOURCEPATH_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_ADD_SOURCEPATH_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_ADD_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_ADD_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_ADDREFERENCE_CHILD_MISSING() As String
            Get
                Return ResourceManager.GetString("FILE_ADDREFERENCE_CHILD_MISSING", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_ADDREFERENCE_CHILD_PATH_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_ADDREFERENCE_CHILD_PATH_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_ADDREFERENCE_CHILD_PATH_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_ADDREFERENCE_CHILD_PATH_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_ADDREFERENCE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_ADDREFERENCE_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_ADDREFERENCE_PARENT_LOGGEDOUT_WRONG_USER() As String
            Get
                Return ResourceManager.GetString("FILE_ADDREFERENCE_PARENT_LOGGEDOUT_WRONG_USER", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_ADDREFERENCE_PARENT_MISSING() As String
            Get
                Return ResourceManager.GetString("FILE_ADDREFERENCE_PARENT_MISSING", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_ADDREFERENCE_PARENT_PATH_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_ADDREFERENCE_PARENT_PATH_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_ADDREFERENCE_PARENT_PATH_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_ADDREFERENCE_PARENT_PATH_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_ADDREFERENCE_QUANTITY_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_ADDREFERENCE_QUANTITY_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_ADDREFERENCE_QUANTITY_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_ADDREFERENCE_QUANTITY_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_ADDREFERENCE_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_ADDREFERENCE_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_CHECKIN_COMMENT_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_CHECKIN_COMMENT_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_CHECKIN_COMMENT_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_CHECKIN_COMMENT_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_CHECKIN_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_CHECKIN_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_CHECKIN_FILEPATH_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_CHECKIN_FILEPATH_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_CHECKIN_FILEPATH_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_CHECKIN_FILEPATH_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_CHECKIN_MESSAGE_LOGGED_BY_DIFFERENT_USER() As String
            Get
                Return ResourceManager.GetString("FILE_CHECKIN_MESSAGE_LOGGED_BY_DIFFERENT_USER", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_CHECKIN_MESSAGE_LOGGED_ON_DIFFERENT_HOST() As String
            Get
                Return ResourceManager.GetString("FILE_CHECKIN_MESSAGE_LOGGED_ON_DIFFERENT_HOST", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_CHECKIN_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_CHECKIN_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_CHECKIN_VERSION_OVERWRITE() As String
            Get
                Return ResourceManager.GetString("FILE_CHECKIN_VERSION_OVERWRITE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_CHECKIN_VERSION_OVERWRITE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_CHECKIN_VERSION_OVERWRITE_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_CHECKOUT_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_CHECKOUT_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_CHECKOUT_FILEPATH_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_CHECKOUT_FILEPATH_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_CHECKOUT_FILEPATH_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_CHECKOUT_FILEPATH_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_CHECKOUT_MESSAGE_ALLREADY_CHECKED() As String
            Get
                Return ResourceManager.GetString("FILE_CHECKOUT_MESSAGE_ALLREADY_CHECKED", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_CHECKOUT_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_CHECKOUT_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_CURRENTSTATE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_CURRENTSTATE_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_CURRENTSTATE_FILEPATH_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_CURRENTSTATE_FILEPATH_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_CURRENTSTATE_FILEPATH_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_CURRENTSTATE_FILEPATH_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_CURRENTSTATE_MESSAGE_INVALID_FILEID() As String
            Get
                Return ResourceManager.GetString("FILE_CURRENTSTATE_MESSAGE_INVALID_FILEID", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_CURRENTSTATE_STATENAME_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_CURRENTSTATE_STATENAME_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_CURRENTSTATE_STATENAME_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_CURRENTSTATE_STATENAME_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_CURRENTSTATE_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_CURRENTSTATE_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_DELETE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_DELETE_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_DELETE_SOURCEPATH_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_DELETE_SOURCEPATH_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_DELETE_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_DELETE_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_DELETEFILE_DESTROY_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_DELETEFILE_DESTROY_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_DELETEFILE_DESTROY_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_DELETEFILE_DESTROY_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_DELETEFILE_SOURCEPATH_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_DELETEFILE_SOURCEPATH_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_EXPORT_COPY_CREATE_TARGETFOLDER_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_EXPORT_COPY_CREATE_TARGETFOLDER_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_EXPORT_COPY_CREATE_TARGETFOLDER_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_EXPORT_COPY_CREATE_TARGETFOLDER_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_EXPORT_COPY_OVERWRITE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_EXPORT_COPY_OVERWRITE_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_EXPORT_COPY_OVERWRITE_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_EXPORT_COPY_OVERWRITE_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_EXPORT_COPY_REFERENCES_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_EXPORT_COPY_REFERENCES_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_EXPORT_COPY_REFERENCES_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_EXPORT_COPY_REFERENCES_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_EXPORT_COPY_REMOVE_WRITEPROTECTION_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_EXPORT_COPY_REMOVE_WRITEPROTECTION_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_EXPORT_COPY_REMOVE_WRITEPROTECTION_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_EXPORT_COPY_REMOVE_WRITEPROTECTION_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_EXPORT_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_EXPORT_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_EXPORT_FILEPATH_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_EXPORT_FILEPATH_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_EXPORT_FILEPATH_INVALID() As String
            Get
                Return ResourceManager.GetString("FILE_EXPORT_FILEPATH_INVALID", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_EXPORT_FILEPATH_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_EXPORT_FILEPATH_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_EXPORT_FILEVERSION_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_EXPORT_FILEVERSION_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_EXPORT_FILEVERSION_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_EXPORT_FILEVERSION_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_EXPORT_FOLDERID_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_EXPORT_FOLDERID_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_EXPORT_SOURCEFOLDERID_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_EXPORT_SOURCEFOLDERID_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_EXPORT_SOURCEFOLDERID_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_EXPORT_SOURCEFOLDERID_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_EXPORT_TARGETFOLDER_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_EXPORT_TARGETFOLDER_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_EXPORT_TARGETFOLDER_INVALID() As String
            Get
                Return ResourceManager.GetString("FILE_EXPORT_TARGETFOLDER_INVALID", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_EXPORT_TARGETFOLDER_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_EXPORT_TARGETFOLDER_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_EXPORT_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_EXPORT_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_BOM_ASBUILD_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_GET_BOM_ASBUILD_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_BOM_ASBUILD_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_GET_BOM_ASBUILD_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_BOM_CONFIGURATION_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_GET_BOM_CONFIGURATION_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_BOM_CONFIGURATION_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_GET_BOM_CONFIGURATION_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_BOM_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_GET_BOM_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_BOM_FILEPATH_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_GET_BOM_FILEPATH_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_BOM_FILEPATH_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_GET_BOM_FILEPATH_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_BOM_FORMAT_CAD() As String
            Get
                Return ResourceManager.GetString("FILE_GET_BOM_FORMAT_CAD", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_BOM_FORMAT_COMPUTED() As String
            Get
                Return ResourceManager.GetString("FILE_GET_BOM_FORMAT_COMPUTED", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_BOM_FORMAT_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_GET_BOM_FORMAT_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_BOM_FORMAT_SAVED() As String
            Get
                Return ResourceManager.GetString("FILE_GET_BOM_FORMAT_SAVED", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_BOM_FORMAT_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_GET_BOM_FORMAT_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_BOM_LAYOUT_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_GET_BOM_LAYOUT_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_BOM_LAYOUT_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_GET_BOM_LAYOUT_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_BOM_RESULT_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_GET_BOM_RESULT_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_BOM_RESULT_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_GET_BOM_RESULT_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_BOM_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_GET_BOM_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_BOM_TYPE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_GET_BOM_TYPE_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_BOM_TYPE_FIRST_LEVEL() As String
            Get
                Return ResourceManager.GetString("FILE_GET_BOM_TYPE_FIRST_LEVEL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_BOM_TYPE_FULL() As String
            Get
                Return ResourceManager.GetString("FILE_GET_BOM_TYPE_FULL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_BOM_TYPE_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_GET_BOM_TYPE_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_BOM_VERSION_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_GET_BOM_VERSION_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_BOM_VERSION_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_GET_BOM_VERSION_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_CONFIGURATIONNAMES_CONFIGURATIONS_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_GET_CONFIGURATIONNAMES_CONFIGURATIONS_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_CONFIGURATIONNAMES_CONFIGURATIONS_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_GET_CONFIGURATIONNAMES_CONFIGURATIONS_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_CONFIGURATIONNAMES_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_GET_CONFIGURATIONNAMES_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_CONFIGURATIONNAMES_FILEPATH_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_GET_CONFIGURATIONNAMES_FILEPATH_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_CONFIGURATIONNAMES_FILEPATH_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_GET_CONFIGURATIONNAMES_FILEPATH_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_CONFIGURATIONNAMES_HAS_CONFIGURATIONS_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_GET_CONFIGURATIONNAMES_HAS_CONFIGURATIONS_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_CONFIGURATIONNAMES_HAS_CONFIGURATIONS_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_GET_CONFIGURATIONNAMES_HAS_CONFIGURATIONS_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_CONFIGURATIONNAMES_MESSAGE_FILEID_INVALID() As String
            Get
                Return ResourceManager.GetString("FILE_GET_CONFIGURATIONNAMES_MESSAGE_FILEID_INVALID", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_CONFIGURATIONNAMES_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_GET_CONFIGURATIONNAMES_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_CONFIGURATIONNAMES_VERSION_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_GET_CONFIGURATIONNAMES_VERSION_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_CONFIGURATIONNAMES_VERSION_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_GET_CONFIGURATIONNAMES_VERSION_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_REFERENCES_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_GET_REFERENCES_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_REFERENCES_DIRECTION_CHILD() As String
            Get
                Return ResourceManager.GetString("FILE_GET_REFERENCES_DIRECTION_CHILD", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_REFERENCES_DIRECTION_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_GET_REFERENCES_DIRECTION_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_REFERENCES_DIRECTION_PARENT() As String
            Get
                Return ResourceManager.GetString("FILE_GET_REFERENCES_DIRECTION_PARENT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_REFERENCES_DIRECTION_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_GET_REFERENCES_DIRECTION_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_REFERENCES_PATH_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_GET_REFERENCES_PATH_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_REFERENCES_PATH_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_GET_REFERENCES_PATH_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_REFERENCES_RESULT_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_GET_REFERENCES_RESULT_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_REFERENCES_RESULT_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_GET_REFERENCES_RESULT_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_REFERENCES_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_GET_REFERENCES_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_REFERENCES_VERSION_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_GET_REFERENCES_VERSION_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_GET_REFERENCES_VERSION_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_GET_REFERENCES_VERSION_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_RENAME_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_RENAME_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_RENAME_NEWFILENAME_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_RENAME_NEWFILENAME_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_RENAME_NEWFILENAME_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_RENAME_NEWFILENAME_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_RENAME_NEWFILEPATH_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_RENAME_NEWFILEPATH_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_RENAME_NEWFILEPATH_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_RENAME_NEWFILEPATH_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_RENAME_SOURCEPATH_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_RENAME_SOURCEPATH_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_RENAME_SOURCEPATH_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_RENAME_SOURCEPATH_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_RENAME_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_RENAME_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_STATECHANGE_COMMENT_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_STATECHANGE_COMMENT_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_STATECHANGE_COMMENT_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_STATECHANGE_COMMENT_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_STATECHANGE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_STATECHANGE_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_STATECHANGE_FILEPATH_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_STATECHANGE_FILEPATH_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_STATECHANGE_FILEPATH_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_STATECHANGE_FILEPATH_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_STATECHANGE_FOLDERID_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_STATECHANGE_FOLDERID_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_STATECHANGE_FOLDERID_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_STATECHANGE_FOLDERID_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_STATECHANGE_MESSAGE_FILEPATH_INVALID() As String
            Get
                Return ResourceManager.GetString("FILE_STATECHANGE_MESSAGE_FILEPATH_INVALID", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_STATECHANGE_POSSIBLE_TARGETS_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_STATECHANGE_POSSIBLE_TARGETS_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_STATECHANGE_POSSIBLE_TARGETS_FILEPATH_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_STATECHANGE_POSSIBLE_TARGETS_FILEPATH_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_STATECHANGE_POSSIBLE_TARGETS_FILEPATH_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_STATECHANGE_POSSIBLE_TARGETS_FILEPATH_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_STATECHANGE_POSSIBLE_TARGETS_TARGETSTATE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_STATECHANGE_POSSIBLE_TARGETS_TARGETSTATE_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_STATECHANGE_POSSIBLE_TARGETS_TARGETSTATE_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_STATECHANGE_POSSIBLE_TARGETS_TARGETSTATE_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_STATECHANGE_POSSIBLE_TARGETS_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_STATECHANGE_POSSIBLE_TARGETS_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_STATECHANGE_TARGETSTATE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("FILE_STATECHANGE_TARGETSTATE_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_STATECHANGE_TARGETSTATE_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_STATECHANGE_TARGETSTATE_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_STATECHANGE_TITLE() As String
            Get
                Return ResourceManager.GetString("FILE_STATECHANGE_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileInfo_Description() As String
            Get
                Return ResourceManager.GetString("FileInfo_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileInfo_FileExists_Description() As String
            Get
                Return ResourceManager.GetString("FileInfo_FileExists_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileInfo_FileExists_Title() As String
            Get
                Return ResourceManager.GetString("FileInfo_FileExists_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileInfo_FileId_Description() As String
            Get
                Return ResourceManager.GetString("FileInfo_FileId_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileInfo_FileId_Title() As String
            Get
                Return ResourceManager.GetString("FileInfo_FileId_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileInfo_FilePath_Description() As String
            Get
                Return ResourceManager.GetString("FileInfo_FilePath_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileInfo_FilePath_Title() As String
            Get
                Return ResourceManager.GetString("FileInfo_FilePath_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileInfo_FolderId_Description() As String
            Get
                Return ResourceManager.GetString("FileInfo_FolderId_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileInfo_FolderId_Title() As String
            Get
                Return ResourceManager.GetString("FileInfo_FolderId_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileInfo_LocalVersionNo_Description() As String
            Get
                Return ResourceManager.GetString("FileInfo_LocalVersionNo_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileInfo_LocalVersionNo_Title() As String
            Get
                Return ResourceManager.GetString("FileInfo_LocalVersionNo_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileInfo_Locked_Description() As String
            Get
                Return ResourceManager.GetString("FileInfo_Locked_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileInfo_Locked_Title() As String
            Get
                Return ResourceManager.GetString("FileInfo_Locked_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileInfo_LockedByUser_Description() As String
            Get
                Return ResourceManager.GetString("FileInfo_LockedByUser_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileInfo_LockedByUser_Title() As String
            Get
                Return ResourceManager.GetString("FileInfo_LockedByUser_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileInfo_LockedInFolder_Description() As String
            Get
                Return ResourceManager.GetString("FileInfo_LockedInFolder_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileInfo_LockedInFolder_Title() As String
            Get
                Return ResourceManager.GetString("FileInfo_LockedInFolder_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileInfo_LockedOnComputer_Description() As String
            Get
                Return ResourceManager.GetString("FileInfo_LockedOnComputer_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileInfo_LockedOnComputer_Title() As String
            Get
                Return ResourceManager.GetString("FileInfo_LockedOnComputer_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileInfo_Title() As String
            Get
                Return ResourceManager.GetString("FileInfo_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GET_LOCAL_FILE_ASBUILD_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("GET_LOCAL_FILE_ASBUILD_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GET_LOCAL_FILE_ASBUILD_TITLE() As String
            Get
                Return ResourceManager.GetString("GET_LOCAL_FILE_ASBUILD_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GET_LOCAL_FILE_CREATE_TARGETDIRECTORY_ERROR() As String
            Get
                Return ResourceManager.GetString("GET_LOCAL_FILE_CREATE_TARGETDIRECTORY_ERROR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GET_LOCAL_FILE_FILEVERSION_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("GET_LOCAL_FILE_FILEVERSION_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GET_LOCAL_FILE_FILEVERSION_TITLE() As String
            Get
                Return ResourceManager.GetString("GET_LOCAL_FILE_FILEVERSION_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GET_LOCAL_FILE_OVERWRITE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("GET_LOCAL_FILE_OVERWRITE_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GET_LOCAL_FILE_OVERWRITE_TITLE() As String
            Get
                Return ResourceManager.GetString("GET_LOCAL_FILE_OVERWRITE_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GET_LOCAL_FILE_PATH_DESCRITPION() As String
            Get
                Return ResourceManager.GetString("GET_LOCAL_FILE_PATH_DESCRITPION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GET_LOCAL_FILE_PATH_TITLE() As String
            Get
                Return ResourceManager.GetString("GET_LOCAL_FILE_PATH_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GET_LOCAL_FILE_REMOVE_WRITEPROTECTION() As String
            Get
                Return ResourceManager.GetString("GET_LOCAL_FILE_REMOVE_WRITEPROTECTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GET_LOCAL_FILE_REMOVE_WRITEPROTECTION_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("GET_LOCAL_FILE_REMOVE_WRITEPROTECTION_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GET_LOCAL_FILE_TITLE() As String
            Get
                Return ResourceManager.GetString("GET_LOCAL_FILE_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GET_LOCAL_FILE_TITLE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("GET_LOCAL_FILE_TITLE_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GET_LOCAL_FILE_WITH_REFERNCES_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("GET_LOCAL_FILE_WITH_REFERNCES_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GET_LOCAL_FILE_WITH_REFERNCES_TITLE() As String
            Get
                Return ResourceManager.GetString("GET_LOCAL_FILE_WITH_REFERNCES_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GET_LOCAL_TARGETFOLDER_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("GET_LOCAL_TARGETFOLDER_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GET_LOCAL_TARGETFOLDER_TITLE() As String
            Get
                Return ResourceManager.GetString("GET_LOCAL_TARGETFOLDER_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Category_Connection() As String
            Get
                Return ResourceManager.GetString("Global_Category_Connection", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Category_File() As String
            Get
                Return ResourceManager.GetString("Global_Category_File", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Category_Folder() As String
            Get
                Return ResourceManager.GetString("Global_Category_Folder", resourceCulture)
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

        Friend Shared ReadOnly Property Global_Category_Tools() As String
            Get
                Return ResourceManager.GetString("Global_Category_Tools", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Category_Variables() As String
            Get
                Return ResourceManager.GetString("Global_Category_Variables", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_EPDM_DefaultValue() As String
            Get
                Return ResourceManager.GetString("Global_EPDM_DefaultValue", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_EPDM_DefaultValue_VERSION_NOT_MET() As String
            Get
                Return ResourceManager.GetString("Global_EPDM_DefaultValue_VERSION_NOT_MET", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_EPDM_Description() As String
            Get
                Return ResourceManager.GetString("Global_EPDM_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_EPDM_Title() As String
            Get
                Return ResourceManager.GetString("Global_EPDM_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_EPDMMissing() As String
            Get
                Return ResourceManager.GetString("Global_Msg_EPDMMissing", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_EPDMObjectError() As String
            Get
                Return ResourceManager.GetString("Global_Msg_EPDMObjectError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_InvalidFilePath() As String
            Get
                Return ResourceManager.GetString("Global_Msg_InvalidFilePath", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_InvalidFolderPath() As String
            Get
                Return ResourceManager.GetString("Global_Msg_InvalidFolderPath", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Login_AutoLogin_Description() As String
            Get
                Return ResourceManager.GetString("Login_AutoLogin_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Login_AutoLogin_Title() As String
            Get
                Return ResourceManager.GetString("Login_AutoLogin_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Login_Description() As String
            Get
                Return ResourceManager.GetString("Login_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Login_Password_Description() As String
            Get
                Return ResourceManager.GetString("Login_Password_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Login_Password_Title() As String
            Get
                Return ResourceManager.GetString("Login_Password_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Login_RootFolderPath_Description() As String
            Get
                Return ResourceManager.GetString("Login_RootFolderPath_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Login_RootFolderPath_Title() As String
            Get
                Return ResourceManager.GetString("Login_RootFolderPath_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Login_Title() As String
            Get
                Return ResourceManager.GetString("Login_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Login_User_Description() As String
            Get
                Return ResourceManager.GetString("Login_User_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Login_User_Title() As String
            Get
                Return ResourceManager.GetString("Login_User_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Login_Vault_Description() As String
            Get
                Return ResourceManager.GetString("Login_Vault_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Login_Vault_Title() As String
            Get
                Return ResourceManager.GetString("Login_Vault_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LoginInfo_Email_Description() As String
            Get
                Return ResourceManager.GetString("LoginInfo_Email_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LoginInfo_Email_DisplayName() As String
            Get
                Return ResourceManager.GetString("LoginInfo_Email_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SearchFiles_Count_Description() As String
            Get
                Return ResourceManager.GetString("SearchFiles_Count_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SearchFiles_Count_Title() As String
            Get
                Return ResourceManager.GetString("SearchFiles_Count_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SearchFiles_Description() As String
            Get
                Return ResourceManager.GetString("SearchFiles_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SearchFiles_FileName_Description() As String
            Get
                Return ResourceManager.GetString("SearchFiles_FileName_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SearchFiles_FileName_Title() As String
            Get
                Return ResourceManager.GetString("SearchFiles_FileName_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SearchFiles_Files_DefaultValue() As String
            Get
                Return ResourceManager.GetString("SearchFiles_Files_DefaultValue", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SearchFiles_Files_Description() As String
            Get
                Return ResourceManager.GetString("SearchFiles_Files_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SearchFiles_Files_Title() As String
            Get
                Return ResourceManager.GetString("SearchFiles_Files_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SearchFiles_Msg_FileNameMustNotBeEmpty() As String
            Get
                Return ResourceManager.GetString("SearchFiles_Msg_FileNameMustNotBeEmpty", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SearchFiles_Title() As String
            Get
                Return ResourceManager.GetString("SearchFiles_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_FILE_CHECKPATH_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("TOOL_FILE_CHECKPATH_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_FILE_CHECKPATH_FILEID_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("TOOL_FILE_CHECKPATH_FILEID_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_FILE_CHECKPATH_FILEID_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_FILE_CHECKPATH_FILEID_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_FILE_CHECKPATH_FOLDERID_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("TOOL_FILE_CHECKPATH_FOLDERID_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_FILE_CHECKPATH_FOLDERID_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_FILE_CHECKPATH_FOLDERID_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_FILE_CHECKPATH_INPUTPATH_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("TOOL_FILE_CHECKPATH_INPUTPATH_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_FILE_CHECKPATH_INPUTPATH_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_FILE_CHECKPATH_INPUTPATH_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_FILE_CHECKPATH_OUTPUTPATH_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("TOOL_FILE_CHECKPATH_OUTPUTPATH_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_FILE_CHECKPATH_OUTPUTPATH_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_FILE_CHECKPATH_OUTPUTPATH_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_FILE_CHECKPATH_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_FILE_CHECKPATH_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_FOLDER_CLEAR_CACHE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("TOOL_FOLDER_CLEAR_CACHE_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_FOLDER_CLEAR_CACHE_FILE_DIDNT_EXIST() As String
            Get
                Return ResourceManager.GetString("TOOL_FOLDER_CLEAR_CACHE_FILE_DIDNT_EXIST", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_FOLDER_CLEAR_CACHE_FOLDER_DIDNT_EXIST() As String
            Get
                Return ResourceManager.GetString("TOOL_FOLDER_CLEAR_CACHE_FOLDER_DIDNT_EXIST", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_FOLDER_CLEAR_CACHE_OPTION_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("TOOL_FOLDER_CLEAR_CACHE_OPTION_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_FOLDER_CLEAR_CACHE_OPTION_RECURSIV_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("TOOL_FOLDER_CLEAR_CACHE_OPTION_RECURSIV_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_FOLDER_CLEAR_CACHE_OPTION_RECURSIV_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_FOLDER_CLEAR_CACHE_OPTION_RECURSIV_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_FOLDER_CLEAR_CACHE_OPTION_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_FOLDER_CLEAR_CACHE_OPTION_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_FOLDER_CLEAR_CACHE_PATH_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("TOOL_FOLDER_CLEAR_CACHE_PATH_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_FOLDER_CLEAR_CACHE_PATH_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_FOLDER_CLEAR_CACHE_PATH_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_FOLDER_CLEAR_CACHE_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_FOLDER_CLEAR_CACHE_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_FILENAME_FROM_ID_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_FILENAME_FROM_ID_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_FILENAME_FROM_ID_FileId_Description() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_FILENAME_FROM_ID_FileId_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_FILENAME_FROM_ID_FileId_DisplayName() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_FILENAME_FROM_ID_FileId_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_FILENAME_FROM_ID_Filename_Description() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_FILENAME_FROM_ID_Filename_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_FILENAME_FROM_ID_Filename_DisplayName() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_FILENAME_FROM_ID_Filename_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_FILENAME_FROM_ID_FolderId_Description() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_FILENAME_FROM_ID_FolderId_Description", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_FILENAME_FROM_ID_FolderId_DisplayName() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_FILENAME_FROM_ID_FolderId_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_FILENAME_FROM_ID_Msg_FileId_not_numeric() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_FILENAME_FROM_ID_Msg_FileId_not_numeric", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_FILENAME_FROM_ID_Msg_FolderId_not_numeric() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_FILENAME_FROM_ID_Msg_FolderId_not_numeric", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_FILENAME_FROM_ID_Msg_Invalid_FileId() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_FILENAME_FROM_ID_Msg_Invalid_FileId", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_FILENAME_FROM_ID_Msg_Invalid_FolderId() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_FILENAME_FROM_ID_Msg_Invalid_FolderId", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_FILENAME_FROM_ID_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_FILENAME_FROM_ID_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_FOLDER_FROM_ID_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_FOLDER_FROM_ID_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_FOLDER_FROM_ID_FOLDERID_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_FOLDER_FROM_ID_FOLDERID_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_FOLDER_FROM_ID_FOLDERID_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_FOLDER_FROM_ID_FOLDERID_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_FOLDER_FROM_ID_MESSAGE_EXTERNAL_PATH() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_FOLDER_FROM_ID_MESSAGE_EXTERNAL_PATH", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_FOLDER_FROM_ID_MESSAGE_INVALID_PATH() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_FOLDER_FROM_ID_MESSAGE_INVALID_PATH", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_FOLDER_FROM_ID_PATH_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_FOLDER_FROM_ID_PATH_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_FOLDER_FROM_ID_PATH_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_FOLDER_FROM_ID_PATH_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_FOLDER_FROM_ID_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_FOLDER_FROM_ID_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_ID_FROM_FILEPATH_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_ID_FROM_FILEPATH_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_ID_FROM_FILEPATH_DESCRIPTION_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_ID_FROM_FILEPATH_DESCRIPTION_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_ID_FROM_FILEPATH_ID_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_ID_FROM_FILEPATH_ID_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_ID_FROM_FILEPATH_ID_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_ID_FROM_FILEPATH_ID_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_ID_FROM_FILEPATH_MESSAGE_NON_EPDM_FOLDER() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_ID_FROM_FILEPATH_MESSAGE_NON_EPDM_FOLDER", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_ID_FROM_FILEPATH_MESSAGE_NON_PDMP_FOLDER() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_ID_FROM_FILEPATH_MESSAGE_NON_PDMP_FOLDER", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_ID_FROM_FILEPATH_PATH_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_ID_FROM_FILEPATH_PATH_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_ID_FROM_FILEPATH_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_ID_FROM_FILEPATH_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_IDS_FROM_FILENAME_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_IDS_FROM_FILENAME_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_IDS_FROM_FILENAME_FILENAME_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_IDS_FROM_FILENAME_FILENAME_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_IDS_FROM_FILENAME_FILENAME_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_IDS_FROM_FILENAME_FILENAME_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_IDS_FROM_FILENAME_IDS_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_IDS_FROM_FILENAME_IDS_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_IDS_FROM_FILENAME_IDS_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_IDS_FROM_FILENAME_IDS_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_IDS_FROM_FILENAME_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_IDS_FROM_FILENAME_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_SERIALNUMBER_FROM_NUMBERGENERATOR_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_SERIALNUMBER_FROM_NUMBERGENERATOR_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_SERIALNUMBER_FROM_NUMBERGENERATOR_NAME_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_SERIALNUMBER_FROM_NUMBERGENERATOR_NAME_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_SERIALNUMBER_FROM_NUMBERGENERATOR_NAME_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_SERIALNUMBER_FROM_NUMBERGENERATOR_NAME_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_SERIALNUMBER_FROM_NUMBERGENERATOR_SERIALNUMBER_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_SERIALNUMBER_FROM_NUMBERGENERATOR_SERIALNUMBER_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_SERIALNUMBER_FROM_NUMBERGENERATOR_SERIALNUMBER_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_SERIALNUMBER_FROM_NUMBERGENERATOR_SERIALNUMBER_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_SERIALNUMBER_FROM_NUMBERGENERATOR_SERNO_NOT_EXISTING() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_SERIALNUMBER_FROM_NUMBERGENERATOR_SERNO_NOT_EXISTING", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_GET_SERIALNUMBER_FROM_NUMBERGENERATOR_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_GET_SERIALNUMBER_FROM_NUMBERGENERATOR_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_LOGIN_INFO_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("TOOL_LOGIN_INFO_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_LOGIN_INFO_FULLNAME_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("TOOL_LOGIN_INFO_FULLNAME_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_LOGIN_INFO_FULLNAME_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_LOGIN_INFO_FULLNAME_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_LOGIN_INFO_INITIALS_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("TOOL_LOGIN_INFO_INITIALS_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_LOGIN_INFO_INITIALS_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_LOGIN_INFO_INITIALS_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_LOGIN_INFO_NAME_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("TOOL_LOGIN_INFO_NAME_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_LOGIN_INFO_NAME_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_LOGIN_INFO_NAME_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_LOGIN_INFO_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_LOGIN_INFO_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_LOGIN_INFO_USERDATA_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("TOOL_LOGIN_INFO_USERDATA_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_LOGIN_INFO_USERDATA_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_LOGIN_INFO_USERDATA_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_LOGIN_LIST_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("TOOL_LOGIN_LIST_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_LOGIN_LIST_LIST_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("TOOL_LOGIN_LIST_LIST_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_LOGIN_LIST_LIST_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_LOGIN_LIST_LIST_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_LOGIN_LIST_ONLY_LOGGEDIN_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("TOOL_LOGIN_LIST_ONLY_LOGGEDIN_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_LOGIN_LIST_ONLY_LOGGEDIN_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_LOGIN_LIST_ONLY_LOGGEDIN_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_LOGIN_LIST_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_LOGIN_LIST_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_SEND_NOTIFICATION_BODY_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("TOOL_SEND_NOTIFICATION_BODY_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_SEND_NOTIFICATION_BODY_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_SEND_NOTIFICATION_BODY_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_SEND_NOTIFICATION_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("TOOL_SEND_NOTIFICATION_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_SEND_NOTIFICATION_RECIPIENT_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("TOOL_SEND_NOTIFICATION_RECIPIENT_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_SEND_NOTIFICATION_RECIPIENT_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_SEND_NOTIFICATION_RECIPIENT_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_SEND_NOTIFICATION_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_SEND_NOTIFICATION_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_SEND_NOTIFICATION_TITLE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("TOOL_SEND_NOTIFICATION_TITLE_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TOOL_SEND_NOTIFICATION_TITLE_TITLE() As String
            Get
                Return ResourceManager.GetString("TOOL_SEND_NOTIFICATION_TITLE_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_BULK_WRITE_ALLCONFIGS_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("VARIABLE_BULK_WRITE_ALLCONFIGS_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_BULK_WRITE_ALLCONFIGS_TITLE() As String
            Get
                Return ResourceManager.GetString("VARIABLE_BULK_WRITE_ALLCONFIGS_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_BULK_WRITE_VALUE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("VARIABLE_BULK_WRITE_VALUE_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_BULK_WRITE_VALUE_TABLE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("VARIABLE_BULK_WRITE_VALUE_TABLE_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_BULK_WRITE_VALUE_TABLE_TITLE() As String
            Get
                Return ResourceManager.GetString("VARIABLE_BULK_WRITE_VALUE_TABLE_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_BULK_WRITE_VALUE_TITLE() As String
            Get
                Return ResourceManager.GetString("VARIABLE_BULK_WRITE_VALUE_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_CREATEFOLDERPATH_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("VARIABLE_CREATEFOLDERPATH_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_CREATEFOLDERPATH_PATH_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("VARIABLE_CREATEFOLDERPATH_PATH_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_CREATEFOLDERPATH_PATH_TITLE() As String
            Get
                Return ResourceManager.GetString("VARIABLE_CREATEFOLDERPATH_PATH_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_CREATEFOLDERPATH_TITLE() As String
            Get
                Return ResourceManager.GetString("VARIABLE_CREATEFOLDERPATH_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_FOLDER_READ_VALUE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("VARIABLE_FOLDER_READ_VALUE_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_FOLDER_READ_VALUE_FILEPATH_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("VARIABLE_FOLDER_READ_VALUE_FILEPATH_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_FOLDER_READ_VALUE_FILEPATH_TITLE() As String
            Get
                Return ResourceManager.GetString("VARIABLE_FOLDER_READ_VALUE_FILEPATH_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_FOLDER_READ_VALUE_TITLE() As String
            Get
                Return ResourceManager.GetString("VARIABLE_FOLDER_READ_VALUE_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_FOLDER_READ_VALUE_VALUE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("VARIABLE_FOLDER_READ_VALUE_VALUE_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_FOLDER_READ_VALUE_VALUE_TITLE() As String
            Get
                Return ResourceManager.GetString("VARIABLE_FOLDER_READ_VALUE_VALUE_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_FOLDER_READ_VALUE_VARIABLENAME_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("VARIABLE_FOLDER_READ_VALUE_VARIABLENAME_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_FOLDER_READ_VALUE_VARIABLENAME_TITLE() As String
            Get
                Return ResourceManager.GetString("VARIABLE_FOLDER_READ_VALUE_VARIABLENAME_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_FOLDER_WRITE_VALUE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("VARIABLE_FOLDER_WRITE_VALUE_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_FOLDER_WRITE_VALUE_FILEPATH_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("VARIABLE_FOLDER_WRITE_VALUE_FILEPATH_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_FOLDER_WRITE_VALUE_FILEPATH_TITLE() As String
            Get
                Return ResourceManager.GetString("VARIABLE_FOLDER_WRITE_VALUE_FILEPATH_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_FOLDER_WRITE_VALUE_TITLE() As String
            Get
                Return ResourceManager.GetString("VARIABLE_FOLDER_WRITE_VALUE_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_FOLDER_WRITE_VALUE_VALUE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("VARIABLE_FOLDER_WRITE_VALUE_VALUE_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_FOLDER_WRITE_VALUE_VALUE_TITLE() As String
            Get
                Return ResourceManager.GetString("VARIABLE_FOLDER_WRITE_VALUE_VALUE_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_FOLDER_WRITE_VALUE_VARIABLENAME_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("VARIABLE_FOLDER_WRITE_VALUE_VARIABLENAME_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_FOLDER_WRITE_VALUE_VARIABLENAME_TITLE() As String
            Get
                Return ResourceManager.GetString("VARIABLE_FOLDER_WRITE_VALUE_VARIABLENAME_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_GET_VARIABLENAMES_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("VARIABLE_GET_VARIABLENAMES_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_GET_VARIABLENAMES_TITLE() As String
            Get
                Return ResourceManager.GetString("VARIABLE_GET_VARIABLENAMES_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_GET_VARIABLENAMES_VARIABLELIST_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("VARIABLE_GET_VARIABLENAMES_VARIABLELIST_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_GET_VARIABLENAMES_VARIABLELIST_TITLE() As String
            Get
                Return ResourceManager.GetString("VARIABLE_GET_VARIABLENAMES_VARIABLELIST_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_READ_VALUE_CONFIGURATION_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("VARIABLE_READ_VALUE_CONFIGURATION_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_READ_VALUE_CONFIGURATION_TITLE() As String
            Get
                Return ResourceManager.GetString("VARIABLE_READ_VALUE_CONFIGURATION_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_READ_VALUE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("VARIABLE_READ_VALUE_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_READ_VALUE_FILEPATH_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("VARIABLE_READ_VALUE_FILEPATH_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_READ_VALUE_FILEPATH_TITLE() As String
            Get
                Return ResourceManager.GetString("VARIABLE_READ_VALUE_FILEPATH_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_READ_VALUE_TITLE() As String
            Get
                Return ResourceManager.GetString("VARIABLE_READ_VALUE_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_READ_VALUE_VALUE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("VARIABLE_READ_VALUE_VALUE_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_READ_VALUE_VALUE_TITLE() As String
            Get
                Return ResourceManager.GetString("VARIABLE_READ_VALUE_VALUE_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_READ_VALUE_VARIABLENAME_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("VARIABLE_READ_VALUE_VARIABLENAME_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_READ_VALUE_VARIABLENAME_TITLE() As String
            Get
                Return ResourceManager.GetString("VARIABLE_READ_VALUE_VARIABLENAME_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_READ_VALUE_VERSION_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("VARIABLE_READ_VALUE_VERSION_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_READ_VALUE_VERSION_TITLE() As String
            Get
                Return ResourceManager.GetString("VARIABLE_READ_VALUE_VERSION_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_WRITE_VALUE_CONFIGURATION_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("VARIABLE_WRITE_VALUE_CONFIGURATION_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_WRITE_VALUE_CONFIGURATION_TITLE() As String
            Get
                Return ResourceManager.GetString("VARIABLE_WRITE_VALUE_CONFIGURATION_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_WRITE_VALUE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("VARIABLE_WRITE_VALUE_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_WRITE_VALUE_FILEPATH_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("VARIABLE_WRITE_VALUE_FILEPATH_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_WRITE_VALUE_FILEPATH_TITLE() As String
            Get
                Return ResourceManager.GetString("VARIABLE_WRITE_VALUE_FILEPATH_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_WRITE_VALUE_TITLE() As String
            Get
                Return ResourceManager.GetString("VARIABLE_WRITE_VALUE_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_WRITE_VALUE_UPDATEALLCONFIGURATIONS_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("VARIABLE_WRITE_VALUE_UPDATEALLCONFIGURATIONS_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_WRITE_VALUE_UPDATEALLCONFIGURATIONS_TITLE() As String
            Get
                Return ResourceManager.GetString("VARIABLE_WRITE_VALUE_UPDATEALLCONFIGURATIONS_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_WRITE_VALUE_VALUE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("VARIABLE_WRITE_VALUE_VALUE_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_WRITE_VALUE_VALUE_TITLE() As String
            Get
                Return ResourceManager.GetString("VARIABLE_WRITE_VALUE_VALUE_TITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_WRITE_VALUE_VARIABLENAME_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("VARIABLE_WRITE_VALUE_VARIABLENAME_DESCRIPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VARIABLE_WRITE_VALUE_VARIABLENAME_TITLE() As String
            Get
                Return ResourceManager.GetString("VARIABLE_WRITE_VALUE_VARIABLENAME_TITLE", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
