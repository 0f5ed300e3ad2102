Imports System.IO
Imports System.Net
Imports Xunit
Imports QuateTor.Actions.Beta.Tests.BetaJob

''' <summary>A small web server on 127.0.0.1 (a free port): answers each request by the handler and records it.</summary>
Friend Class WebServer
    Implements IDisposable

    ''' <summary>
    ''' The base address with the port chosen at construction. It ends in a slash so callers can
    ''' append paths.
    ''' </summary>
    Public ReadOnly Url As String
    ''' <summary>"METHOD path?query" of each request, in order.</summary>
    Public ReadOnly Requests As New List(Of String)
    Private ReadOnly _listener As New HttpListener

    ''' <summary>
    ''' The string the handler returns becomes the body; before returning, the handler may set the
    ''' status code and cookies on the response.
    ''' </summary>
    Public Sub New(handler As Func(Of HttpListenerRequest, HttpListenerResponse, String))
        ' Binding to port 0 lets the system pick a free port, and the probe stops at once so
        ' HttpListener can take that port.
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Url = $"http://127.0.0.1:{port}/"
        _listener.Prefixes.Add(Url)
        _listener.Start()
        ' A background task serves one request at a time until the listener stops.
        Threading.Tasks.Task.Run(
            Sub()
                While _listener.IsListening
                    Dim ctx As HttpListenerContext
                    Try
                        ' GetContext blocks until a request arrives. After Dispose closes the
                        ' listener it throws, and that ends the loop.
                        ctx = _listener.GetContext()
                    Catch ex As Exception
                        Exit While
                    End Try
                    ' The request is recorded before the handler runs, so requests the handler
                    ' refuses are counted too.
                    SyncLock Requests
                        Requests.Add(ctx.Request.HttpMethod & " " & ctx.Request.Url.PathAndQuery)
                    End SyncLock
                    ' The body is written only after the handler returns, so any status and
                    ' cookies it set go out with the response headers.
                    Dim body = Text.Encoding.UTF8.GetBytes(handler(ctx.Request, ctx.Response))
                    ctx.Response.OutputStream.Write(body, 0, body.Length)
                    ' Close sends the response; until then the client keeps waiting.
                    ctx.Response.Close()
                End While
            End Sub)
    End Sub

    ''' <summary>
    ''' Closing the listener makes the blocked GetContext throw, which ends the serving task.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _listener.Close()
    End Sub

End Class

