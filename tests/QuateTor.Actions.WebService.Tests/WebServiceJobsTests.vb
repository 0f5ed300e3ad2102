Imports System.IO
Imports System.Net
Imports Newtonsoft.Json.Linq
Imports Xunit
Imports QuateTor.Actions.WebService.Tests.JobRun

Public Class WebServiceJobsTests

    ''' <summary>
    ''' W builds a step for the QuateTor.Actions.WebService assembly. The action type and the
    ''' property list go to Step unchanged. Every call here writes the properties as name, value
    ''' pairs in that order.
    ''' </summary>
    Private Shared Function W(type As String, ParamArray props As Object()) As XElement
        Return [Step]("QuateTor.Actions.WebService", type, props)
    End Function

    ''' <summary>
    ''' A small web server on 127.0.0.1: /token answers a client-credentials request with a token,
    ''' /missing gives 404, any other path echoes method, path, Authorization header and body as JSON.
    ''' </summary>
    Private Shared Function StartServer(ByRef baseUrl As String) As HttpListener
        ' The port is random on each run. Random.Next excludes its upper bound, so the range is
        ' 20000 to 39999.
        Dim port = New Random().Next(20000, 40000)
        Dim listener As New HttpListener()
        ' HttpListener prefixes must end in "/". The tests also build the token URL by appending
        ' "token" to this string.
        baseUrl = $"http://127.0.0.1:{port}/"
        listener.Prefixes.Add(baseUrl)
        listener.Start()
        ' Requests are served one at a time on a background task, so the listener is returned
        ' while the loop keeps running. Each context is answered and closed before the next
        ' GetContext.
        Task.Run(Sub()
                     While listener.IsListening
                         Dim ctx As HttpListenerContext
                         Try
                             ' GetContext blocks until a request arrives. Once the listener is
                             ' stopped or disposed, it throws, and the Catch ends the loop.
                             ctx = listener.GetContext()
                         Catch
                             Return
                         End Try
                         ' The body is read before routing because the /token branch checks the
                         ' form-encoded fields in it.
                         Dim body = New StreamReader(ctx.Request.InputStream).ReadToEnd()
                         Dim answer As String
                         If ctx.Request.Url.AbsolutePath = "/token" Then
                             ' A token is returned only when the body has both the
                             ' client-credentials grant and the secret "geheim". Any other token
                             ' request gets Nothing and, below, a 404. The "falsch" job relies on
                             ' this.
                             answer = If(body.Contains("grant_type=client_credentials") AndAlso body.Contains("client_secret=geheim"), "{""access_token"":""T123"",""token_type"":""Bearer""}", Nothing)
                         ElseIf ctx.Request.Url.AbsolutePath = "/missing" Then
                             answer = Nothing
                         Else
                             ' The echo lets the tests see what the action really sent. Absent
                             ' Authorization or X-Test headers become "" rather than null.
                             answer = New JObject(New JProperty("method", ctx.Request.HttpMethod), New JProperty("path", ctx.Request.Url.AbsolutePath),
                                                  New JProperty("auth", If(ctx.Request.Headers("Authorization"), "")), New JProperty("x", If(ctx.Request.Headers("X-Test"), "")), New JProperty("body", body)).ToString()
                         End If
                         ' Nothing stands for both /missing and a refused token request. Both are
                         ' answered with 404 and the plain body "nicht da".
                         ctx.Response.StatusCode = If(answer Is Nothing, 404, 200)
                         Dim bytes = Text.Encoding.UTF8.GetBytes(If(answer, "nicht da"))
                         ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
                         ctx.Response.Close()
                     End While
                 End Sub)
        Return listener
    End Function

    ''' <summary>Loads the steps; the password of the first step is set on it as the job editor sets it (a job file keeps it encrypted).</summary>
    Private Shared Function RunJob(password As String, ParamArray steps As XElement()) As JobRun
        ' The cast assumes the first step is clsActionsWebServiceConnection. Any other first step
        ' makes CType throw.
        Dim job = Load(steps)
        Dim con = CType(job.ActionItems(0).ActionInstance, QuateTor.Actions.WebService.clsActionsWebServiceConnection)
        ' One password fills the Basic, OAuth2 client secret and NTLM fields alike, so the same
        ' helper serves every AuthorizationType used below.
        con.BasicUserPassword = password : con.OAuth2TokenClientSecretValue = password : con.NtlmUserPassword = password
        Return New JobRun(job)
    End Function

    <Fact>
    Public Sub RestJobs()
        Dim url As String = Nothing
        ' StartServer fills url through ByRef. The Using disposes the listener at the end, which
        ' also stops the loop.
        Using server = StartServer(url)
            ' The step URLs are relative to BaseUrl, so "items/1" reaches the server as path
            ' "/items/1". Each response lands in the variable named by ServiceResponse.
            Dim run = RunJob("pw", W("clsActionsWebServiceConnection", "BaseUrl", url, "DefaultRequestHeaders", "X-Test:eins", "AuthorizationType", "Basic", "BasicUserName", "anna"),
                                  W("clsActionsWebServiceREST", "URL", "items/1", "MethodType", "GET", "ServiceResponse", "%GET%"),
                                  W("clsActionsWebServiceREST", "URL", "items", "MethodType", "POST", "Payload", "{""a"":1}", "ServiceResponse", "%POST%"),
                                  W("clsActionsWebServiceREST", "URL", "items/1", "MethodType", "PUT", "Payload", "<a/>", "PayLoadFormat", "xml", "ServiceResponse", "%PUT%"),
                                  W("clsActionsWebServiceREST", "URL", "items/1", "MethodType", "PATCH", "Payload", "{}", "ServiceResponse", "%PATCH%"))
            Assert.Null(run.Error)
            Dim [get] = JObject.Parse(CStr(run.Var("GET")))
            Assert.Equal("GET", [get]("method").ToString())
            Assert.Equal("/items/1", [get]("path").ToString())
            ' Worked value: "anna:pw" in UTF-8 encodes in base64 to "YW5uYTpwdw==", so the header
            ' must read "Basic YW5uYTpwdw==".
            Assert.Equal("Basic " & Convert.ToBase64String(Text.Encoding.UTF8.GetBytes("anna:pw")), [get]("auth").ToString())
            Assert.Equal("eins", [get]("x").ToString())
            Assert.Equal("{""a"":1}", JObject.Parse(CStr(run.Var("POST")))("body").ToString())
            Assert.Equal("<a/>", JObject.Parse(CStr(run.Var("PUT")))("body").ToString())
            Assert.Equal("PATCH", JObject.Parse(CStr(run.Var("PATCH")))("method").ToString())
            ' The result code comes from the PATCH, the last request of this job.
            Assert.Equal(200, run.Var("WebServiceRequestResultCode"))

            ' OAuth2 against the server's own /token with secret "geheim". The token T123 must
            ' come back as "Bearer T123" on the following request.
            run = RunJob("geheim", W("clsActionsWebServiceConnection", "BaseUrl", url, "AuthorizationType", "OAuth2Token", "OAuth2TokenAuthority", url & "token", "OAuth2TokenApplicationId", "app"),
                             W("clsActionsWebServiceREST", "URL", "items", "MethodType", "GET", "ServiceResponse", "%GET%"),
                             W("clsActionsWebServiceREST", "URL", "missing", "MethodType", "GET", "ServiceResponse", "%GET2%"))
            Assert.Equal("Bearer T123", JObject.Parse(CStr(run.Var("GET")))("auth").ToString())
            ' The /missing request fails the job. Error holds the status description and the code
            ' variable holds 404, yet the response body still reaches %GET2%.
            Assert.Equal("Not Found", run.Error)
            Assert.Equal(404, run.Var("WebServiceRequestResultCode"))
            Assert.Equal("nicht da", run.Var("GET2"))

            ' With a wrong secret the token endpoint answers 404. The connection step alone fails,
            ' with the status name NotFound in its message.
            run = RunJob("falsch", W("clsActionsWebServiceConnection", "BaseUrl", url, "AuthorizationType", "OAuth2Token", "OAuth2TokenAuthority", url & "token", "OAuth2TokenApplicationId", "app"))
            Assert.Equal("Es konnten keine Zugangsdaten besorgt werden. Fehler: NotFound", run.Error)

            ' NTLM: the echo server sends no challenge, so only the path of the request is
            ' checked.
            run = RunJob("pw", W("clsActionsWebServiceConnection", "BaseUrl", url, "AuthorizationType", "NTLM", "NtlmUserName", "anna", "NtlmDomain", "FIRMA"),
                             W("clsActionsWebServiceREST", "URL", "items", "MethodType", "GET", "ServiceResponse", "%GET%"))
            Assert.Null(run.Error)
            Assert.Equal("/items", JObject.Parse(CStr(run.Var("GET")))("path").ToString())
            ' Stop makes the pending GetContext throw, so the background loop returns.
            server.Stop()
        End Using
    End Sub

    ''' <summary>The callback it sets accepts a certificate with policy errors (a self-signed one); the process-wide callback is restored.</summary>
    <Fact>
    Public Sub DisableSslVerificationAcceptsAnInvalidCertificate()
        ' ServerCertificateValidationCallback is process-wide. It is saved here and put back in
        ' Finally so other tests see the earlier callback.
        Dim previous = ServicePointManager.ServerCertificateValidationCallback
        Try
            Using con As New QuateTor.Actions.WebService.WebServiceConnection()
                ' The callback is checked after the connection is disposed, so it must outlive the
                ' object that set it.
                con.DiasableSslVerification()
            End Using
            ' A null sender, certificate and chain plus a chain error stand for a self-signed
            ' certificate. The test passes only if the callback returns True for it.
            Assert.True(ServicePointManager.ServerCertificateValidationCallback.Invoke(Nothing, Nothing, Nothing, Security.SslPolicyErrors.RemoteCertificateChainErrors))
        Finally
            ServicePointManager.ServerCertificateValidationCallback = previous
        End Try
    End Sub

    <Fact>
    Public Sub JsonJobs()
        ' All steps read this same input: kunde with name "Meier" and nummern [1,2].
        Dim json = "{""kunde"":{""name"":""Meier"",""nummern"":[1,2]}}"
        ' Every step writes its own variable. The JSON_Value "SUB" and "NUMS" of the last two
        ' steps name variables set by earlier steps in this job.
        Dim run As New JobRun(W("clsJSON_Subset", "JSON_IN", json, "JSON_PATH", "kunde", "JSON_OUT", "%SUB%"),
                              W("clsJSON_Read_Element", "JSON_IN", json, "JSON_OBJECT_NAME", "name", "JSON_PATH", "kunde.name", "VALUE", "%NAME%"),
                              W("clsJSON_Read_Element", "JSON_IN", json, "JSON_OBJECT_NAME", "nummern", "JSON_PATH", "kunde.nummern", "VALUE", "%NUMS%"),
                              W("clsJSON_AddAttribute", "JSON_IN", json, "JSON_OBJECT_NAME", "ort", "JSON_PATH", "kunde", "JSON_Value", "Bern", "JSON_OUT", "%ATTR%"),
                              W("clsJSON_AddArrayItem", "JSON_IN", json, "JSON_OBJECT_NAME", "nummern", "JSON_PATH", "kunde", "JSON_Value", "SUB", "JSON_OUT", "%ITEM%"),
                              W("clsJSON_Remove_Element", "JSON_IN", json, "JSON_OBJECT_NAME", "name", "JSON_PATH", "kunde", "JSON_OUT", "%REMOVED%"),
                              W("clsJSON_AddObject", "JSON_IN", "{}", "JSON_OBJECT_NAME", "liste", "JSON_Value", "NUMS", "JSON_OUT", "%OBJ%"))
        Assert.Null(run.Error)
        Assert.Equal("Meier", JObject.Parse(CStr(run.Var("SUB")))("name").ToString())
        Assert.Equal("Meier", run.Var("NAME"))
        Assert.Equal("Bern", JObject.Parse(CStr(run.Var("ATTR")))("kunde")("ort").ToString())
        ' Worked value: the SUB variable holds the kunde object, which is appended whole, giving
        ' [1,2,{"name":"Meier","nummern":[1,2]}].
        Assert.Equal("[1,2,{""name"":""Meier"",""nummern"":[1,2]}]", JObject.Parse(CStr(run.Var("ITEM")))("kunde")("nummern").ToString(Newtonsoft.Json.Formatting.None))
        Assert.Null(JObject.Parse(CStr(run.Var("REMOVED")))("kunde")("name"))
        ' NUMS, read from [1,2], ends up under "liste" as the string array ["1","2"].
        Assert.Equal("[""1"",""2""]", JObject.Parse(CStr(run.Var("OBJ")))("liste").ToString(Newtonsoft.Json.Formatting.None))
    End Sub

End Class
