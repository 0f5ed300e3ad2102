' Wraps one bookmark from the 3DSpace bookmark REST service, filled from a DataRow of a parsed
' JSON response, and lets it create a child bookmark and list its children. Every server call
' first requires the shared web app to be logged in, then calls Login3DSpace(False) and sends a
' SecurityContext header through the shared web client; the POST also adds the ENO_CSRF_TOKEN
' header. Children are cached in a list that the Bookmarks property fills on first access and
' Refresh clears. Each child is resolved through the web app's BookmarkMgr, so an instance already
' in that manager's cache is reused.
Imports System.Net
Imports System.Runtime.Remoting.Messaging

''' <summary>
''' The bookmark class
''' </summary>
Public Class clsBookmark

    Private moRest As clsWebRequest
    Private mo3Dx As cls3DxWebApp
    ''' <summary>
    ''' Cached child bookmarks; Nothing means not yet read or cleared by Refresh, while an empty
    ''' list means the server reported no children.
    ''' </summary>
    Private mlstChildBookmarks As List(Of clsBookmark)
    Private mfChildsRead As Boolean = False
    ''' <summary>
    ''' Initializes a new instance of the <see cref="clsBookmark"/> class.
    ''' </summary>
    ''' <param name="oRest">The web client</param>
    ''' <param name="o3Dx">The web app</param>
    ''' <param name="oData">The datarow</param>
    Public Sub New(oRest as clsWebRequest, o3Dx as cls3DxWebApp, ByVal oData As Datarow)
      
        mo3Dx = o3Dx
        moRest = oRest
        ' Each column is read by name, so a row lacking id, name, title, description or
        ' collabspace makes the constructor throw.
        _ID = oData("id")
        _Name = oData("name")
        _Title = oData("title")
        _Description = oData("description")
        _CollabSpace = oData("collabspace")

        Dim dDatum As Date = Nothing
        ' A missing or unparsable created or modified value is swallowed and leaves that date at
        ' the default DateTime.MinValue.
        Try
            If Date.TryParse(oData("created"), dDatum) Then
                _Created = dDatum
            End If
        Catch ex As System.Exception
            'Dummy
        End Try
        Try
            If Date.TryParse(oData("modified"), dDatum) Then
                _LastModified = dDatum
            End If
        Catch ex As System.Exception
            'Dummy
        End Try

    End Sub

    Private _ID As String
    Public ReadOnly Property ID As String
        Get
            Return _ID
        End Get
    End Property

    Private _Name As String
    Public ReadOnly Property Name As String
        Get
            Return _Name
        End Get
    End Property

    Private _Owner As String
    Public ReadOnly Property Owner As String
        Get
            Return _Owner
        End Get
    End Property


    Private _Title As String
    Public ReadOnly Property Title As String
        Get
            Return _Title
        End Get
    End Property
    Private _Description As String
    Public ReadOnly Property Description As String
        Get
            Return _Description
        End Get
    End Property

    Private _CollabSpace As String
    Public ReadOnly Property CollabSpace As String
        Get
            Return _CollabSpace
        End Get
    End Property

    Private _Created As DateTime
    Public ReadOnly Property Created As DateTime
        Get
            Return _Created
        End Get
    End Property

    Private _LastModified As DateTime
    Public ReadOnly Property LastModified As DateTime
        Get
            Return _LastModified
        End Get
    End Property

    ''' <summary>
    ''' Creates a child bookmark
    ''' </summary>
    ''' <param name="Title">The title</param>
    ''' <param name="Description">The description</param>
    ''' <returns>clsBookmark if success else null</returns>
    Public Function CreateBookmark(ByVal Title As String, ByVal Description As String) As clsBookmark
        Dim sJSON As String
        ' When Login3DSpace(False) returns False nothing is sent and the function returns Nothing.
        Try
            'if not logged in login
            If Not mo3Dx.IsLoggedIn Then
                ' No login is attempted here; the caller must have logged in to 3D Passport first.
                Throw New System.Exception("3D Passport Login required first")
            End If
            'Check if user is Logged in
            If mo3Dx.Login3DSpace(False) Then
                'Fill Session Header info
                Dim sHeaders As New List(Of clsHeader)
                Dim oHeader As New clsHeader("SecurityContext", mo3Dx.SecurityContext)
                sHeaders.Add(oHeader)
                oHeader = New clsHeader("ENO_CSRF_TOKEN", mo3Dx.Ticket_3DSpace)
                sHeaders.Add(oHeader)
                ' Builds an attributes object with title and description that becomes the single
                ' entry of items, while parentId set to this bookmark's ID places the new bookmark
                ' under this one.
                Dim sAtts As New clsJSON("")
                Dim sParent As String = sAtts.AddObject("attributes", "", Nothing)
                sAtts.AddAttribute("title", Title, sParent)
                sAtts.AddAttribute("description", Description, sParent)

                'Beta Version
                Dim sPayLoad As String = "{""parentId"": """ & ID & """, ""items"": [" & sAtts.GetJSONString("") & "]}"


                Dim oRequest As New clsWebRequest.stRequestOptions
                oRequest.URL = mo3Dx.URL3DSpace & "/resources/v1/modeler/dsbks/dsbks:Bookmark?$mask=dsbks:BksMask.Details"
                oRequest.Method = clsWebRequest.eMethod.POST
                oRequest.PayLoad = sPayLoad

                ' Success needs both a completed request and HTTP 200; anything else throws with
                ' the response body as the message.
                If moRest.Request(oRequest, sJSON, sHeaders) AndAlso moRest.HTTPCode = HttpStatusCode.OK Then

                    'Read the created bookmark
                    sAtts = New clsJSON(sJSON)
                    Dim oTable As DataTable = sAtts.GetValue("member", "")
                    ' Rows.Count is used as a Boolean, so any nonzero count takes the first member
                    ' row; the new bookmark is not added to the cached child list, so call Refresh
                    ' before reading Bookmarks again.
                    If oTable IsNot Nothing AndAlso oTable.Rows.Count Then
                        Return New clsBookmark(moRest, mo3Dx, oTable.Rows(0))
                    Else
                        Return Nothing
                    End If
                Else
                    Throw New System.Exception(sJSON)
                End If
            End If

        Catch ex As System.Exception
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Refresh the child cache
    ''' </summary>
    Public Sub Refresh()
        Try
            ' Only drops the cached list; the next Bookmarks access reloads it from the server.
            mlstChildBookmarks = Nothing
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Gets the child bookmark
    ''' </summary>
    ''' <returns>A list of child bookmarks</returns>
    Public ReadOnly Property Bookmarks As List(Of clsBookmark)
        Get
            ' Lazy load: the first access, or the first after Refresh, calls the server, and any
            ' exception from the read reaches the caller.
            If mlstChildBookmarks Is Nothing Then
                ReadBookmarks(False)
            End If
            ' Can still be Nothing when Login3DSpace(False) returned False, since ReadBookmarks
            ' then sends nothing.
            Return mlstChildBookmarks
        End Get
    End Property


    ''' <summary>
    ''' Reads the child bookmark
    ''' </summary>
    ''' <param name="fForceRefresh">if true always refresh from server</param>
    Public Sub ReadBookmarks(Optional fForceRefresh As Boolean = False)

        Dim sJSON As String

        Try
            ' Without fForceRefresh an already filled list is kept and no request is made.
            If mlstChildBookmarks Is Nothing Or fForceRefresh Then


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

                    Dim oRequest As New clsWebRequest.stRequestOptions
                    ' Uses the Bookmarks mask rather than Details, and the code below reads the
                    ' child list from the bookmarks column of the first member row.
                    oRequest.URL = mo3Dx.URL3DSpace & "/resources/v1/modeler/dsbks/dsbks:Bookmark/" & ID & "?$mask=dsbks:BksMask.Bookmarks"

                    oRequest.Method = clsWebRequest.eMethod.GET

                    If moRest.Request(oRequest, sJSON, sHeaders) AndAlso moRest.HTTPCode = HttpStatusCode.OK Then
                        Dim lstBookmarks As New List(Of clsBookmark)
                        Dim oJson As New clsJSON(sJSON)
                        Dim oTable As DataTable = oJson.GetValue("member", "")
                        ' An empty member table makes Rows(0) throw, and that exception is passed
                        ' to the caller.
                        Dim oRow As Datarow = oTable.Rows(0)

                        ' The bookmarks column holds nested JSON text, so it is parsed again to
                        ' reach totalItems and the child members.
                        Dim oBookmarksJSON As New clsJSON(oRow("bookmarks"))
                        ' totalItems is compared as text, so any value other than "0" is treated
                        ' as having children.
                        If Not oBookmarksJSON.GetValue("totalItems", "") = "0" Then
                            'we have children
                            Dim lstChildrens As New List(Of clsBookmark)
                            Dim oChilds As DataTable = oBookmarksJSON.GetValue("member", "")
                            For Each oDataRow As DataRow In oChilds.Rows
                                ' Each child row's first column is parsed as JSON once more, and
                                ' only its identifier is used.
                                Dim oChildJSON As New clsJSON(oDataRow.Item(0))
                                Dim sBookmakID As String = oChildJSON.GetValue("identifier", "")
                                ' The manager returns its cached instance when it holds this ID,
                                ' otherwise it fetches details from the server and returns Nothing
                                ' on a failed fetch, which is still added to the list.
                                Dim oBookmark As clsBookmark = mo3Dx.BookmarkMgr.GetBookmark(sBookmakID)
                                lstChildrens.Add(oBookmark)
                            Next
                            ' The list is assigned only after every child resolves, so an
                            ' exception midway leaves the previous cache untouched.
                            mlstChildBookmarks = lstChildrens
                        Else
                            ' An empty list, unlike Nothing, stops Bookmarks from asking the
                            ' server again.
                            mlstChildBookmarks = New List(Of clsBookmark)
                        End If

                    Else
                        ' A failed read is raised to the caller and nothing is cached, so the
                        ' Bookmarks property tries again on its next access.
                        Throw New System.Exception(sJSON)
                    End If

                End If
            End If
        Catch ex As System.Exception
            Throw
        End Try
    End Sub
End Class
