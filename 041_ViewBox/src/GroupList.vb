''' <summary>
''' Keeps a shared in-memory list of Group objects that mirrors the ViewBox_Groups table, and writes
''' each change to both the list and the table. Initialize must run before the lookups, since they
''' search only the list. Initialize empties the list, reads the rows in Name order, builds each
''' group from the XML in the Data column, and then sets GUID, Name and Description from their own
''' columns. SaveToDb and DeleteFromDb change the list before they run SQL, so the list keeps the
''' change even when the database write fails.
''' </summary>
Public Class GroupList

  Private Const CTable As String = "ViewBox_Groups"
  Public Shared List As New List(Of Group)

  Friend Shared Function Initialize() As Boolean

    ' Clearing first means a missing datasource or a failed read leaves an empty list, not the
    ' groups from an earlier load.
    List.Clear()
    If ViewBoxSettings.Datasource Is Nothing Then
      Return False
    End If

    Dim dataTbl As DataTable = ViewBoxSettings.Datasource.Read("SELECT * FROM ViewBox_Groups ORDER BY Name", True)

    If dataTbl Is Nothing Then
      Return False
    End If

    For Each dataRow As DataRow In dataTbl.Rows
      Dim group As Group = Nothing
      ' A row whose XML does not convert is skipped without notice, and the method still returns
      ' True.
      If XmlUtils.XmlToGroup(dataRow("Data"), group) Then
        group.Guid = dataRow("GUID")
        group.Name = dataRow("Name")
        group.Description = dataRow("Description")
        List.Add(group)
      End If
    Next

    Return True

  End Function

  Public Shared Function GetGroupByGuid(guidGroup As String) As Group

    ' GUIDs match regardless of case, so "{AB12-...}" and "{ab12-...}" find the same group.
    Return If(List Is Nothing, Nothing, List.Where(Function(t) t.Guid.Equals(guidGroup.ToLower, StringComparison.OrdinalIgnoreCase)).FirstOrDefault())

  End Function

  Public Shared Function GetGroupByName(nameGroup As String) As Group

    ' VB's = operator is used here, so case handling follows the project's Option Compare setting;
    ' the first match in Name order wins.
    Return If(List Is Nothing, Nothing, List.Where(Function(t) (t.Name = nameGroup)).FirstOrDefault())

  End Function

  Public Shared Function NewGroup() As Group

    Dim grp As New Group
    With grp
      ' Gives a braced, upper-case GUID string such as "{XXXXXXXX-XXXX-XXXX-XXXX-XXXXXXXXXXXX}".
      .Guid = "{" & Guid.NewGuid.ToString.ToUpper & "}"
      .Name = "New"
      .Description = ""
    End With

    Return grp

  End Function


  Public Shared Function SaveToDb(grp As Group) As Boolean

    Dim groupXml As String = XmlUtils.GroupToXml(grp)
    If String.IsNullOrEmpty(groupXml) Then
      MsgBox(My.Resources.Language.Msg_ErrorCreateIconXml, MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
      Return False
    End If


    ' This replaces the cached entry with the same GUID, so saving a group twice does not add it
    ' twice.
    Dim idx As Integer = List.FindIndex(Function(t) t.Guid.Equals(grp.Guid, StringComparison.OrdinalIgnoreCase))
    If idx < 0 Then List.Add(grp) Else List(idx) = grp

    Dim sql As String
    ' The database is checked, not the list, because the list now always contains the group.
    If ExistsInDb(grp) Then
      sql = "UPDATE ViewBox_Groups SET Name='" & Datasource.Apo2DblApo(grp.Name) & "', Description='" & Datasource.Apo2DblApo(grp.Description) & "', Data='" & Datasource.Apo2DblApo(groupXml) & "' WHERE GUID='" & Datasource.Apo2DblApo(grp.Guid) & "'"
    Else
      sql = "INSERT INTO ViewBox_Groups (GUID, Name, Description, Data) VALUES ('" & Datasource.Apo2DblApo(grp.Guid) & "','" & Datasource.Apo2DblApo(grp.Name) & "','" & Datasource.Apo2DblApo(grp.Description) & "','" & Datasource.Apo2DblApo(groupXml) & "')"
    End If
    ' This is true only when Execute reports at least one affected row.
    Return ViewBoxSettings.Datasource.Execute(sql, True) > 0

  End Function

  Public Shared Function DeleteFromDb(grp As Group) As Boolean

    If Exists(grp) Then
      List.RemoveAll(Function(t) t.Guid.Equals(grp.Guid, StringComparison.OrdinalIgnoreCase))
    End If

    If ExistsInDb(grp) Then
      Dim sql As String = "DELETE FROM ViewBox_Groups WHERE GUID='" & Datasource.Apo2DblApo(grp.Guid) & "'"
      Return ViewBoxSettings.Datasource.Execute(sql, True) > 0
    End If

    ' If the row is not in the database, the delete counts as a success.
    Return True

  End Function

  Private Shared Function ExistsInDb(grp As Group) As Boolean

    Return ViewBoxSettings.Datasource.Count(CTable, "WHERE GUID='" & Datasource.Apo2DblApo(grp.Guid) & "'") > 0

  End Function

  Public Shared Function Exists(grp As Group) As Boolean

    Return (List.Where(Function(t) t.Guid.Equals(grp.Guid, StringComparison.OrdinalIgnoreCase)).Count > 0)

  End Function

End Class
