' Sends HTTP GET, PUT and POST requests, multipart file uploads and file downloads through one
' HttpClient, and exposes the body, status code and reason phrase of the last reply. Each public
' method starts a private Async worker and then blocks the calling thread until that task
' finishes. If the task failed, the method rethrows the first inner exception. Request and
' UploadFile share instance fields: the worker writes the body, the success flag, the status code
' and the reason phrase, and the public method and properties read them afterwards. Because these
' fields are shared, one instance should not run overlapping calls.
Imports System.Collections.Generic
Imports System.IO
Imports System.Web
Imports System.Xml
Imports QuateTor.Interfaces
Imports System.Text
Imports System.Net.Http
Imports System.Net

Public Class clsWebRequest

    ''' <summary>
    ''' Holds the body text read by RequestWeb or UploadAsync, which the public methods pass back
    ''' through their ByRef oResponse argument.
    ''' </summary>
    Private msResponse As Object
    ''' <summary>
    ''' Request returns this value; RequestWeb and UploadAsync set it from IsSuccessStatusCode once
    ''' a response arrives.
    ''' </summary>
    Private mfSuccess As Boolean = True
    Private mlStatusCode As HttpStatusCode
    ''' <summary>
    ''' Request replaces the whole structure on each call, and the URL property reads and writes its
    ''' URL field.
    ''' </summary>
    Public mstRequestOptions As stRequestOptions = Nothing
    ''' <summary>
    ''' Holds the reason phrase of the last response, such as "OK" or "Not Found", as shown by the
    ''' HTTPResponse property.
    ''' </summary>
    Public msHTTPResponse As String = String.Empty
    Public msResponseContent As String
    Public Enum eContentType
        ''' <summary>
        ''' RequestWeb sends any value other than xml or form as application/json.
        ''' </summary>
        <System.ComponentModel.Description("json")> json = 10
        <System.ComponentModel.Description("xml")> xml = 20
        <System.ComponentModel.Description("form")> form = 30
    End Enum

    Public Enum eMethod
        ''' <summary>
        ''' RequestWeb handles POST and PUT by name and sends every other value as a GET.
        ''' </summary>
        <System.ComponentModel.Description("GET")> [GET] = 1
        <System.ComponentModel.Description("PUT")> [PUT] = 2
        <System.ComponentModel.Description("POST")> [POST] = 3
    End Enum

    Public Structure stRequestOptions
        Public URL As String
        Public Username As String
        Public Password As String
        Public PayLoad As String
        Public Method As eMethod
        Public ContentType As eContentType
    End Structure

    Public Property URL As String
        Get
            Return mstRequestOptions.URL
        End Get
        Set(value As String)
            mstRequestOptions.URL = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the status of the last RequestWeb or UploadAsync response, or BadRequest if
    ''' RequestWeb threw.
    ''' </summary>
    Public Property HTTPCode As HttpStatusCode
        Get
            Return mlStatusCode
        End Get
        Set(value As HttpStatusCode)

        End Set
    End Property

    Public ReadOnly Property HTTPResponse As String
        Get
            Return msHTTPResponse
        End Get

    End Property
    ''' <summary>
    ''' Assigned only in the constructors; POST and PUT change its DefaultRequestHeaders, so those
    ''' changes carry over to later requests on the same client.
    ''' </summary>
    Public ReadOnly moHttpClient As HttpClient
    Private moCookieCollection As New CookieContainer
    Private moHeader As List(Of clsHeader)
    Public Sub New(client As HttpClient)

        moHttpClient = client

    End Sub

    ''' <summary>
    ''' Ties the handler to moCookieCollection, so GetCookies returns the cookies the server
    ''' set. With New(client), that container stays empty and is separate from the client.
    ''' </summary>
    Public Sub New()

        Dim handler = New HttpClientHandler()

        handler.UseCookies = True
        handler.CookieContainer = moCookieCollection

        moHttpClient = New HttpClient(handler)

    End Sub
    Public Function GetCookies() As CookieContainer
        Return moCookieCollection
    End Function
    ''' <summary>
    ''' A non-success status does not throw here: the call returns False and oResponse still holds
    ''' the body. For example, a 404 reply gives False, HTTPCode NotFound, and the error page text.
    ''' </summary>
    Public Function Request(oRequestOptions As stRequestOptions, ByRef oResponse As Object, Optional lstHeader As List(Of clsHeader) = Nothing) As Boolean

        Try

            msResponse = String.Empty
            mstRequestOptions = oRequestOptions
            moHeader = lstHeader
            Dim oTask As Task = RequestWeb()

            ' Blocks the calling thread, checking every 10 ms. The async code uses
            ' ConfigureAwait(False), so it does not need the caller's context to resume. A failed
            ' request (e.g. no server at the address) is thrown here.
            While oTask.IsCompleted = False
                System.Threading.Thread.Sleep(10)
            End While
            ' Unwrapping the AggregateException lets callers catch the original exception type,
            ' for example HttpRequestException.
            If oTask.IsFaulted Then Throw oTask.Exception.InnerException

            oResponse = msResponse
            Return mfSuccess

        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' A non-2xx reply throws inside UploadAsync, so a normal return is always True.
    ''' </summary>
    Public Function UploadFile(sURL As String, sFile As String, sTicketParameter As String, sTicket As String, sPayload As String, ByRef oResponse As Object, Optional lstHeader As List(Of clsHeader) = Nothing) As Boolean

        Try

            Dim oTask As Task = UploadAsync(sURL, sFile, sTicketParameter, sTicket, sPayload, lstHeader, moHttpClient)

            While oTask.IsCompleted = False
                System.Threading.Thread.Sleep(10)
            End While
            If oTask.IsFaulted Then Throw oTask.Exception.InnerException

            oResponse = msResponse
            Return True

        Catch ex As Exception
            Throw
        End Try

    End Function

    Public Function DownloadFile(sURL As String, sFile As String, ByRef oResponse As Object, Optional lstHeader As List(Of clsHeader) = Nothing) As Boolean

        Try

            ' DownloadAsync is Shared and sets no instance fields, so oResponse receives whatever
            ' msResponse already held.
            Dim oTask As Task = DownloadAsync(sURL, sFile, moHttpClient, lstHeader)

            While oTask.IsCompleted = False
                System.Threading.Thread.Sleep(10)
            End While
            If oTask.IsFaulted Then Throw oTask.Exception.InnerException

            oResponse = msResponse
            Return True

        Catch ex As Exception
            Throw
        End Try

    End Function

    Private Async Function RequestWeb() As Task

        Try

            Dim sContentType As String
            ' For example, ContentType form gives "application/x-www-form-urlencoded", and an
            ' unset structure (value 0) falls through to JSON.
            Select Case mstRequestOptions.ContentType
                Case eContentType.xml
                    sContentType = "text/xml" 'say it is XML
                Case eContentType.form
                    sContentType = "application/x-www-form-urlencoded"
                Case Else
                    sContentType = "application/json" 'say it is JSON
            End Select

            ' VB treats both Nothing and "" as equal to Nothing here, so StringContent always
            ' receives a non-null string.
            If mstRequestOptions.PayLoad = Nothing Then mstRequestOptions.PayLoad = String.Empty

            Dim oResponse As HttpResponseMessage

            Select Case mstRequestOptions.Method

                Case eMethod.POST

                    Dim oContent As HttpContent = New StringContent(mstRequestOptions.PayLoad, Encoding.UTF8, sContentType)


                    If moHeader IsNot Nothing Then
                        For Each Header As clsHeader In moHeader
                            ' These headers stay on the client's defaults and go out with every
                            ' later request made through this client.
                            moHttpClient.DefaultRequestHeaders.Add(Header.Name, Header.Value)
                        Next
                    End If

                    Dim oTask = moHttpClient.PostAsync(mstRequestOptions.URL, oContent).ConfigureAwait(False)

                    oResponse = Await oTask

                Case eMethod.PUT

                    ' The PUT body uses StringContent's default media type, so ContentType has no
                    ' effect for PUT.
                    Dim oContent As HttpContent = New StringContent(mstRequestOptions.PayLoad)


                    ' Clearing first removes any headers left by earlier POST calls, both for this
                    ' request and for later ones.
                    moHttpClient.DefaultRequestHeaders.Clear()
                    If moHeader IsNot Nothing Then
                        For Each Header As clsHeader In moHeader
                            moHttpClient.DefaultRequestHeaders.Add(Header.Name, Header.Value)
                        Next
                    End If

                    Dim oTask = moHttpClient.PutAsync(mstRequestOptions.URL, oContent).ConfigureAwait(False)

                    oResponse = Await oTask


                Case Else

                    Dim oRequest As HttpRequestMessage
                    ' For GET, headers are placed on this message only, so the client's defaults
                    ' are left as they are.
                    oRequest = New HttpRequestMessage(HttpMethod.Get, mstRequestOptions.URL)

                    If moHeader IsNot Nothing Then
                        For Each oHeader As clsHeader In moHeader
                            oRequest.Headers.Add(oHeader.Name, oHeader.Value)
                        Next
                    End If
                    Dim oTask = moHttpClient.SendAsync(oRequest, HttpCompletionOption.ResponseContentRead).ConfigureAwait(False)

                    oResponse = Await oTask

            End Select

            ' The body is read before the status fields are set. If reading it fails, the Catch
            ' sets the code to BadRequest.
            msResponse = Await oResponse.Content.ReadAsStringAsync().ConfigureAwait(False)
            mfSuccess = oResponse.IsSuccessStatusCode
            mlStatusCode = oResponse.StatusCode
            msHTTPResponse = oResponse.ReasonPhrase

        Catch ex As Exception
            ' Any failure, including one with no reply at all, leaves HTTPCode at 400 before the
            ' exception is rethrown.
            mlStatusCode = HttpStatusCode.BadRequest
            Throw
        End Try

    End Function

    Private Async Function UploadAsync(sURL As String, sfile As String, sTicketParameter As String, sTicket As String, sPayload As String, oHeader As List(Of clsHeader), oHttpClient As HttpClient) As Task
        Try

            Dim oRequest = New HttpRequestMessage(HttpMethod.Post, sURL)
            Dim oContent = New MultipartFormDataContent()

            If oHeader IsNot Nothing Then
                For Each Header As clsHeader In oHeader
                    oRequest.Headers.Add(Header.Name, Header.Value)
                Next
            End If
            Dim stream = File.OpenRead(sfile)
            Dim fileContent = New StreamContent(stream)
            ' The file part takes the form field name sTicketParameter and only the file name, so
            ' "C:\in\a.pdf" is sent as "a.pdf".
            oContent.Add(fileContent, sTicketParameter, Path.GetFileName(sfile))


            Dim oTask = oHttpClient.PostAsync(sURL & "?" & sTicketParameter & "=" & sTicket, oContent).ConfigureAwait(False)

            Dim oResponse As HttpResponseMessage = Await oTask

            ' A non-2xx status throws HttpRequestException here, before the body and status fields
            ' are updated.
            oResponse.EnsureSuccessStatusCode()

            msResponse = Await oResponse.Content.ReadAsStringAsync().ConfigureAwait(False)
            mfSuccess = oResponse.IsSuccessStatusCode
            mlStatusCode = oResponse.StatusCode
            msHTTPResponse = oResponse.ReasonPhrase

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Writes the response body to toFile, replacing any existing file. The status code is not
    ''' checked, so an error page would also be saved.
    ''' </summary>
    Private Shared Async Function DownloadAsync(fromUrl As String, toFile As String, oHttpClient As HttpClient, oHeader As List(Of clsHeader)) As Task
        Try

            Dim oRequest As HttpRequestMessage
            oRequest = New HttpRequestMessage(HttpMethod.Get, fromUrl)

            If oHeader IsNot Nothing Then
                For Each oValue As clsHeader In oHeader
                    oRequest.Headers.Add(oValue.Name, oValue.Value)
                Next
            End If

            ' ResponseContentRead buffers the whole body before the await completes, so the copy
            ' below reads from memory.
            Dim oTask = oHttpClient.SendAsync(oRequest, HttpCompletionOption.ResponseContentRead).ConfigureAwait(False)
            Dim response = Await oTask

            Dim contentStream = Await response.Content.ReadAsStreamAsync()
            Dim oStream = New FileStream(toFile, FileMode.Create, FileAccess.Write)
            ' The copy runs synchronously on the thread that resumed after the await.
            contentStream.CopyTo(oStream)
            oStream.Close()
            contentStream.Close()

        Catch ex As Exception
            Throw
        End Try
    End Function

End Class
