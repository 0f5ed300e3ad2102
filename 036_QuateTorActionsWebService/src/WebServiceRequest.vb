' Builds one HTTP request from this object's method, URL parts, headers and payload, then sends it
' synchronously through a WebServiceConnection's client, which supplies authorization, cookies and
' default headers. Results come back through ByRef outputs: the status code, the reason phrase on
' failure, and the response body.
Imports System.Net.Http
Imports System.Text

Public Class WebServiceRequest
    Public Method As clsWebRequest.eMethod
    Public Property BaseUrl As String
    Public Property Url As String
    Public Property Headers As IList(Of KeyValuePair(Of String, String))
    Public Property PayLoadFormat As clsWebRequest.eContentType
    Public Property PayLoad As String


    Public Function TryRequest(connection As WebServiceConnection, ByRef requestResultCodeOut As Integer, ByRef requestResultPhraseOut As String, ByRef requestResultContentOut As String) As Boolean
        ' "passende" JSON-Content einbauen. Rückgabestring ist JSON.. und durchsuchen der response!!
        'https://www.syncfusion.com/ebooks/aspnet_web_api_succintly/consuming-apis-using-http-client

        Dim contenType As String
        ' Any payload format other than xml is sent as JSON.
        If PayLoadFormat = clsWebRequest.eContentType.xml Then contenType = "text/xml" Else contenType = "application/json"

        ' baseUrl ist (für sich) ok. ABER: muss im string angegeben werden
        Dim requestString As String = $"{BaseUrl}{Url}"
        Dim sendTask As Task(Of HttpResponseMessage)

        Try
            Dim httpRequestMessage As HttpRequestMessage

            Select Case Me.Method
                Case clsWebRequest.eMethod.PUT
                    httpRequestMessage = New HttpRequestMessage(HttpMethod.Put, requestString) With {
                        .Content = New StringContent(PayLoad, Encoding.UTF8, contenType)
                    }


                Case clsWebRequest.eMethod.POST
                    httpRequestMessage = New HttpRequestMessage(HttpMethod.Post, requestString) With {
                        .Content = New StringContent(PayLoad, Encoding.UTF8, contenType)
                    }

                Case clsWebRequest.eMethod.PATCH
                    Dim method As HttpMethod = New HttpMethod("PATCH")
                    httpRequestMessage = New HttpRequestMessage(method, requestString) With {
                        .Content = New StringContent(PayLoad, Encoding.UTF8, contenType)
                    }

                ' Every method other than PUT, POST and PATCH becomes a GET without a body.
                Case Else
                    httpRequestMessage = New HttpRequestMessage(HttpMethod.Get, requestString)
            End Select

            ' dem Request die Header mitgeben.
            If Me.Headers Is Nothing = False Then
                For Each header In Me.Headers
                    ' These headers apply only to this request, on top of the client's default
                    ' headers.
                    httpRequestMessage.Headers.Add(header.Key, header.Value)
                Next
            End If

            sendTask = connection.Client.SendAsync(httpRequestMessage)
            ' GetAwaiter().GetResult() rethrows the original exception unwrapped, so the
            ' HttpRequestException catch can match it.
            sendTask.GetAwaiter().GetResult()

        Catch ex As HttpRequestException
            'example: requestString nicht erreichbar!
            requestResultCodeOut = 0
            ' On this path the phrase and content outputs are left unassigned.
            Return False
        End Try

        ' The status enum is converted to its number, e.g. 404.
        requestResultCodeOut = sendTask.Result.StatusCode


        '# requestResultContent holen, decodieren und in die Variable laden 
        Dim contentTask = sendTask.Result.Content.ReadAsStringAsync
        ' The body is read even for failed responses, so error details reach the caller.
        contentTask.Wait()
        requestResultContentOut = contentTask.Result

        If sendTask.Result.IsSuccessStatusCode = False Then
            requestResultPhraseOut = sendTask.Result.ReasonPhrase
            Return False
        Else
            Return True
        End If
    End Function
End Class
