''' <summary>
''' Signs a user in through the 3DPassport service, obtains a CSRF token for 3DSpace, and then
''' issues REST calls for documents, engineering items and security contexts. Every request goes
''' through one shared clsWebRequest, which the constructor also hands, together with this instance,
''' to the bookmark and document managers. The search, reference and file methods throw unless Login
''' has succeeded. Every data method first calls Login3DSpace, which fetches the token once and
''' reuses it until LogOff clears it or a forced call replaces it. Login and LogOff record failures
''' in LatestError, while the other methods throw or return empty results. The security context sent
''' as a header comes from the caller, or from the preferred one read by GetSecurityContexts.
''' </summary>
Public Class cls3DxWebApp
#Region "Private members"
    ''' <summary>
    ''' Only Login and LogOff write this. It holds the response body of their last failed request
    ''' and is reset to empty when they succeed.
    ''' </summary>
    Private msLastestError As String = String.Empty
    Private msLastestHttpResponse As String = String.Empty
    ''' <summary>
    ''' This is the "lt" value from the auth-params step, which is posted back with the credentials.
    ''' LogOff clears it.
    ''' </summary>
    Private msPassportTicket As String = String.Empty
    ''' <summary>
    ''' An empty value means Login3DSpace must request a new token. The token is sent as the
    ''' ENO_CSRF_TOKEN header on the PUT requests for download and check-in tickets.
    ''' </summary>
    Private ms3DSpaceTicket As String = String.Empty
    Private mfIsLoggedIn As Boolean = False
    Private mfIsLoggedIn3DSpace As Boolean = False
    Private msURL3DPASSPORT As String
    Private msURL3DSPACE As String
    Private msTENANT As String
    ''' <summary>
    ''' GetSecurityContexts fills this with the preferred context. The SecurityContext getter falls
    ''' back to it whenever no current context has been set.
    ''' </summary>
    Private msDefaultSecurityContext As String
    Private msCurrentSecurityContext As String
    ''' <summary>
    ''' The code reads HTTPCode and HTTPResponse from this object right after each Request call to
    ''' decide success.
    ''' </summary>
    Private moRest As New clsWebRequest
    Private moBookMarkMgr As clsBookmarkMgr
    Private moDocumentMgr As clsDocumentMgr
#End Region

