' Builds a web service client from the configured settings and stores it in a run-time variable,
' so that later actions can use it. Run passes every configured value through
' context.Variable.Resolve, and it parses the default header text once. It then picks a
' WebServiceConnection constructor according to AuthorizationType. Each branch gives the new
' client the same base URL and headers. Only the OAuth2 branch contacts the server during Run: it
' requests a token, writes the result code to a variable, and ends the action with an exception if
' the request fails. After a successful run, the variable named by ConnectionVariable holds the
' client.
Imports System.ComponentModel
Imports QuateTor.Interfaces

<ActionAttribute("{1C74118D-6F9C-41AD-A703-A1543A444BE3}", Name:="WEBSERVICE_CONNECTION", Title:="WEBSERVICE_CONNECTION_TITLE", Description:="WEBSERVICE_CONNECTION_DESCRIPTION", Category:="WEBSERVICE_CATEGORY", Position:=1, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsActionsWebServiceConnection
    Implements IAction

#Region "Properties General"

    ''' <summary>
    ''' Resolved once in Run, and the resolved text becomes the client's BaseUrl in every
    ''' authorization branch.
    ''' </summary>
    Private _BaseUrl As String = String.Empty
    <CategoryOrder("GLOBAL_CATEGORY_INPUT", CategoryOrderAttribute.CategoryPosition.Before_1)>
    <DisplayName("WEBSERVICE_REST_BaseUrl_DisplayName")>
    <Description("WEBSERVICE_REST_BaseUrl_Description")>
    <PropertyOrder(1)>
    Public Property BaseUrl() As String
        Get
            Return _BaseUrl
        End Get
        Set
            _BaseUrl = Value
        End Set
    End Property

    ''' <summary>
    ''' Raw header text. It is resolved first and then handed to WebServiceConnection.ParseHeaders,
    ''' which splits it into the key/value pairs added to every client.
    ''' </summary>
    Private _DefaultRequestHeaders As String = String.Empty
    <CategoryOrder("GLOBAL_CATEGORY_INPUT", CategoryOrderAttribute.CategoryPosition.Before_1)>
    <DisplayName("WEBSERVICE_REST_DefaultRequestHeaders_DisplayName")>
    <Description("WEBSERVICE_REST_DefaultRequestHeaders_Description")>
    <Variable(False)>
    <PropertyOrder(2)>
    Public Property DefaultRequestHeaders() As String
        Get
            Return _DefaultRequestHeaders
        End Get
        Set
            _DefaultRequestHeaders = Value
        End Set
    End Property

#End Region

#Region "Properties Authorization"

    ''' <summary>
    ''' Starts at NoAuth, so a newly placed action builds a client without credentials until another
    ''' type is chosen.
    ''' </summary>
    Private _AuthorizationType As WebServiceConnection.eAuthorization = WebServiceConnection.eAuthorization.NoAuth
    <CategoryOrder("GLOBAL_CATEGORY_INPUT", CategoryOrderAttribute.CategoryPosition.Before_1)>
    <DisplayName("WEBSERVICE_REST_AUTHORIZATION_TYPE")>
    <Description("WEBSERVICE_REST_AUTHORIZATION_TYPE_DESCRIPTION")>
    <PropertyOrder(3)>
    <Required>
    Public Property AuthorizationType As WebServiceConnection.eAuthorization
        Get
            Return _AuthorizationType
        End Get
        Set
            _AuthorizationType = Value
        End Set
    End Property

#Region "Authorization Basic"

    ''' <summary>
    ''' Read only when AuthorizationType is Basic. Together with the password, it is passed to the
    ''' two-argument constructor.
    ''' </summary>
    Private _BasicUserName As String = String.Empty
    <CategoryOrder("GLOBAL_CATEGORY_INPUT_WEBSERVICE_REST_Basic", CategoryOrderAttribute.CategoryPosition.Before_2)>
    <DisplayName("WEBSERVICE_REST_USERNAME")>
    <Description("WEBSERVICE_REST_USERNAME_DESCRIPTION")>
    <PropertyOrder(4)>
    <Variable(False)>
    Public Property BasicUserName() As String
        Get
            Return _BasicUserName
        End Get
        Set
            _BasicUserName = Value
        End Set
    End Property

    ''' <summary>
    ''' PasswordPropertyText(True) masks the value in a property grid. It is still stored and
    ''' resolved as plain text.
    ''' </summary>
    Private _BasicUserPassword As String = String.Empty
    <CategoryOrder("GLOBAL_CATEGORY_INPUT_WEBSERVICE_REST_Basic", CategoryOrderAttribute.CategoryPosition.Before_2)>
    <DisplayName("WEBSERVICE_REST_PASSWORD")>
    <Description("WEBSERVICE_REST_PASSWORD_DESCRIPTION")>
    <PropertyOrder(5)>
    <PasswordPropertyText(True)>
    Public Property BasicUserPassword() As String
        Get
            Return _BasicUserPassword
        End Get
        Set
            _BasicUserPassword = Value
        End Set
    End Property

#End Region

#Region "Authorization OAuth2Token"

    ''' <summary>
    ''' The five OAuth2Token values are read only in the OAuth2Token branch. They are passed
    ''' positionally as authority, application id, client secret, scope and resource, so their order
    ''' in Run must match the five-argument constructor.
    ''' </summary>
    Private _OAuth2TokenAuthority As String = ""
    <CategoryOrder("GLOBAL_CATEGORY_INPUT_WEBSERVICE_REST_OAuth2Token", CategoryOrderAttribute.CategoryPosition.Before_3)>
    <DisplayName("WEBSERVICE_REST_Authority_DisplayName")>
    <Description("WEBSERVICE_REST_Authority_Description")>
    <PropertyOrder(6)>
    <DefaultValue("")>
    <Variable(False)>
    Public Property OAuth2TokenAuthority() As String
        Get
            Return _OAuth2TokenAuthority
        End Get
        Set
            _OAuth2TokenAuthority = Value
        End Set
    End Property

    Private _OAuth2TokenApplicationId As String = ""
    <CategoryOrder("GLOBAL_CATEGORY_INPUT_WEBSERVICE_REST_OAuth2Token", CategoryOrderAttribute.CategoryPosition.Before_3)>
    <DisplayName("WEBSERVICE_REST_ApplicationId_DisplayName")>
    <Description("WEBSERVICE_REST_ApplicationId_Description")>
    <PropertyOrder(7)>
    <DefaultValue("")>
    <Variable(False)>
    Public Property OAuth2TokenApplicationId() As String
        Get
            Return _OAuth2TokenApplicationId
        End Get
        Set
            _OAuth2TokenApplicationId = Value
        End Set
    End Property

    Private _OAuth2TokenClientSecretValue As String = ""
    <CategoryOrder("GLOBAL_CATEGORY_INPUT_WEBSERVICE_REST_OAuth2Token", CategoryOrderAttribute.CategoryPosition.Before_3)>
    <DisplayName("WEBSERVICE_REST_ClientSecretValue_DisplayName")>
    <Description("WEBSERVICE_REST_ClientSecretValue_Description")>
    <PropertyOrder(8)>
    <PasswordPropertyText(True)>
    <DefaultValue("")>
    <Variable(False)>
    Public Property OAuth2TokenClientSecretValue() As String
        Get
            Return _OAuth2TokenClientSecretValue
        End Get
        Set
            _OAuth2TokenClientSecretValue = Value
        End Set
    End Property

    Private _OAuth2TokenScope As String = ""
    <CategoryOrder("GLOBAL_CATEGORY_INPUT_WEBSERVICE_REST_OAuth2Token", CategoryOrderAttribute.CategoryPosition.Before_3)>
    <DisplayName("WEBSERVICE_REST_Scope_DisplayName")>
    <Description("WEBSERVICE_REST_Scope_Description")>
    <PropertyOrder(9)>
    <DefaultValue("")>
    <Variable(False)>
    Public Property OAuth2TokenScope() As String
        Get
            Return _OAuth2TokenScope
        End Get
        Set
            _OAuth2TokenScope = Value
        End Set
    End Property

    Private _OAuth2TokenResource As String = ""
    <CategoryOrder("GLOBAL_CATEGORY_INPUT_WEBSERVICE_REST_OAuth2Token", CategoryOrderAttribute.CategoryPosition.Before_3)>
    <DisplayName("WEBSERVICE_REST_Resource_DisplayName")>
    <Description("WEBSERVICE_REST_Resource_Description")>
    <PropertyOrder(10)>
    <DefaultValue("")>
    <Variable(False)>
    Public Property OAuth2TokenResource() As String
        Get
            Return _OAuth2TokenResource
        End Get
        Set
            _OAuth2TokenResource = Value
        End Set
    End Property

#End Region

#Region "Authorization NTLM"

    ''' <summary>
    ''' Read only when AuthorizationType is NTLM. With the password and domain, it feeds the
    ''' four-argument constructor.
    ''' </summary>
    Private _NtlmUserName As String = String.Empty
    <CategoryOrder("GLOBAL_CATEGORY_INPUT_WEBSERVICE_REST_NTLM", CategoryOrderAttribute.CategoryPosition.Before_4)>
    <DisplayName("WEBSERVICE_REST_USERNAME")>
    <Description("WEBSERVICE_REST_USERNAME_DESCRIPTION")>
    <PropertyOrder(11)>
    <Variable(False)>
    Public Property NtlmUserName() As String
        Get
            Return _NtlmUserName
        End Get
        Set
            _NtlmUserName = Value
        End Set
    End Property

    Private _NtlmUserPassword As String = String.Empty
    <CategoryOrder("GLOBAL_CATEGORY_INPUT_WEBSERVICE_REST_NTLM", CategoryOrderAttribute.CategoryPosition.Before_4)>
    <DisplayName("WEBSERVICE_REST_PASSWORD")>
    <Description("WEBSERVICE_REST_PASSWORD_DESCRIPTION")>
    <PropertyOrder(12)>
    <PasswordPropertyText(True)>
    Public Property NtlmUserPassword() As String
        Get
            Return _NtlmUserPassword
        End Get
        Set
            _NtlmUserPassword = Value
        End Set
    End Property

    ''' <summary>
    ''' PasswordPropertyText(False) keeps the domain visible, unlike the two password fields.
    ''' </summary>
    Private _NtlmDomain As String = String.Empty
    <CategoryOrder("GLOBAL_CATEGORY_INPUT_WEBSERVICE_REST_NTLM", CategoryOrderAttribute.CategoryPosition.Before_4)>
    <DisplayName("WEBSERVICE_REST_NTLM_Domain_TITLE")>
    <Description("WEBSERVICE_REST_NTLM_Domain_DESCRIPTION")>
    <PropertyOrder(13)>
    <PasswordPropertyText(False)>
    Public Property NtlmDomain() As String
        Get
            Return _NtlmDomain
        End Get
        Set
            _NtlmDomain = Value
        End Set
    End Property

#End Region

#End Region

#Region "Properties Return values"

    ''' <summary>
    ''' Names the variable that receives the finished client. The default "WebServiceConnection"
    ''' gives later actions a fixed name to look up.
    ''' </summary>
    Private _ConnectionVariable As String = "WebServiceConnection"
    <CategoryOrder("GLOBAL_CATEGORY_OUTPUT", CategoryOrderAttribute.CategoryPosition.Before_5)>
    <DisplayName("WEBSERVICE_REST_CONNECTION")>
    <Description("WEBSERVICE_REST_CONNECTION_DESCRIPTION")>
    <PropertyOrder(9)>
    <Variable(True)>
    <DefaultValue("WebServiceConnection")>
    Public Property ConnectionVariable As String
        Get
            Return _ConnectionVariable
        End Get
        Set
            _ConnectionVariable = Value
        End Set
    End Property

    ''' <summary>
    ''' Names the variable that receives the integer code from the token request. Only the
    ''' OAuth2Token branch writes it; the other branches leave that variable untouched.
    ''' </summary>
    Private _RequestResultCode As String = "WebServiceRequestResultCode"
    <CategoryOrder("GLOBAL_CATEGORY_OUTPUT", CategoryOrderAttribute.CategoryPosition.Before_5)>
    <DisplayName("WEBSERVICE_REST_RequestsResultCode_DisplayName")>
    <Description("WEBSERVICE_REST_RequestsResultCode_Connection_Description")>
    <DefaultValue(0)>
    <PropertyOrder(10)>
    <Variable(True)>
    <Required>
    Public Property RequestResultCode As String
        Get
            Return _RequestResultCode
        End Get
        Set
            _RequestResultCode = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Builds the client in four steps: resolve, construct, configure and publish. Nothing is
    ''' stored in ConnectionVariable until the chosen branch has finished, so a failed token request
    ''' leaves no client behind for later actions.
    ''' </summary>
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Dim client As WebServiceConnection
        ' Resolved once before the branches so every constructor path assigns the same value.
        Dim resolvedBaseUrl As String = context.Variable.Resolve(BaseUrl)
        Dim headerPairs As IList(Of KeyValuePair(Of String, String))

        ' headerPairs is declared without a value and receives its contents only through this
        ' call. The call must therefore come before the branches that pass the list to
        ' AddDefaultRequestHeaders.
        WebServiceConnection.ParseHeaders(context.Variable.Resolve(DefaultRequestHeaders), headerPairs)

        ' Each branch differs only in the constructor it calls. The BaseUrl and header assignments
        ' that follow are repeated in all four branches.
        If AuthorizationType = WebServiceConnection.eAuthorization.NoAuth Then
            client = New WebServiceConnection
            client.BaseUrl = resolvedBaseUrl
            client.AddDefaultRequestHeaders(headerPairs)
        ElseIf AuthorizationType = WebServiceConnection.eAuthorization.Basic Then
            client = New WebServiceConnection(context.Variable.Resolve(BasicUserName), context.Variable.Resolve(BasicUserPassword))
            client.BaseUrl = resolvedBaseUrl
            client.AddDefaultRequestHeaders(headerPairs)
        ElseIf AuthorizationType = WebServiceConnection.eAuthorization.OAuth2Token Then
            client = New WebServiceConnection(context.Variable.Resolve(OAuth2TokenAuthority),
                                              context.Variable.Resolve(OAuth2TokenApplicationId),
                                              context.Variable.Resolve(OAuth2TokenClientSecretValue),
                                              context.Variable.Resolve(OAuth2TokenScope),
                                              context.Variable.Resolve(OAuth2TokenResource))
            ' The token is requested only after the client has its base URL and default headers.
            client.BaseUrl = resolvedBaseUrl
            client.AddDefaultRequestHeaders(headerPairs)
            Dim resultCode As Integer
            Dim token As String
            ' On success, result is True. On failure, token carries the text that is logged and
            ' used as the exception message below.
            Dim result As Boolean = client.TryGetAuthorizationToken(resultCode, token)
            ' The code is written before the success check, so the variable holds it even when the
            ' action then fails.
            context.Variable.Set(RequestResultCode, resultCode)

            ' A failed token request stops the action. The error is logged at Error level and then
            ' raised, so the caller sees the same text twice.
            If Not result Then
                context.Log(IRunContext.LogLevel.Error, token)
                ' The client is disposed before the throw, because once the exception leaves Run,
                ' nothing else holds a reference to it.
                client.Dispose()
                Throw New ApplicationException(token)
            End If
        ElseIf AuthorizationType = WebServiceConnection.eAuthorization.NTLM Then
            ' The fourth argument is an empty string, which gives this call a different argument
            ' count from the two-argument Basic constructor.
            client = New WebServiceConnection(context.Variable.Resolve(NtlmUserName),
                                              context.Variable.Resolve(NtlmUserPassword),
                                              context.Variable.Resolve(NtlmDomain),
                                              "")
            client.BaseUrl = resolvedBaseUrl
            client.AddDefaultRequestHeaders(headerPairs)
        End If

        ' Publishes the client under the configured variable name so later actions can pick it up.
        context.Variable.Set(ConnectionVariable, client)
    End Sub

End Class
