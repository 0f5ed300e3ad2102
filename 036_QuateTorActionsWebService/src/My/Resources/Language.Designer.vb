Namespace My.Resources
    
    '''<summary>
    '''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class Language
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        Friend Sub New()
        End Sub
        
        '''<summary>
        '''  Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("QuateTor.Actions.WebService.Language", GetType(Language).Assembly)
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
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend Shared ReadOnly Property GLOBAL_CATEGORY_INPUT() As String
            Get
                Return ResourceManager.GetString("GLOBAL_CATEGORY_INPUT", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GLOBAL_CATEGORY_INPUT_WEBSERVICE_REST_Basic() As String
            Get
                Return ResourceManager.GetString("GLOBAL_CATEGORY_INPUT_WEBSERVICE_REST_Basic", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GLOBAL_CATEGORY_INPUT_WEBSERVICE_REST_NTLM() As String
            Get
                Return ResourceManager.GetString("GLOBAL_CATEGORY_INPUT_WEBSERVICE_REST_NTLM", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GLOBAL_CATEGORY_INPUT_WEBSERVICE_REST_OAuth2Token() As String
            Get
                Return ResourceManager.GetString("GLOBAL_CATEGORY_INPUT_WEBSERVICE_REST_OAuth2Token", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GLOBAL_CATEGORY_OUTPUT() As String
            Get
                Return ResourceManager.GetString("GLOBAL_CATEGORY_OUTPUT", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_ADD_ATTRIBUTE_TITLE() As String
            Get
                Return ResourceManager.GetString("JSON_ADD_ATTRIBUTE_TITLE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_ADD_ATTRIBUTE_TITLE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("JSON_ADD_ATTRIBUTE_TITLE_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_ADD_OBJECT() As String
            Get
                Return ResourceManager.GetString("JSON_ADD_OBJECT", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_ADD_OBJECT_TITLE() As String
            Get
                Return ResourceManager.GetString("JSON_ADD_OBJECT_TITLE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_ADD_OBJECT_TITLE_DESCRIPTPION() As String
            Get
                Return ResourceManager.GetString("JSON_ADD_OBJECT_TITLE_DESCRIPTPION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_AddArrayItem() As String
            Get
                Return ResourceManager.GetString("JSON_AddArrayItem", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_AddArrayItem_TITLE() As String
            Get
                Return ResourceManager.GetString("JSON_AddArrayItem_TITLE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_AddArrayItem_TITLE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("JSON_AddArrayItem_TITLE_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_ARRAY_OBJECT_ADD_NAME() As String
            Get
                Return ResourceManager.GetString("JSON_ARRAY_OBJECT_ADD_NAME", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_ARRAY_OBJECT_ADD_NAME_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("JSON_ARRAY_OBJECT_ADD_NAME_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_ARRAY_VALUE_OBJECT_NAME() As String
            Get
                Return ResourceManager.GetString("JSON_ARRAY_VALUE_OBJECT_NAME", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_ARRAY_VALUE_OBJECT_NAME_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("JSON_ARRAY_VALUE_OBJECT_NAME_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_ATTRIBUTE_ADD_NAME() As String
            Get
                Return ResourceManager.GetString("JSON_ATTRIBUTE_ADD_NAME", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_ATTRIBUTE_ADD_NAME_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("JSON_ATTRIBUTE_ADD_NAME_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_ATTRIBUTE_VALUE() As String
            Get
                Return ResourceManager.GetString("JSON_ATTRIBUTE_VALUE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_ATTRIBUTE_VALUE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("JSON_ATTRIBUTE_VALUE_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_CATEGORY() As String
            Get
                Return ResourceManager.GetString("JSON_CATEGORY", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_ELEMENT_READ_PATH_IN() As String
            Get
                Return ResourceManager.GetString("JSON_ELEMENT_READ_PATH_IN", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_ELEMENT_READ_PATH_IN_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("JSON_ELEMENT_READ_PATH_IN_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_ELEMENT_REMOVE() As String
            Get
                Return ResourceManager.GetString("JSON_ELEMENT_REMOVE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_ELEMENT_REMOVE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("JSON_ELEMENT_REMOVE_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_ELEMENT_REMOVE_NAME() As String
            Get
                Return ResourceManager.GetString("JSON_ELEMENT_REMOVE_NAME", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_ELEMENT_REMOVE_NAME_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("JSON_ELEMENT_REMOVE_NAME_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_ELEMENT_REMOVE_PATH_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("JSON_ELEMENT_REMOVE_PATH_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_ELEMENT_REMOVE_PATH_IN() As String
            Get
                Return ResourceManager.GetString("JSON_ELEMENT_REMOVE_PATH_IN", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_ERROR_MISSING_ATTRIBUTENAME() As String
            Get
                Return ResourceManager.GetString("JSON_ERROR_MISSING_ATTRIBUTENAME", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_ERROR_MISSING_OBJECTNAME() As String
            Get
                Return ResourceManager.GetString("JSON_ERROR_MISSING_OBJECTNAME", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_JSON_IN() As String
            Get
                Return ResourceManager.GetString("JSON_JSON_IN", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_JSON_IN_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("JSON_JSON_IN_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_JSON_OUT() As String
            Get
                Return ResourceManager.GetString("JSON_JSON_OUT", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_JSON_OUT_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("JSON_JSON_OUT_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_OBJECT_ADD_NAME() As String
            Get
                Return ResourceManager.GetString("JSON_OBJECT_ADD_NAME", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_OBJECT_ADD_NAME_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("JSON_OBJECT_ADD_NAME_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_PATH_IN() As String
            Get
                Return ResourceManager.GetString("JSON_PATH_IN", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_PATH_IN_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("JSON_PATH_IN_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_PATH_OUT() As String
            Get
                Return ResourceManager.GetString("JSON_PATH_OUT", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_PATH_OUT_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("JSON_PATH_OUT_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_READ_ELEMENT_NAME() As String
            Get
                Return ResourceManager.GetString("JSON_READ_ELEMENT_NAME", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_READ_ELEMENT_NAME_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("JSON_READ_ELEMENT_NAME_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_READ_ELEMENT_TITLE() As String
            Get
                Return ResourceManager.GetString("JSON_READ_ELEMENT_TITLE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_READ_ELEMENT_TITLE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("JSON_READ_ELEMENT_TITLE_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_REMOVE_ELEMENT_TITLE() As String
            Get
                Return ResourceManager.GetString("JSON_REMOVE_ELEMENT_TITLE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_REMOVE_ELEMENT_TITLE_DESCRIPTPION() As String
            Get
                Return ResourceManager.GetString("JSON_REMOVE_ELEMENT_TITLE_DESCRIPTPION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_SUBSET_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("JSON_SUBSET_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_SUBSET_PATH_IN() As String
            Get
                Return ResourceManager.GetString("JSON_SUBSET_PATH_IN", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_SUBSET_PATH_IN_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("JSON_SUBSET_PATH_IN_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_SUBSET_TITLE() As String
            Get
                Return ResourceManager.GetString("JSON_SUBSET_TITLE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_VALUE_OBJECT() As String
            Get
                Return ResourceManager.GetString("JSON_VALUE_OBJECT", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_VALUE_OBJECT_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("JSON_VALUE_OBJECT_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_VALUE_OUT() As String
            Get
                Return ResourceManager.GetString("JSON_VALUE_OUT", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property JSON_VALUE_OUT_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("JSON_VALUE_OUT_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_CATEGORY() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_CATEGORY", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_CONNECTION_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_CONNECTION_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_CONNECTION_TITLE() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_CONNECTION_TITLE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_ApplicationId_Description() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_ApplicationId_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_ApplicationId_DisplayName() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_ApplicationId_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_Authority_Description() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_Authority_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_Authority_DisplayName() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_Authority_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_AUTHORIZATION_TYPE() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_AUTHORIZATION_TYPE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_AUTHORIZATION_TYPE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_AUTHORIZATION_TYPE_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_BaseUrl_Description() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_BaseUrl_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_BaseUrl_DisplayName() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_BaseUrl_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_ClientSecretValue_Description() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_ClientSecretValue_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_ClientSecretValue_DisplayName() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_ClientSecretValue_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_COMMAND_TYPE() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_COMMAND_TYPE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_COMMAND_TYPE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_COMMAND_TYPE_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_CONNECTION() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_CONNECTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_CONNECTION_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_CONNECTION_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_DefaultRequestHeaders_Description() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_DefaultRequestHeaders_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_DefaultRequestHeaders_DisplayName() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_DefaultRequestHeaders_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_NTLM_Domain_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_NTLM_Domain_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_NTLM_Domain_TITLE() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_NTLM_Domain_TITLE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_PASSWORD() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_PASSWORD", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_PASSWORD_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_PASSWORD_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_PAYLOAD() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_PAYLOAD", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_PAYLOAD_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_PAYLOAD_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_PAYLOAD_TYPE() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_PAYLOAD_TYPE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_PAYLOAD_TYPE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_PAYLOAD_TYPE_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_RequestHeaders_Description() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_RequestHeaders_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_RequestHeaders_DisplayName() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_RequestHeaders_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_RequestsResultCode_Connection_Description() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_RequestsResultCode_Connection_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_RequestsResultCode_Description() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_RequestsResultCode_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_RequestsResultCode_DisplayName() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_RequestsResultCode_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_Resource_Description() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_Resource_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_Resource_DisplayName() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_Resource_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_RESPONSE() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_RESPONSE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_RESPONSE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_RESPONSE_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_Scope_Description() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_Scope_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_Scope_DisplayName() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_Scope_DisplayName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_TITLE() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_TITLE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_URL() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_URL", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_URL_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_URL_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_USERNAME() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_USERNAME", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_USERNAME_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_USERNAME_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WEBSERVICE_REST_USERNAME_DisplayName() As String
            Get
                Return ResourceManager.GetString("WEBSERVICE_REST_USERNAME_DisplayName", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
