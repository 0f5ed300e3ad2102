' User is an IViewBox record with a GUID, a name, a description and a list of groups, and UserList
' keeps a shared in-memory cache of users backed by the ViewBox_Users table. UserList follows the
' same steps as GroupList: Initialize clears the list and loads rows from the table, the lookups
' search only the list, and SaveToDb and DeleteFromDb change the list first and then the table.
' The name lookup here ignores case.
Imports System.ComponentModel

Public Class User
    Implements IViewBox

  ''' <summary>
  ''' Each User gets its own empty list, and nothing in this file fills it.
  ''' </summary>
  Private _groups As New List(Of Group)

  Public Property Guid As String Implements IViewBox.Guid
  Public Property Description As String Implements IViewBox.Description
  Public Property Name As String Implements IViewBox.Name

  ''' <summary>
  ''' Browsable(False) hides Groups from property grids.
  ''' </summary>
  <Browsable(False)>
  <IgnoreSaveAttribute()>
  Public ReadOnly Property Groups As List(Of Group)
    Get
      Return _groups
    End Get
  End Property

  ''' <summary>
  ''' Starting with empty strings lets the GUID and name comparisons call Equals without a null
  ''' check.
  ''' </summary>
  Sub New()
    Me.Guid = ""
    Me.Description = ""
    Me.Name = ""
  End Sub

  Public Function Clone() As IViewBox Implements IViewBox.Clone
      ' MemberwiseClone makes a shallow copy, so the clone and the original share the same _groups
      ' list, and adding a group to one shows in both.
      Return Me.MemberwiseClone()
  End Function

End Class

Public Class UserList

  Private Const CTable As String = "ViewBox_Users"
  Public Shared List As New List(Of User)

  Friend Shared Function Initialize() As Boolean

    ' Clearing first means a failed load leaves no stale users in the list.
    List.Clear()
    If ViewBoxSettings.Datasource Is Nothing Then
      Return False
    End If

    Dim dataTbl As DataTable = ViewBoxSettings.Datasource.Read("SELECT * FROM ViewBox_Users ORDER BY Name", True)
    If dataTbl Is Nothing Then
      Return False
    End If

    For Each dataRow As DataRow In dataTbl.Rows
      Dim user As User = Nothing
      ' The GUID, Name and Description columns override whatever the XML held for those three
      ' values; rows whose XML fails to convert are skipped.
      If XmlUtils.XmlToUser(dataRow("Data"), user) Then
        user.Guid = dataRow("GUID")
        user.Name = dataRow("Name")
        user.Description = dataRow("Description")
        List.Add(user)
      End If
    Next

    Return True

  End Function

  Public Shared Function GetUserByGuid(guidUser As String) As User

    Return If(List Is Nothing, Nothing, List.Where(Function(t) t.Guid.Equals(guidUser.ToLower, StringComparison.OrdinalIgnoreCase)).FirstOrDefault())

  End Function

  Public Shared Function GetUserByName(nameUser As String) As User

    ' Names match regardless of case, so "admin" finds "Admin", and the first user in Name order
    ' wins.
    Return If(List Is Nothing, Nothing, List.Where(Function(t) t.Name.Equals(nameUser, StringComparison.OrdinalIgnoreCase)).FirstOrDefault())

  End Function


  Public Shared Function NewUser() As User

    Dim usr As New User
    With usr
      .Guid = "{" & Guid.NewGuid.ToString.ToUpper & "}"
      .Name = "New"
      .Description = ""
    End With

    Return usr

  End Function


  Public Shared Function SaveToDb(usr As User) As Boolean

    Dim userXml As String = XmlUtils.UserToXml(usr)
    If String.IsNullOrEmpty(userXml) Then
      MsgBox(My.Resources.Language.Msg_ErrorCreateIconXml, MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
      Return False
    End If


    ' This updates the cached user with the same GUID in place, or appends the user when none is
    ' cached.
    Dim idx As Integer = List.FindIndex(Function(t) t.Guid.Equals(usr.Guid, StringComparison.OrdinalIgnoreCase))
    If idx < 0 Then List.Add(usr) Else List(idx) = usr

    Dim sql As String
    ' The database row decides between UPDATE and INSERT, because the list already holds the user
    ' at this point.
    If ExistsInDb(usr) Then
      sql = "UPDATE ViewBox_Users SET Name='" & Datasource.Apo2DblApo(usr.Name) & "', Description='" & Datasource.Apo2DblApo(usr.Description) & "', Data='" & Datasource.Apo2DblApo(userXml) & "' WHERE GUID='" & Datasource.Apo2DblApo(usr.Guid) & "'"
    Else
      sql = "INSERT INTO ViewBox_Users (GUID, Name, Description, Data) VALUES ('" & Datasource.Apo2DblApo(usr.Guid) & "','" & Datasource.Apo2DblApo(usr.Name) & "','" & Datasource.Apo2DblApo(usr.Description) & "','" & Datasource.Apo2DblApo(userXml) & "')"
    End If
    ' Success requires at least one affected row.
    Return ViewBoxSettings.Datasource.Execute(sql, True) > 0

  End Function

  Public Shared Function DeleteFromDb(usr As User) As Boolean

    ' The cached copy is removed even when the database delete that follows fails.
    If Exists(usr) Then
      List.RemoveAll(Function(t) t.Guid.Equals(usr.Guid, StringComparison.OrdinalIgnoreCase))
    End If

    If ExistsInDb(usr) Then
      Dim sql As String = "DELETE FROM ViewBox_Users WHERE GUID='" & Datasource.Apo2DblApo(usr.Guid) & "'"
      Return ViewBoxSettings.Datasource.Execute(sql, True) > 0
    End If

    ' A user with no database row counts as deleted.
    Return True

  End Function


  Private Shared Function ExistsInDb(usr As User) As Boolean

    ' The count uses CTable, while the other statements spell the table name out.
    Return ViewBoxSettings.Datasource.Count(CTable, "WHERE GUID='" & Datasource.Apo2DblApo(usr.Guid) & "'") > 0

  End Function

  Public Shared Function Exists(usr As User) As Boolean

    ' This checks only the in-memory list, not the table.
    Return (List.Where(Function(t) t.Guid.Equals(usr.Guid, StringComparison.OrdinalIgnoreCase)).Count > 0)

  End Function

End Class
