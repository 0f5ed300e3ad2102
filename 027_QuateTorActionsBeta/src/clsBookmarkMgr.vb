Imports System.Net
Imports System.Web

''' <summary>
''' Bookmarkmanager class
''' </summary>
Public Class clsBookmarkMgr

    Private moRest As clsWebRequest
    Private mo3Dx As cls3DxWebApp
    ''' <summary>
    ''' Bookmarks cached by ID and searched linearly. Entries are never removed, and
    ''' BookmarkCacheAdd keeps at most one per ID.
    ''' </summary>
    Private mlstBookMarkCache As New List(Of clsBookmark)

    ''' <summary>
    ''' Initializes a new instance of the <see cref="clsBookmarkMgr"/> class.
    ''' </summary>
    ''' <param name="oRest">The Rest webclient</param>
    ''' <param name="o3Dx">The 3D X webapp</param>
    Public Sub New(ByVal oRest As clsWebRequest, ByVal o3Dx As cls3DxWebApp)
        moRest = oRest
        mo3Dx = o3Dx
    End Sub

    ''' <summary>
    ''' Adds the Boomark to the Cache is not existing
    ''' </summary>
    ''' <param name="sID">The bookmark ID</param>
    Public Sub BookmarkCacheAdd(ByVal sID As String)
        Try
            If Not BookmarkCacheExist(sID) Then
                ' GetBookmark returns Nothing when the session or request fails, and nothing is
                ' cached then.
                Dim oBookmark As clsBookmark = GetBookmark(sID)
                If oBookmark IsNot Nothing Then
                    BookmarkCacheAdd(oBookmark)
                End If
            End If

        Catch ex As System.Exception
            Throw
        End Try


    End Sub
    ''' <summary>
    ''' Bookmarkcaches add.
    ''' </summary>
    ''' <param name="oBookMark">The o book mark.</param>
    ''' <exception cref="System.Exception">
    ''' </exception>
    Public Sub BookmarkCacheAdd(ByVal oBookMark As clsBookmark)
        Try
            ' A Nothing bookmark throws here when its ID is read.
            If Not BookmarkCacheExist(oBookMark.ID) Then
                mlstBookMarkCache.Add(oBookMark)
            End If
        Catch ex As System.Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Gets a bookmark from Cache
    ''' </summary>
    ''' <param name="sID">The bookmark ID</param>
    ''' <returns>clsBookmark class</returns>
    Public Function BookmarkCacheGet(ByVal sID As String) As clsBookmark
        Try
            ' Returns Nothing when the ID is not cached.
            Return (From oBookmark As clsBookmark In mlstBookMarkCache Where oBookmark.ID = sID Select oBookmark).FirstOrDefault
        Catch ex As System.Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Determines whether [is bookmark cache exist] [the specified sid].
    ''' </summary>
    ''' <param name="sID">The s identifier.</param>
    ''' <returns>
    '''   <c>true</c> if [is bookmark cache exist] [the specified sid]; otherwise, <c>false</c>.
    ''' </returns>
    ''' <exception cref="System.Exception"></exception>
    Public Function BookmarkCacheExist(ByVal sID As String) As Boolean
        Try
            Return (From oBookmark As clsBookmark In mlstBookMarkCache Where oBookmark.ID = sID Select oBookmark).Count > 0
        Catch ex As System.Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Searches for bookmarks
    ''' </summary>
    ''' <param name="sSearchString">The seach string</param>
    ''' <returns>List of clsBookmark</returns>
    Public Function SearchBookmarks(ByVal sSearchString As String) As List(Of clsBookmark)

        Dim sJSON As String
        Dim lstbookms As List(Of clsBookmark)
        Try
            'if not logged in login
            If Not mo3Dx.IsLoggedIn Then
                ' Both checks must pass. Without a passport login this throws. If
                ' Login3DSpace(False) returns False, the method reaches its end without a Return
                ' and yields Nothing rather than a list. The same holds for CreateBookmark and
                ' GetBookmark.
                Throw New System.Exception("3D Passport Login required first")
            End If

            'Check if user is Logged in
            If mo3Dx.Login3DSpace(False) Then
                'Fill Session Header info
                Dim sHeaders As New List(Of clsHeader)
                Dim oHeader As New clsHeader("SecurityContext", mo3Dx.SecurityContext)
                sHeaders.Add(oHeader)

                Dim oRequest As New clsWebRequest.stRequestOptions
                ' The search text is URL-encoded. The Details mask is also used by GetBookmark and
                ' CreateBookmark, so all three produce rows for the clsBookmark constructor.
                oRequest.URL = mo3Dx.URL3DSpace & "/resources/v1/modeler/dsbks/dsbks:Bookmark/search?searchStr=" & HttpUtility.UrlEncode(sSearchString) & "&$mask=dsbks:BksMask.Details"
                oRequest.Method = clsWebRequest.eMethod.GET

                If moRest.Request(oRequest, sJSON, sHeaders) AndAlso moRest.HTTPCode = HttpStatusCode.OK Then
                    'Fill the bookmarks
                    lstbookms = New List(Of clsBookmark)
                    Dim oJSON As New clsJSON(sJSON)
                    Dim oTable As DataTable = oJSON.GetValue("member", "")
                    For Each oRow As DataRow In oTable.Rows
                        Dim oBookMark As clsBookmark
                        ' Bookmarks already cached are reused, so every caller holds the same
                        ' instance and shares its child list. New ones are added to the cache.
                        If Not BookmarkCacheExist(oRow.Item("id")) Then
                            oBookMark = New clsBookmark(moRest, mo3Dx, oRow)
                            BookmarkCacheAdd(oBookMark)
                        Else
                            oBookMark = BookmarkCacheGet(oRow.Item("id"))
                        End If
                        lstbookms.Add(oBookMark)
                    Next
                    Return lstbookms
                Else
                    ' A failed request or non-OK status gives an empty list rather than an
                    ' exception.
                    Return New List(Of clsBookmark)
                End If
            End If

        Catch ex As System.Exception
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Creates a bookmark
    ''' </summary>
    ''' <param name="Title">The title</param>
    ''' <param name="Description">The description</param>
    ''' <returns>clsBookmark if success else null</returns>
    Public Function CreateBookmark(ByVal Title As String, ByVal Description As String) As clsBookmark
        Dim sJSON As String
        Try
            'if not logged in login
            If Not mo3Dx.IsLoggedIn Then
                Throw New System.Exception("3D Passport Login required first")
            End If
            'Check if user is Logged in
            If mo3Dx.Login3DSpace(False) Then
                'Fill Session Header info
                Dim sHeaders As New List(Of clsHeader)
                Dim oHeader As New clsHeader("SecurityContext", mo3Dx.SecurityContext)
                sHeaders.Add(oHeader)
                ' Only the POST calls add the CSRF token header; the GET calls send the security
                ' context alone.
                oHeader = New clsHeader("ENO_CSRF_TOKEN", mo3Dx.Ticket_3DSpace)
                sHeaders.Add(oHeader)
                Dim sAtts As New clsJSON("")
                Dim sParent As String = sAtts.AddObject("attributes", "", Nothing)
                sAtts.AddAttribute("title", Title, sParent)
                sAtts.AddAttribute("description", Description, sParent)

                Dim sPayLoad As String = "{""items"": [" & sAtts.GetJSONString("") & "]}"

                Dim oRequest As New clsWebRequest.stRequestOptions
                oRequest.URL = mo3Dx.URL3DSpace & "/resources/v1/modeler/dsbks/dsbks:Bookmark?$mask=dsbks:BksMask.Details"
                oRequest.Method = clsWebRequest.eMethod.POST
                oRequest.PayLoad = sPayLoad

                If moRest.Request(oRequest, sJSON, sHeaders) AndAlso moRest.HTTPCode = HttpStatusCode.OK Then

                    'Read the created bookmark
                    sAtts = New clsJSON(sJSON)
                    Dim oTable As DataTable = sAtts.GetValue("member", "")
                    ' Rows.Count is used as a Boolean, so zero rows returns Nothing. The created
                    ' bookmark is not added to the cache.
                    If oTable IsNot Nothing AndAlso oTable.Rows.Count Then
                        Return New clsBookmark(moRest, mo3Dx, oTable.Rows(0))
                    Else
                        Return Nothing
                    End If
                Else
                    ' Any failed request or non-OK status throws, with the response body as the
                    ' message.
                    Throw New System.Exception(sJSON)
                End If
            End If

        Catch ex As System.Exception
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Get a Bookmark from the 3D passport
    ''' </summary>
    ''' <param name="sID">The Bookmark ID</param>
    ''' <returns>The bookmark instance</returns>
    Public Function GetBookmark(ByVal sID As String) As clsBookmark

        Dim sJSON As String

        Try

            'if not logged in login
            If Not mo3Dx.IsLoggedIn Then
                Throw New System.Exception("3D Passport Login required first")
            End If


            'Check if user is Logged in
            If mo3Dx.Login3DSpace(False) Then
                'First look in the Cache
                If BookmarkCacheExist(sID) Then
                    ' The cache is only consulted after the login checks, so even a cached
                    ' bookmark needs a live 3DSpace session.
                    Return BookmarkCacheGet(sID)
                End If

                'Fill Session Header info
                Dim sHeaders As New List(Of clsHeader)
                Dim oHeader As New clsHeader("SecurityContext", mo3Dx.SecurityContext)
                sHeaders.Add(oHeader)

                Dim oRequest As New clsWebRequest.stRequestOptions
                oRequest.URL = mo3Dx.URL3DSpace & "/resources/v1/modeler/dsbks/dsbks:Bookmark/" & sID & "?$mask=dsbks:BksMask.Details"

                oRequest.Method = clsWebRequest.eMethod.GET

                ' A failed request returns Nothing here instead of throwing, unlike
                ' CreateBookmark.
                If moRest.Request(oRequest, sJSON, sHeaders) AndAlso moRest.HTTPCode = HttpStatusCode.OK Then
                    'Read the bookmark
                    Dim oJSON As New clsJSON(sJSON)
                    Dim oTable As DataTable = oJSON.GetValue("member", "")

                    ' The id from the response is checked against the cache again, so an instance
                    ' already cached under the server's id is returned. A new instance is not
                    ' cached here; BookmarkCacheAdd(sID) does that.
                    If BookmarkCacheExist(oTable.Rows(0).Item("id").ToString) Then
                        Return BookmarkCacheGet(oTable.Rows(0).Item("id").ToString)
                    Else
                        Return New clsBookmark(moRest, mo3Dx, oTable.Rows(0))

                    End If

                Else
                    Return Nothing
                End If

            Else
                Return Nothing
            End If

        Catch ex As System.Exception
            Throw
        End Try



    End Function


End Class