#Region "Public Methods"
    Public Sub New(sURL3DPassport As String, sURL3DSpace As String, sTenant As String)
        Try
            msURL3DPASSPORT = sURL3DPassport
            msURL3DSPACE = sURL3DSpace
            msTENANT = sTenant
            ' Both managers receive the same request object and this instance. BookmarkMgr and
            ' DocumentMgr just return them.
            moBookMarkMgr = New clsBookmarkMgr(moRest, Me)
            moDocumentMgr = New clsDocumentMgr(moRest, Me)
        Catch ex As Exception

        End Try
    End Sub

    Public Function BookmarkMgr() As clsBookmarkMgr
        Try
            Return moBookMarkMgr
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function DocumentMgr() As clsDocumentMgr
        Try
            Return moDocumentMgr
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' In Visual Basic, Nothing compares equal to String.Empty. So until a value is set, or after
    ''' it is set to "", the getter returns the default. The default is itself Nothing until
    ''' GetSecurityContexts succeeds.
    ''' </summary>
    Public Property SecurityContext As String
        Get
            If msCurrentSecurityContext <> String.Empty Then
                Return msCurrentSecurityContext
            Else
                Return msDefaultSecurityContext
            End If
        End Get
        Set(value As String)
            msCurrentSecurityContext = value
        End Set
    End Property

    Public ReadOnly Property Ticket_Passport As String
        Get
            Return msPassportTicket
        End Get
    End Property

    Public ReadOnly Property Ticket_3DSpace As String
        Get
            Return ms3DSpaceTicket
        End Get
    End Property

    Public ReadOnly Property LatestError() As String
        Get
            Return msLastestError
        End Get
    End Property

    Public ReadOnly Property LatestHttpResponse() As String
        Get
            Return msLastestHttpResponse
        End Get
    End Property

    Public ReadOnly Property IsLoggedIn() As Boolean
        Get
            Return mfIsLoggedIn
        End Get
    End Property

    ''' <summary>
    ''' This becomes true once Login3DSpace stores a token. A failed Login3DSpace or a successful
    ''' LogOff makes it false again.
    ''' </summary>
    Public ReadOnly Property Has3DSpaceTicket() As Boolean
        Get
            Return (ms3DSpaceTicket <> String.Empty)
        End Get
    End Property

    Public ReadOnly Property URL3DSpace As String
        Get
            Return msURL3DSPACE
        End Get
    End Property

    ''' <summary>
    ''' Login is two requests. A GET fetches the login ticket, then a form POST sends the ticket
    ''' with the credentials. IsLoggedIn is set only when the POST succeeds.
    ''' </summary>
    Public Function Login(sUsername As String, sPassword As String) As Boolean
        Dim stReqOpt As New clsWebRequest.stRequestOptions
        stReqOpt.URL = msURL3DPASSPORT + "login?action=get_auth_params"
        stReqOpt.Method = clsWebRequest.eMethod.GET

        Dim sResponse As String = String.Empty


        ' The JSON from this first GET carries the "lt" ticket that the login form expects.
        If moRest.Request(stReqOpt, sResponse, Nothing) = True Then
            msLastestHttpResponse = moRest.HTTPResponse
            msLastestError = String.Empty
            Dim oJSON As New clsJSON(sResponse)
            msPassportTicket = oJSON.GetValue("lt", "")
            Dim sFullUsername As String = System.Web.HttpUtility.UrlEncode(sUsername)
            Dim sFullPassword As String = System.Web.HttpUtility.UrlEncode(sPassword)
            ' The ticket, username and password go in the form body, each URL-encoded so that
            ' characters such as & or + in a password do not split the parameters.
            stReqOpt.URL = msURL3DPASSPORT + "login"
            stReqOpt.PayLoad = "lt=" + System.Web.HttpUtility.UrlEncode(msPassportTicket) + "&username=" + sFullUsername + "&password=" + sFullPassword
            stReqOpt.ContentType = clsWebRequest.eContentType.form
            stReqOpt.Method = clsWebRequest.eMethod.POST
            ' A 302 Found counts as success, the same as a 200. So a redirect in answer to the
            ' form post is treated as signed in.
            If moRest.Request(stReqOpt, sResponse, Nothing) = True AndAlso (moRest.HTTPCode = Net.HttpStatusCode.OK Or moRest.HTTPCode = Net.HttpStatusCode.Found) Then
                mfIsLoggedIn = True
                msLastestHttpResponse = sResponse
                msLastestError = String.Empty
                Login = True
            Else
                mfIsLoggedIn = False
                msLastestHttpResponse = moRest.HTTPResponse
                ' On failure the response body goes to LatestError and the raw HTTP response to
                ' LatestHttpResponse. On success the body itself is kept in LatestHttpResponse.
                msLastestError = sResponse
                Login = False
            End If
        Else
            msLastestHttpResponse = moRest.HTTPResponse
            msLastestError = sResponse
            Login = False
        End If
    End Function

    ''' <summary>
    ''' LogOff calls the logout endpoint only when signed in. It clears both tickets and the login
    ''' flag when that call succeeds.
    ''' </summary>
    Public Function LogOff() As Boolean
        Try
            If IsLoggedIn = True Then
                Dim stReqOpt As New clsWebRequest.stRequestOptions
                stReqOpt.URL = msURL3DPASSPORT + "logout"
                stReqOpt.Method = clsWebRequest.eMethod.GET

                Dim sResponse As String = String.Empty

                If moRest.Request(stReqOpt, sResponse, Nothing) = True Then
                    mfIsLoggedIn = False
                    msLastestHttpResponse = sResponse
                    msLastestError = String.Empty
                    ms3DSpaceTicket = String.Empty
                    msPassportTicket = String.Empty
                    LogOff = True
                    Exit Function
                Else
                    msLastestHttpResponse = moRest.HTTPResponse
                    msLastestError = sResponse
                    ' mfIsLoggedIn is still True on this path, so this returns False and both
                    ' tickets are kept.
                    LogOff = Not mfIsLoggedIn
                    Exit Function
                End If
            End If
            ' This is reached only when the user was not logged in. No request is sent and the
            ' result is True.
            LogOff = True
        Catch ex As Exception
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Login3DSpace reuses the cached token unless fForceLogin is set. Otherwise it asks 3DPassport
    ''' for the CSRF endpoint as a service, which returns a token only when the session is signed
    ''' in.
    ''' </summary>
    Public Function Login3DSpace(Optional fForceLogin As Boolean = False) As Boolean
        Try
            If Ticket_3DSpace = String.Empty Or fForceLogin = True Then
                'login to 3DSpace
                Dim stReqOpt As New clsWebRequest.stRequestOptions
                ' The whole service URL, with its tenant, is UTF-8 encoded so that its own ? and =
                ' stay inside the single service parameter. For tenant T1 the tail becomes
                ' CSRF%3ftenant%3dT1.
                stReqOpt.URL = msURL3DPASSPORT + "/login?service=" + System.Web.HttpUtility.UrlEncode(URL3DSpace + "/resources/v1/application/CSRF?tenant=" + msTENANT, System.Text.Encoding.UTF8)
                stReqOpt.Method = clsWebRequest.eMethod.GET

                Dim sResponse As String = String.Empty

                If moRest.Request(stReqOpt, sResponse, Nothing) = True AndAlso moRest.HTTPCode = Net.HttpStatusCode.OK Then
                    ' The body is URL-decoded before parsing. The token is the "value" field of
                    ' the nested "csrf" object.
                    Dim oJSON As New clsJSON(System.Web.HttpUtility.UrlDecode(sResponse))
                    oJSON = New clsJSON(oJSON.GetJSONString("csrf"))
                    ms3DSpaceTicket = oJSON.GetValue("value", "")
                    Return True
                Else
                    ' Clearing the token here makes the next caller try again instead of using an
                    ' old token.
                    ms3DSpaceTicket = String.Empty
                    Return False
                End If
            End If

            ' With a cached token and no force flag, the method returns True without sending a
            ' request.
            Return True
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function GetSecurityContexts() As cls3DxSecurityContext
        Try
            If Login3DSpace(False) = True Then
                Dim oSecContext As New cls3DxSecurityContext
                Dim stReqOpt As New clsWebRequest.stRequestOptions
                ' This asks 3DSpace for the current person, selecting the preferred credentials
                ' and every collabspace with its couples.
                stReqOpt.URL = URL3DSpace + "/resources/modeler/pno/person?current=true&select=preferredcredentials&select=collabspaces"
                stReqOpt.Method = clsWebRequest.eMethod.GET
                Dim sResponse As String

                If moRest.Request(stReqOpt, sResponse, Nothing) = True AndAlso moRest.HTTPCode = Net.HttpStatusCode.OK Then
                    Dim oJSON As New clsJSON(sResponse)
                    Dim dt As DataTable = oJSON.GetValue("collabspaces", "")
                    ' Each collabspace row holds a "couples" JSON array. Each couple becomes one
                    ' context string.
                    For Each row As DataRow In dt.Rows()
                        Dim oCoupleJSON As New clsJSON(row("couples"))
                        Dim dtCouples As DataTable = oCoupleJSON.GetValue("", "")
                        For Each couple As DataRow In dtCouples.Rows
                            oCoupleJSON = New clsJSON(couple(1))
                            Dim sSecContext As String = oCoupleJSON.GetValue("name", "")
                            oCoupleJSON = New clsJSON(couple(0))
                            sSecContext += "." + oCoupleJSON.GetValue("name", "")
                            ' The parts join with dots: the name from couple column 1, then column
                            ' 0, then the collabspace. For example, Leader, OrgA and Space1 give
                            ' "Leader.OrgA.Space1", the same role.organization.collabspace order
                            ' as PreferedContext.
                            sSecContext += "." + row("name")
                            oSecContext.SecurityContexts.Add(sSecContext)
                        Next
                    Next
                    ' The second argument is a dotted path into the response. Each of role,
                    ' organization and collabspace contributes its "name".
                    oSecContext.PreferedContext = oJSON.GetValue("name", "preferredcredentials.role") + "." + oJSON.GetValue("name", "preferredcredentials.organization") + "." + oJSON.GetValue("name", "preferredcredentials.collabspace")
                    ' Storing the preferred context as the default makes SecurityContext usable
                    ' without the caller choosing one.
                    msDefaultSecurityContext = oSecContext.PreferedContext
                End If
                ' If the person request fails, an object with no contexts is returned. If
                ' Login3DSpace fails, the function ends without a Return and yields Nothing.
                Return oSecContext
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function FindOfficeFile(sSearchstring) As String
        Try
            If IsLoggedIn = False Then
                Throw New Exception("3D Passport Login required first")
            End If

            Dim stReqOpt As clsWebRequest.stRequestOptions
            Dim sResponse As String

            If Login3DSpace(False) = True Then
                stReqOpt = New clsWebRequest.stRequestOptions

                ' The search string is URL-encoded. The raw JSON is returned unparsed, and an
                ' empty string signals any failure.
                stReqOpt.URL = URL3DSpace + "/resources/v1/modeler/documents/search?searchStr=" & System.Web.HttpUtility.UrlEncode(sSearchstring)
                stReqOpt.Method = clsWebRequest.eMethod.GET

                If moRest.Request(stReqOpt, sResponse, Nothing) = True AndAlso moRest.HTTPCode = Net.HttpStatusCode.OK Then
                    Return sResponse
                End If
            End If
            Return String.Empty
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function FindCADFile(sSearchstring As String, sSecurityContext As String, Optional fGetAll As Boolean = False) As List(Of clsCADDocument)
        Try
            If IsLoggedIn = False Then
                Throw New Exception("3D Passport Login required first")
            End If

            Dim stReqOpt As clsWebRequest.stRequestOptions
            Dim sResponse As String
            ' This header uses the sSecurityContext argument, not the SecurityContext property.
            Dim oHeader As New clsHeader("SecurityContext", sSecurityContext)
            Dim lstHeaders As New List(Of clsHeader)
            lstHeaders.Add(oHeader)


            If Login3DSpace(False) = True Then
                If fGetAll = False Then
                    stReqOpt = New clsWebRequest.stRequestOptions

                    ' Without fGetAll, a single request is made and the server decides how many
                    ' items come back.
                    stReqOpt.URL = URL3DSpace + "/resources/v1/modeler/dseng/dseng:EngItem/search?$searchStr=" & System.Web.HttpUtility.UrlEncode(sSearchstring)
                    stReqOpt.Method = clsWebRequest.eMethod.GET

                    If moRest.Request(stReqOpt, sResponse, lstHeaders) = True AndAlso moRest.HTTPCode = Net.HttpStatusCode.OK Then
                        Dim lstFiles As New List(Of clsCADDocument)
                        FillFileList(sResponse, lstFiles)
                        Return lstFiles
                    End If
                Else
                    ' Pages are 1000 items long, and nSkip counts pages, so $skip is nTop*nSkip.
                    ' With totalItems 2500: skip 0, then 1000, then 2000; at that point 2500 <=
                    ' 3000, so three requests are made.
                    Dim nTop As Long = 1000
                    Dim nSkip As Integer = 0
                    Dim fDone As Boolean = False
                    Dim lstFiles As New List(Of clsCADDocument)
                    Do Until fDone = True
                        stReqOpt = New clsWebRequest.stRequestOptions

                        stReqOpt.URL = URL3DSpace + "/resources/v1/modeler/dseng/dseng:EngItem/search?$searchStr=" & System.Web.HttpUtility.UrlEncode(sSearchstring) & "&$top=" & nTop.ToString() & "&$skip=" & (nTop * nSkip).ToString()
                        stReqOpt.Method = clsWebRequest.eMethod.GET

                        If moRest.Request(stReqOpt, sResponse, lstHeaders) = True AndAlso moRest.HTTPCode = Net.HttpStatusCode.OK Then
                            FillFileList(sResponse, lstFiles)
                        End If

                        '    Lets check how much records we have as total
                        Dim oJSON As New clsJSON(sResponse)
                        ' totalItems is read from every page's response. The loop stops once the
                        ' pages requested so far cover it.
                        Dim nTotalItems As Integer = CInt(oJSON.GetValue("totalItems", ""))
                        If nTotalItems <= nTop * (nSkip + 1) Then
                            fDone = True
                        Else
                            nSkip = nSkip + 1
                        End If
                    Loop
                    Return lstFiles
                End If
            End If
            ' This is reached when Login3DSpace fails or the single-page request fails. Callers
            ' get an empty list rather than Nothing.
            Return New List(Of clsCADDocument)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Each row of the response's "member" array becomes one clsCADDocument appended to the
    ''' caller's list. A response with no "member" leaves the list as it was.
    ''' </summary>
    Private Sub FillFileList(sResponse As String, ByRef lstFiles As List(Of clsCADDocument))
        Try
            Dim oJSON As New clsJSON(sResponse)
            Dim dt As DataTable = oJSON.GetValue("member", "")
            If Not dt Is Nothing Then
                For Each row As DataRow In dt.Rows()
                    lstFiles.Add(New clsCADDocument(row))
                Next
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Function GetReferences(sEngID As String) As String
        Try
            If IsLoggedIn = False Then
                Throw New Exception("3D Passport Login required first")
            End If

            Dim stReqOpt As clsWebRequest.stRequestOptions
            Dim sResponse As String


            If Login3DSpace(False) = True Then
                stReqOpt = New clsWebRequest.stRequestOptions

                ' sEngID is inserted into the path as given. The raw JSON of the item's enterprise
                ' reference is returned.
                stReqOpt.URL = URL3DSpace + "/resources/v1/modeler/dseng/dseng:EngItem/" + sEngID + "/dseng:EnterpriseReference"
                stReqOpt.Method = clsWebRequest.eMethod.GET
                ' Unlike FindCADFile, this uses the SecurityContext property: the caller's choice,
                ' or else the preferred default.
                Dim oHeader As New clsHeader("SecurityContext", SecurityContext)
                Dim lstHeaders As New List(Of clsHeader)
                lstHeaders.Add(oHeader)


                If moRest.Request(stReqOpt, sResponse, lstHeaders) = True AndAlso moRest.HTTPCode = Net.HttpStatusCode.OK Then
                    Return sResponse
                Else
                    ' Any failed or non-200 request is rethrown with the response body as its
                    ' message. If Login3DSpace fails, the function returns Nothing.
                    Throw New Exception(sResponse)
                End If
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function DocumentFiles(sDocID As String) As String
        Try
            If IsLoggedIn = False Then
                Throw New Exception("3D Passport Login required first")
            End If

            Dim stReqOpt As clsWebRequest.stRequestOptions
            Dim sResponse As String

            If Login3DSpace(False) = True Then
                stReqOpt = New clsWebRequest.stRequestOptions

                ' This returns the raw JSON list of files attached to the document. It sends no
                ' security context header.
                stReqOpt.URL = URL3DSpace + "/resources/v1/modeler/documents/" + sDocID + "/files"
                stReqOpt.Method = clsWebRequest.eMethod.GET

                If moRest.Request(stReqOpt, sResponse, Nothing) = True AndAlso moRest.HTTPCode = Net.HttpStatusCode.OK Then
                    Return sResponse
                Else
                    Throw New Exception(sResponse)
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function DownloadFile(sDocID As String, sFileID As String) As String
        Try
            If IsLoggedIn = False Then
                Throw New Exception("3D Passport Login required first")
            End If

            Dim stReqOpt As clsWebRequest.stRequestOptions
            Dim sResponse As String

            If Login3DSpace(False) = True Then
                stReqOpt = New clsWebRequest.stRequestOptions

                ' The download is two steps. This PUT asks for a download ticket, then the file
                ' itself is fetched from the ticket URL.
                stReqOpt.URL = URL3DSpace + "/resources/v1/modeler/documents/" + sDocID + "/files/" + sFileID + "/DownloadTicket"
                stReqOpt.Method = clsWebRequest.eMethod.PUT

                ' The header is built after Login3DSpace has run, so it carries the current token.
                Dim oHeader As New clsHeader("ENO_CSRF_TOKEN", ms3DSpaceTicket)
                Dim lstHeaders As New List(Of clsHeader)
                lstHeaders.Add(oHeader)

                sResponse = String.Empty


                If moRest.Request(stReqOpt, sResponse, lstHeaders) = True AndAlso moRest.HTTPCode = Net.HttpStatusCode.OK Then
                    Dim oJSON As New clsJSON(sResponse)
                    ' The first row of "data" holds a "dataelements" object with the file name and
                    ' the ticket URL. If "data" is empty, the function returns Nothing.
                    Dim dt As DataTable = oJSON.GetValue("data", "")
                    If dt.Rows.Count > 0 Then
                        Dim oDoc As DataRow = dt.Rows(0)
                        oJSON = New clsJSON(oDoc("dataelements"))
                        ' The base path ends in a separator, so a sibling folder such as C:\Temp2
                        ' cannot pass the prefix test below.
                        Dim sDownloadBase As String = System.IO.Path.GetFullPath("C:\Temp").TrimEnd(System.IO.Path.DirectorySeparatorChar) + System.IO.Path.DirectorySeparatorChar
                        Dim sDownloadPath As String = System.IO.Path.GetFullPath(System.IO.Path.Combine(sDownloadBase, oJSON.GetValue("fileName", "")))
                        ' GetFullPath resolves segments such as "..", so a server file name that
                        ' climbs out of the base folder fails this check. For example, "a.pdf"
                        ' gives C:\Temp\a.pdf and passes.
                        If Not sDownloadPath.StartsWith(sDownloadBase, System.StringComparison.OrdinalIgnoreCase) Then
                            Throw New Exception("Invalid download file name")
                        End If
                        Dim sTicketURL As String = oJSON.GetValue("ticketURL", "")
                        moRest.DownloadFile(sTicketURL, sDownloadPath, sResponse, lstHeaders)

                        '   Lets deliver filename
                        DownloadFile = sResponse
                    End If
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function UploadFile(sDocID As String, sFilePath As String) As String
        Try
            If IsLoggedIn = False Then
                Throw New Exception("3D Passport Login required first")
            End If

            Dim stReqOpt As clsWebRequest.stRequestOptions
            Dim oHeader As New clsHeader("ENO_CSRF_TOKEN", ms3DSpaceTicket)
            Dim lstHeaders As New List(Of clsHeader)
            lstHeaders.Add(oHeader)
            Dim sResponse As String
            Dim oJSON As clsJSON
            Dim dt As DataTable

            If Login3DSpace(False) = True Then
                ' The token is read after Login3DSpace, which may just have fetched it.
                oHeader.Value = ms3DSpaceTicket
                stReqOpt = New clsWebRequest.stRequestOptions
                ' The check-in is two steps. This PUT asks for a check-in ticket, then the file
                ' goes to the ticket URL with a JSON description.
                stReqOpt.URL = URL3DSpace + "/resources/v1/modeler/documents/" + sDocID + "/files/CheckinTicket"
                stReqOpt.Method = clsWebRequest.eMethod.PUT

                If moRest.Request(stReqOpt, sResponse, lstHeaders) = True AndAlso moRest.HTTPCode = Net.HttpStatusCode.OK Then
                    oJSON = New clsJSON(sResponse)
                    dt = oJSON.GetValue("data", "")
                    ' The first row's "dataelements" supplies the ticket URL, the ticket parameter
                    ' name and the ticket used by the upload below.
                    oJSON = New clsJSON(dt.Rows(0)("dataelements"))
                    Dim oPayloadJSON As New clsJSON("")
                    oPayloadJSON.AddAttribute("id", "000000800000000C0000000000000000", "")
                    oPayloadJSON.AddAttribute("type", "string", "")
                    oPayloadJSON.AddAttribute("updateAction", "CONNECT", "")
                    ' The key returned here is passed as the parent for the attributes below,
                    ' while "" keeps an attribute at the top level. The title is the file name
                    ' without its folder.
                    Dim sDataKey As String = oPayloadJSON.AddObject("dataelements", "", Nothing)
                    oPayloadJSON.AddAttribute("title", System.IO.Path.GetFileName(sFilePath), sDataKey)
                    oPayloadJSON.AddAttribute("name", "string", sDataKey)
                    oPayloadJSON.AddAttribute("comments", "", sDataKey)
                    oPayloadJSON.AddAttribute("filetyppe", " ", sDataKey)
                    oPayloadJSON.AddAttribute("dimension", "", sDataKey)
                    oPayloadJSON.AddAttribute("revision", "string", sDataKey)
                    oPayloadJSON.AddAttribute("receipt", "string", sDataKey)
                    oPayloadJSON.AddAttribute("keepLocked", "string", sDataKey)
                    oPayloadJSON.AddAttribute("format", "generic", sDataKey)
                    oPayloadJSON.AddAttribute("store", "string", sDataKey)
                    oPayloadJSON.AddObject("relateddata", "", Nothing)
                    ' The built object is wrapped as the single element of a "data" array.
                    Dim sData As String = "{""data"": [" + oPayloadJSON.GetJSONString("") + "]}"

                    lstHeaders.Add(oHeader)

                    ' moRest.UploadFile receives the ticket URL, the local file, the ticket
                    ' parameter name and value, and the JSON description. On failure the response
                    ' text is thrown.
                    If moRest.UploadFile(
                        oJSON.GetValue("ticketURL", ""),
                        sFilePath, oJSON.GetValue("ticketparamname", ""),
                        oJSON.GetValue("ticket", ""),
                        sData,
                        sResponse,
                        lstHeaders) = True Then
                        Return sResponse
                    Else
                        Throw New Exception(sResponse)
                    End If

                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region
End Class