''' <summary>The HTTP actions: 3DXConnect (passport login, 3DSpace CSRF ticket) and RestClient.</summary>
Public Class WebTests

    ''' <summary>A passport that signs in alice (password "p&amp;ss+1", sent URL-encoded) with a cookie,
    ''' and gives the 3DSpace ticket only to a client holding that cookie.</summary>
    Private Shared Function Passport(req As HttpListenerRequest, resp As HttpListenerResponse) As String
        ' This is the first login step: the passport hands out the login ticket LT-7, which must
        ' come back in the posted form.
        If req.QueryString("action") = "get_auth_params" Then Return "{""lt"":""LT-7""}"
        If req.HttpMethod = "POST" Then
            ' ParseQueryString URL-decodes the form body. The password arrives as p&ss+1 only if
            ' the client encoded it; unencoded, & would split the field and + would turn into a
            ' space.
            Dim form = Web.HttpUtility.ParseQueryString(New StreamReader(req.InputStream).ReadToEnd())
            If form("lt") = "LT-7" AndAlso form("username") = "alice" AndAlso form("password") = "p&ss+1" Then
                ' This cookie marks the signed-in session, and the CSRF request below requires it.
                resp.AppendCookie(New Cookie("CASTGC", "TGC-1", "/"))
                Return ""
            End If
            ' A wrong ticket, user or password gets 401 and sets no cookie.
            resp.StatusCode = 401
            Return "denied"
        End If
        ' The service parameter names the 3DSpace CSRF endpoint for tenant T1, and the token is
        ' given only alongside the cookie from a successful login.
        If req.QueryString("service") = "http://space/resources/v1/application/CSRF?tenant=T1" AndAlso req.Cookies("CASTGC")?.Value = "TGC-1" Then
            Return "{""csrf"":{""name"":""ENO_CSRF_TOKEN"",""value"":""CSRF-9""}}"
        End If
        resp.StatusCode = 401
        Return ""
    End Function

    <Fact>
    Public Sub Connect3DXStoresSignedInSession()
        Using web As New WebServer(AddressOf Passport)
            ' the password as the editor saves it (encrypted in the job file)
            Dim connect = Function(password As String)
                              Dim job = Load(Act("_3DXConnect", "URL3DPASSPORT", web.Url & "passport/", "URL3DSPACE", "http://space",
                                                 "TENANT", "T1", "User", "alice", "_3DEXPERIENCE", "%3DX%"))
                              ' The password is set on the action instance itself, not as an Act
                              ' parameter.
                              CType(job.ActionItems(0).ActionInstance, _3DXConnect).Password = password
                              QuateTor.JobFile.Save(job, job.JobFile)
                              Return QuateTor.JobFile.Load(job.JobFile, False)
                          End Function
            Dim run As New BetaJob(connect("p&ss+1"))
            Assert.Null(run.Error)
            Dim app = CType(run.Var("3DX"), cls3DxWebApp)
            Assert.True(app.IsLoggedIn)
            Assert.Equal("CSRF-9", app.Ticket_3DSpace)
            ' The three requests are get_auth_params, the POST login and the CSRF ticket. The
            ' password travels only in the POST body, so no recorded path or query contains it.
            Assert.Equal(3, web.Requests.Count)
            Assert.All(web.Requests, Sub(r) Assert.DoesNotContain("password", r))

            ' a refused password: the session is stored, signed in nowhere
            run = New BetaJob(connect("wrong"))
            ' A refused login is not a step error; the session object is stored all the same.
            Assert.Null(run.Error)
            app = CType(run.Var("3DX"), cls3DxWebApp)
            Assert.False(app.IsLoggedIn)
            Assert.False(app.Has3DSpaceTicket)
        End Using

        ' no passport at the address: the step fails
        Using gone As New WebServer(AddressOf Passport)
            ' The address is captured before the server is disposed, so nothing answers there and
            ' the connect step must report an error.
            Dim url = gone.Url
            gone.Dispose()
            Assert.NotNull(New BetaJob(Act("_3DXConnect", "URL3DPASSPORT", url & "passport/", "URL3DSPACE", "http://space", "TENANT", "T1", "User", "alice")).Error)
        End Using
    End Sub

    ''' <summary>The passport above with a logout, and a 3DSpace under /space that gives a check-in ticket only for
    ''' the CSRF token it handed out, and a file store under /fcs.</summary>
    Private Shared Function Space(req As HttpListenerRequest, resp As HttpListenerResponse) As String
        ' The scheme, host and port of the request, so the URLs this server hands out point back
        ' at itself.
        Dim host = req.Url.GetLeftPart(UriPartial.Authority)
        If req.Url.AbsolutePath.EndsWith("/logout") Then Return ""
        If req.QueryString("service") = host & "/space/resources/v1/application/CSRF?tenant=T1" AndAlso req.Cookies("CASTGC")?.Value = "TGC-1" Then
            Return "{""csrf"":{""name"":""ENO_CSRF_TOKEN"",""value"":""CSRF-9""}}"
        End If
        ' The check-in ticket is given only when the request carries the header named in the CSRF
        ' reply, with the token handed out.
        If req.Url.AbsolutePath = "/space/resources/v1/modeler/documents/D1/files/CheckinTicket" AndAlso req.Headers("ENO_CSRF_TOKEN") = "CSRF-9" Then
            ' ticketURL points at /fcs on this server with parameter name t and ticket TK, exactly
            ' what the /fcs branch below requires.
            Return "{""data"":[{""dataelements"":{""ticketURL"":""" & host & "/fcs"",""ticketparamname"":""t"",""ticket"":""TK""}}]}"
        End If
        If req.Url.AbsolutePath = "/fcs" AndAlso req.QueryString("t") = "TK" Then Return "checked in"
        ' Login, ticket and every other request fall through to the passport.
        Return Passport(req, resp)
    End Function

    <Fact>
    Public Sub LogOffAnswersTrueWhenSignedOff()
        Using web As New WebServer(AddressOf Space)
            ' The space address is web.Url & "space", so the 3DSpace calls land on the /space
            ' paths matched in Space.
            Dim app As New cls3DxWebApp(web.Url & "passport/", web.Url & "space", "T1")
            Assert.True(app.Login("alice", "p&ss+1"))
            Assert.True(app.Login3DSpace())
            ' LogOff must return True and clear both the login and the 3DSpace ticket.
            Assert.True(app.LogOff())
            Assert.False(app.IsLoggedIn)
            Assert.False(app.Has3DSpaceTicket)
        End Using
    End Sub

    ''' <summary>A search of 1500 parts, answered a page ($top, $skip) at a time, each page with the overall count:
    ''' getting all of them asks for two pages.</summary>
    <Fact>
    Public Sub FindCADFileGetAllGathersEveryPageOfALargeSearch()
        ' Each page is the slice of 1500 items starting at $skip, cut at the end. For example,
        ' skip 1400 with top 200 gives Min(200, 100) = 100 items, E1400 to E1499, and a skip past
        ' 1500 gives Max(0, negative) = 0 items.
        Using web As New WebServer(Function(req, resp)
                                       If Not req.Url.AbsolutePath.EndsWith("/dseng:EngItem/search") Then Return Space(req, resp)
                                       Dim skip = CInt(req.QueryString("$skip")), top = CInt(req.QueryString("$top"))
                                       Dim members = Enumerable.Range(skip, Math.Max(0, Math.Min(top, 1500 - skip))).Select(Function(i) $"{{""id"":""E{i}""}}")
                                       Return "{""totalItems"":1500,""member"":[" & String.Join(",", members) & "]}"
                                   End Function)
            Dim app As New cls3DxWebApp(web.Url & "passport/", web.Url & "space", "T1")
            Assert.True(app.Login("alice", "p&ss+1"))
            ' The search runs on a task with a 20-second limit, so paging that never ends fails
            ' the test instead of hanging it.
            Dim find = Threading.Tasks.Task.Run(Function() app.FindCADFile("bolt", "VPLMProjectLeader.Company.Common", True))
            Assert.True(find.Wait(20000))
            ' Every id from E0 to E1499 must appear once, in order, with no gap or repeat between
            ' pages.
            Assert.Equal(Enumerable.Range(0, 1500).Select(Function(i) "E" & i), find.Result.Select(Function(d) d.id))
        End Using
    End Sub

    ''' <summary>Right after the passport login no 3DSpace ticket exists yet: the upload fetches it and sends it.
    ''' A file store that refuses the file makes the upload fail instead of waiting for ever.</summary>
    <Fact>
    Public Sub UploadFileRightAfterLoginSendsTheFetchedTokenOrFailsWhenRefused()
        Dim doc = Path.Combine(TempDir(), "Offer.txt")
        File.WriteAllText(doc, "offer")
        Using web As New WebServer(AddressOf Space)
            Dim app As New cls3DxWebApp(web.Url & "passport/", web.Url & "space", "T1")
            Assert.True(app.Login("alice", "p&ss+1"))
            ' Login alone gives no 3DSpace ticket, and the check-in ticket needs the CSRF header,
            ' so UploadFile must fetch the token first. The result is the file store's reply text.
            Assert.Equal("checked in", app.UploadFile("D1", doc))
        End Using

        ' The same server, except that the file store answers 507.
        Using web As New WebServer(Function(req, resp)
                                       If req.Url.AbsolutePath <> "/fcs" Then Return Space(req, resp)
                                       resp.StatusCode = 507
                                       Return ""
                                   End Function)
            Dim app As New cls3DxWebApp(web.Url & "passport/", web.Url & "space", "T1")
            Assert.True(app.Login("alice", "p&ss+1"))
            Dim upload = Threading.Tasks.Task.Run(Function() app.UploadFile("D1", doc))
            ' Wait rethrows the upload's exception wrapped in AggregateException. If the upload
            ' hung instead, Wait would return False after 30 seconds without throwing, and this
            ' assertion would fail.
            Assert.Throws(Of AggregateException)(Sub() upload.Wait(30000))
        End Using
    End Sub

    <Fact>
    Public Sub RestClientPrintsReplyOrStatus()
        ' Only /api/items requested with a JSON Accept type gets the body {}; every other path
        ' gets 404.
        Using web As New WebServer(Function(req, resp)
                                       If req.Url.AbsolutePath = "/api/items" AndAlso req.AcceptTypes.Contains("application/json") Then Return "{}"
                                       resp.StatusCode = 404
                                       Return ""
                                   End Function)
            ' RestClient prints its replies to the console, so console output is captured here.
            Dim console As New StringWriter
            Dim was = System.Console.Out
            System.Console.SetOut(console)
            Dim run As BetaJob
            Try
                run = New BetaJob(Act("RestClient", "Url", web.Url & "api/", "urlParameters", "items?id=7"),
                                  Act("RestClient", "Url", web.Url & "api/", "urlParameters", "gone"))
            Finally
                ' Restoring in Finally keeps later code from writing into the StringWriter even if
                ' the job throws.
                System.Console.SetOut(was)
            End Try
            Assert.Null(run.Error)
            ' Url and urlParameters are joined, so api/ plus items?id=7 gives /api/items?id=7.
            Assert.Equal({"GET /api/items?id=7", "GET /api/gone"}, web.Requests)
            ' Splitting on both line-break characters and dropping empty pieces makes the check
            ' independent of the line-ending style.
            Dim lines = console.ToString.Split({vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
            ' The {} reply is printed as separate "{" and "}" lines. The 404 is printed as code
            ' and reason, and, as checked above, it does not fail the job.
            Assert.Contains("{", lines)
            Assert.Contains("}", lines)
            Assert.Contains("404 (Not Found)", lines)
        End Using
    End Sub

End Class
