' Wraps one HttpClient set up for one of four authorization schemes, chosen by which constructor
' is called, and shared by every request sent through the connection. The Basic and NTLM
' constructors attach credentials at once. The OAuth constructor only stores client-credential
' settings, so TryGetAuthorizationToken must be called next to fetch a token and install it as a
' default Bearer header before any requests go out. ParseHeaders turns a raw multi-line header
' block into key/value pairs that AddDefaultRequestHeaders can apply to the client. Disposing the
' connection disposes the client.
Imports System.Net
Imports System.Net.Http
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.ComponentModel
Imports System.Text
Imports System.Convert
Imports Newtonsoft.Json

Public Class WebServiceConnection : Implements IDisposable

#Region "Properties"
    ''' <summary>
    ''' Assigned only by the constructors; WebServiceRequest.TryRequest sends every request through
    ''' this client.
    ''' </summary>
    Public ReadOnly Property Client As HttpClient
    ''' <summary>
    ''' Numbering starts at 1, and the constructor taking an existing client sets no value, so
    ''' Authorization stays 0 there.
    ''' </summary>
    Public Enum eAuthorization
        <Description("No Auth")> NoAuth = 1
        <Description("Basic Auth")> Basic
        <Description("OAuth 2.0 Bearer Token")> OAuth2Token
        <Description("NTLM Auth")> NTLM
    End Enum

    Public Property Authorization As eAuthorization

    Public Property Authority As String
    Public Property TenentId As String
    Public Property ApplicationId As String
    Public Property ClientSecretValue As String
    Public Property Scope As String
    Public Property AuthorizationToken As String
    Public Property Resource As String
    Public Property BaseUrl As String
    Public Property DefaultHeaders As IList(Of KeyValuePair(Of String, String))

    ''' <summary>
    ''' Uses the caller's client as it is, with its handler, credentials and headers untouched;
    ''' Dispose will still dispose it.
    ''' </summary>
    Public Sub New(client As HttpClient)
        Me._Client = client
    End Sub

    Public Sub New()
        ' Create a new HttpClient
        Authorization = eAuthorization.NoAuth

        Dim httpClientHandler As New HttpClientHandler
        ' The current Windows user's credentials are sent whenever a server challenges, even
        ' though Authorization records NoAuth.
        httpClientHandler.Credentials = CredentialCache.DefaultNetworkCredentials
        ' The cookie container keeps session cookies across all requests made with this client.
        httpClientHandler.CookieContainer = New Net.CookieContainer
        Me._Client = New HttpClient(httpClientHandler)
    End Sub

    Public Sub New(ByVal username As String, ByVal password As String)
        Authorization = eAuthorization.Basic

        ' Convert username and password to Base 64 string
        Dim authParameterString As String = ToBase64String(Encoding.ASCII.GetBytes(String.Format("{0}:{1}", username, password)))

        Me._Client = New HttpClient()
        ' The header carries "user:password" as ASCII bytes in Base64, so "a" and "b" give "a:b",
        ' bytes 61 3A 62, sent as "YTpi"; characters outside ASCII become "?" before encoding.
        Client.DefaultRequestHeaders.Authorization = New Headers.AuthenticationHeaderValue("Basic", authParameterString)
    End Sub


    ''' <summary>
    ''' Only stores the client-credential settings; no token is requested here, so requests sent
    ''' before TryGetAuthorizationToken succeeds carry no Authorization header.
    ''' </summary>
    Public Sub New(authorityParam As String, applicationIdParam As String, clientSecretValueParam As String, scopeParam As String, resourceParam As String)
        Authorization = eAuthorization.OAuth2Token

        Me.Authority = authorityParam
        Me.ApplicationId = applicationIdParam
        Me.ClientSecretValue = clientSecretValueParam
        Me.Scope = scopeParam
        Me.Resource = resourceParam


        Dim httpClientHandler As New HttpClientHandler
        httpClientHandler.CookieContainer = New Net.CookieContainer
        Me._Client = New HttpClient(httpClientHandler)
    End Sub

    Public Sub New(ByVal username As String, ByVal password As String, domain As String, machine As String)
        Authorization = eAuthorization.NTLM

        ' Read Credentials
        Dim cred As New Net.NetworkCredential(username, password, domain)

        ' Create HTTPHandler 
        Dim handler As New Net.Http.HttpClientHandler
        ' The handler answers the server's authentication challenge with these credentials; unlike
        ' Basic, nothing is sent up front.
        handler.Credentials = cred

        ' Init Sessions
        handler.CookieContainer = New Net.CookieContainer()

        ' Set Handler
        Me._Client = New HttpClient(handler)
    End Sub

#End Region

