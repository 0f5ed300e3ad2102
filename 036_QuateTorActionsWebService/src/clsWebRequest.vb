' Makes one HTTP call through the HttpClient of a WebServiceConnection and offers callers a
' blocking entry point. Request starts the private async RequestWeb and polls until that task
' ends. It then returns the response body and whether the status code was a success. RequestWeb
' takes every request setting from the stRequestOptions held by the instance. It stores the body,
' success flag and reason phrase in fields that Request and HTTPResponse read afterwards, so those
' fields describe only the most recent call.
Imports System.ComponentModel
Imports System.Net.Http


Public Class clsWebRequest

    ''' <summary>
    ''' This field has no declared type, so it is an Object; after a call it holds the response body
    ''' text.
    ''' </summary>
    Dim msResponse
    ''' <summary>
    ''' Starts as True and is overwritten with the status-code result once a response arrives.
    ''' </summary>
    Dim mfSuccess As Boolean = True
    Private mstRequestOptions As stRequestOptions = New stRequestOptions
    Public msHTTPResponse As String
    Public msResponseContent As String

    Dim moConnection As WebServiceConnection

    Public Enum eMethod
        <Description("GET")>
        [GET] = 1
        <Description("PUT")>
        PUT = 2
        <Description("POST")>
        POST = 3
        <Description("PATCH")>
        PATCH = 4
    End Enum

    Public Enum eContentType
        <Description("json")>
        json = 10
        <Description("xml")>
        xml = 20
    End Enum

    Public Structure stRequestOptions
        Public URL As String
        Public Username As String
        Public Password As String
        Public PayLoad As String
        Public Method As eMethod
        Public ContentType As eContentType
    End Structure

    ''' <summary>
    ''' The structure is copied on assignment, so later changes to the caller's variable do not
    ''' reach this instance. Request needs the connection given here, because the parameterless
    ''' constructor leaves it unset.
    ''' </summary>
    Public Sub New(connection As WebServiceConnection, RequestOptions As stRequestOptions)
        moConnection = connection
        mstRequestOptions = RequestOptions
    End Sub

    Public Sub New()

    End Sub

    ''' <summary>
    ''' These properties read and write fields of the instance's own copy of the options.
    ''' </summary>
    Public Property URL As String
        Get
            Return mstRequestOptions.URL
        End Get
        Set(value As String)
            mstRequestOptions.URL = value
        End Set
    End Property

    Public Property Username As String
        Get
            Return mstRequestOptions.Username
        End Get
        Set(value As String)
            mstRequestOptions.Username = value
        End Set
    End Property

    Public Property Password As String
        Get
            Return mstRequestOptions.Password
        End Get
        Set(value As String)
            mstRequestOptions.Password = value
        End Set
    End Property

    Public ReadOnly Property HTTPResponse As String
        Get
            Return msHTTPResponse
        End Get
    End Property

    Public Function Request(ByRef oResponse As Object) As Boolean
        Try
            msResponse = String.Empty


            Dim tTask = RequestWeb()
            ' IsCompleted is also true for faulted or cancelled tasks. The loop checks every 10 ms
            ' and blocks the calling thread until RequestWeb finishes.
            While Not (tTask.IsCompleted Or tTask.IsFaulted)
                Threading.Thread.Sleep(10)
            End While

            If tTask.IsFaulted Then
                ' GetBaseException unwraps the AggregateException, so the caller sees the
                ' underlying HTTP or I/O exception.
                Throw tTask.Exception.GetBaseException()
            End If

            ' The body is returned even for a non-success status; the Boolean result is what tells
            ' the two cases apart.
            oResponse = msResponse

            Return mfSuccess

        Catch ex As Exception
            Throw
        End Try
    End Function

    Private Async Function RequestWeb() As Task
        Try


            Dim oHttpClient As System.Net.Http.HttpClient = moConnection.Client

            ' ServicePointManager is static, so this callback applies to the whole process and not
            ' only to this request. It accepts a server certificate only when no policy errors
            ' were reported.
            System.Net.ServicePointManager.ServerCertificateValidationCallback =
                Function(sender As Object, certificate As System.Security.Cryptography.X509Certificates.X509Certificate,
                         chain As System.Security.Cryptography.X509Certificates.X509Chain,
                         sslPolicyErrors As System.Net.Security.SslPolicyErrors)
                    Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
                End Function

            Dim strContentType As String

            ' Only xml maps to text/xml; json and any other value become application/json. The
            ' media type is used only for POST and PUT bodies.
            Select Case mstRequestOptions.ContentType
                Case eContentType.xml
                    strContentType = "text/xml"
                Case Else
                    strContentType = "application/json"
            End Select

            Dim httpResponse As HttpResponseMessage

            Select Case mstRequestOptions.Method

                Case eMethod.POST
                    Dim oHttpContent As HttpContent = New StringContent(mstRequestOptions.PayLoad, System.Text.Encoding.UTF8, strContentType)

                    httpResponse = Await oHttpClient.PostAsync(mstRequestOptions.URL, oHttpContent).ConfigureAwait(False)

                Case eMethod.PUT
                    Dim oHttpContent As HttpContent = New StringContent(mstRequestOptions.PayLoad, System.Text.Encoding.UTF8, strContentType)

                    httpResponse = Await oHttpClient.PutAsync(mstRequestOptions.URL, oHttpContent).ConfigureAwait(False)

                ' Every method value other than POST and PUT is sent as a GET, and PayLoad is not
                ' sent.
                Case Else
                    httpResponse = Await oHttpClient.GetAsync(mstRequestOptions.URL, Net.Http.HttpCompletionOption.ResponseContentRead).ConfigureAwait(False)

            End Select

            ' The body is read before success is checked, so error responses still hand their text
            ' back. ConfigureAwait(False) keeps the continuations off the caller's context, which
            ' is needed because Request holds its thread in the polling loop.
            msResponse = Await httpResponse.Content.ReadAsStringAsync.ConfigureAwait(False)
            mfSuccess = httpResponse.IsSuccessStatusCode
            msHTTPResponse = httpResponse.ReasonPhrase

        Catch ex As Exception
            Throw
        End Try
    End Function

End Class