#Region "public methods"

    Public Sub DiasableSslVerification()
        ServicePointManager.ServerCertificateValidationCallback = Function(sender As Object, certificate As X509Certificate, chain As X509Chain, sslPolicyErrors As SslPolicyErrors) True
    End Sub


    ''' <summary>
    ''' Always replaces headersOut with a new list, which stays empty for a null or empty input.
    ''' </summary>
    Public Shared Sub ParseHeaders(headersString As String, ByRef headersOut As IList(Of KeyValuePair(Of String, String)))
        headersOut = New List(Of KeyValuePair(Of String, String))

        If Not String.IsNullOrEmpty(headersString) Then
            ' Splitting on both CR and LF characters with empty entries removed handles CRLF
            ' endings, bare LF endings and blank lines alike.
            Dim headerLines As String() = headersString.Split(vbCrLf.ToCharArray, StringSplitOptions.RemoveEmptyEntries)

            ' Lines without a colon, or with nothing on one side of it, give fewer than two parts
            ' and are skipped.
            For Each headerString In headerLines
                ' ich brauche nur die Werte auf der ersten Ebene. Trennung an Key-Value-Device, also an ':' 
                Dim headerList As String() = headerString.Split({":"c}, StringSplitOptions.RemoveEmptyEntries)

                ' Mehr als 2 , dann liegt wohl ein Http-Befehl vor,  
                If headerList.Count >= 2 Then
                    If Not String.IsNullOrEmpty(headerList(1)) Then
                        ' wenn bei der Value ein : vorkommt, dann ist etwas schief gegangen
                        Dim value = headerList(1)

                        ' A value containing colons, e.g. "Host: a:8080", splits into "Host", " a"
                        ' and "8080", so the value is rebuilt as everything after the first colon,
                        ' " a:8080"; leading spaces stay in the value.
                        If headerList.Count > 2 Then
                            ' an diese Stelle den String anstückeln.
                            value = headerString.Substring(headerList(0).Length + 1)
                        End If

                        ' Duplicate keys are kept as separate entries in input order.
                        headersOut.Add(New KeyValuePair(Of String, String)(headerList(0), value))
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Headers added here go on every later request sent through Client; Nothing is ignored.
    ''' </summary>
    Public Sub AddDefaultRequestHeaders(headers As IList(Of KeyValuePair(Of String, String)))
        If headers Is Nothing = False Then
            For Each item In headers
                Client.DefaultRequestHeaders.Add(item.Key, item.Value)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Performs the client-credentials grant against Authority and, on a 200 response, stores the
    ''' access token and adds it to the client's default headers.
    ''' </summary>
    Public Function TryGetAuthorizationToken(ByRef requestResultCodeOut As Integer, ByRef errorMessageOut As String) As Boolean
        ' https://stackoverflow.com/questions/33708272/step-by-step-how-to-get-a-jwt-with-the-client-credentials-grant-from-azure
        ' https://github.com/AzureAD/azure-activedirectory-library-for-dotnet

        Dim reqeustString As String = $"{Authority}"

        Dim loginValues As New List(Of KeyValuePair(Of String, String))
        loginValues.Add(New KeyValuePair(Of String, String)("grant_type", "client_credentials"))
        loginValues.Add(New KeyValuePair(Of String, String)("client_id", Me.ApplicationId))
        loginValues.Add(New KeyValuePair(Of String, String)("client_secret", Me.ClientSecretValue))

        If String.IsNullOrEmpty(Scope) = False Then loginValues.Add(New KeyValuePair(Of String, String)("scope", Me.Scope))
        If String.IsNullOrEmpty(Resource) = False Then loginValues.Add(New KeyValuePair(Of String, String)("resource", Me.Resource))


        ' The grant is sent as a form-encoded POST body; scope and resource are included only when
        ' set.
        Dim content As New FormUrlEncodedContent(loginValues)
        Dim task = Me.Client.PostAsync(reqeustString, content)
        ' Blocks until the response arrives; a transport failure surfaces as an AggregateException
        ' from Wait rather than as a False return.
        task.Wait()

        requestResultCodeOut = task.Result.StatusCode

        ' Only status 200 counts as success; any other code, including other 2xx codes, returns
        ' False with errorMessageOut set.
        If task.Result.StatusCode <> Net.HttpStatusCode.OK Then
            errorMessageOut = $"Es konnten keine Zugangsdaten besorgt werden. Fehler: {task.Result.StatusCode}"
            Return False
        Else
            Dim readTask = task.Result.Content.ReadAsStringAsync
            readTask.Wait()

            ' The JSON field names equal the TokenRessource property names, so Newtonsoft maps
            ' them directly.
            Dim token = JsonConvert.DeserializeObject(Of TokenRessource)(readTask.Result)

            Me.AuthorizationToken = token.access_token
            ' Once added to the default headers, the Bearer token goes with every later request on
            ' this client.
            Me.Client.DefaultRequestHeaders.Add("Authorization", $"Bearer {token.access_token}")

            Return True
        End If


    End Function

#End Region

#Region "methods"
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Also disposes a client that was passed in by the caller.
        Me.Client.Dispose()
    End Sub


#End Region
    ''' <summary>
    ''' Receives the token response; fields not listed here are ignored during deserialization.
    ''' </summary>
    Private Class TokenRessource
        ' "token_type":  "Bearer",
        '"expires_in":  "3600",
        '"ext_expires_in":  "0",
        '"expires_on":  "1658827166",
        '"not_before":  "1658823266",
        '"resource":  None,"access_token":  "some numbers
        Public Property token_type As String
        Public Property expires_in As Long
        Public Property ext_expires_in As Long
        Public Property access_token As String
    End Class
End Class
