Public Class DatasourceList
  ''' <summary>
  ''' Shared by all callers; Initialize clears and refills it in place.
  ''' </summary>
  Public Shared List As New List(Of IDatasource)

#Region "Functions"

  ''' <summary> Inicialitza llista d'orígens de dades </summary>
  ''' <returns>True si tot ha anat bé</returns>
  Friend Shared Function Initialize() As Boolean

    ' Buidem llista
    List.Clear()

    ' Capçalera base de dades
    If ViewBoxSettings.Datasource Is Nothing Then Return False

    ' Obtenim llista d'orígens de dades
    Dim dt As DataTable = ViewBoxSettings.Datasource.Read("SELECT * FROM ViewBox_Datasources ORDER BY Name", True)
    ' The list was already cleared, so a failed read leaves it empty.
    If dt Is Nothing Then Return False

    ' Recorrem cada element
    For Each row As DataRow In dt.Rows
      ' Generem orígen de dades
      Dim instance As IDatasource = Nothing
      ' Rows whose Data does not convert are skipped, and Initialize still returns True.
      If XmlUtils.XmlToDatasource(row("Data"), instance) Then
        ' Assignem paràmetres
        instance.Guid = row("GUID")
        instance.Name = row("Name")
        instance.Description = row("Description")
        ' Afegim a llista
        List.Add(instance)
      End If
    Next

    Return True

  End Function

  ''' <summary>Obté un datasource a pertir del seu Guid</summary>
  ''' <param name="guidDatasource">Guid a cercar</param>
  ''' <returns>Datasource</returns>
  Public Shared Function GetDatasourceByGuid(ByVal guidDatasource As String) As IDatasource

    Dim result As IDatasource = Nothing

    If List IsNot Nothing Then

      ' The comparison ignores case, so lowering the argument does not change which item matches.
      Dim rows = From row As IDatasource In List
                 Where row.Guid.Equals(guidDatasource.ToLower, StringComparison.OrdinalIgnoreCase)

      ' Returns the first match, or Nothing when no item matches.
      If rows.Count > 0 Then
        result = rows(0)
      End If

    End If

    Return result

  End Function

  ''' <summary>Obté un datasource a pertir del seu Name</summary>
  ''' <param name="nameDatasource">Name a cercar</param>
  ''' <returns>Datasource</returns>
  Friend Shared Function GetDatasourceByName(ByVal nameDatasource As String) As IDatasource

    Dim result As IDatasource = Nothing

    If List IsNot Nothing Then

      Dim rows = From row As IDatasource In List
                 Where row.Name = nameDatasource

      ' Returns the first match, or Nothing when no item matches.
      If rows.Count > 0 Then
        result = rows(0)
      End If

    End If

    Return result

  End Function

  ''' <summary>Crea una nova font de dades</summary>
  ''' <returns>Nova font de dades</returns>
  Public Shared Function NewDatasource() As IDatasource

    ' Datasource
    Dim instance As New DatabaseSql
    With instance
      ' Produces a braced upper-case GUID, e.g. "{3F2504E0-4F89-11D3-9A0C-0305E82C3301}".
      .Guid = "{" & Guid.NewGuid.ToString.ToUpper & "}"
      .Name = "New"
      .Description = ""
      ' Predeterminant
      Dim dbDefault As DatabaseSql = ViewBoxSettings.Datasource
      ' Without default settings the connection fields are left unset.
      If dbDefault IsNot Nothing Then
        .Database = dbDefault.Database
        .Password = dbDefault.Password
        .Server = dbDefault.Server
        .User = dbDefault.User
        .WindowsAuthentication = dbDefault.WindowsAuthentication
      End If
    End With

    ' Retornem resultat
    Return instance

  End Function

  Public Shared Function NewDatasourceItem(ByVal datasource As IDatasource) As Datasource
    Return New Datasource With {.Instance = datasource}
  End Function

#End Region

#Region "Database"

  ''' <summary>Inserta o actualitza una font de dades en la base de dades</summary>
  ''' <param name="datasource">Font de dades</param>
  ''' <returns>True si tot ha anat bé</returns>
  Public Shared Function SaveToDb(ByVal datasource As IDatasource) As Boolean

    ' Generem XML
    Dim xml As String = XmlUtils.DatasourceToXml(datasource)
    ' Returns before the list or the table is touched.
    If String.IsNullOrEmpty(xml) Then
      MsgBox(My.Resources.Language.Msg_ErrorCreateDatasourceXml, MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
      Return False
    End If

    ' Afegim a la llista
    Dim idx As Integer = List.FindIndex(Function(t) t.Guid.Equals(datasource.Guid, StringComparison.OrdinalIgnoreCase))
    If idx < 0 Then List.Add(datasource) Else List(idx) = datasource

    ' Sql
    Dim sql As String
    ' The item is already in the list here, even if the statement below fails. The GUID alone
    ' decides between update and insert.
    If ExistsInDb(datasource) Then
      ' Modificació
      sql = "UPDATE ViewBox_Datasources" _
          & " SET Name='" & Global.ViewBox.Datasource.Apo2DblApo(datasource.Name) & "'" _
          & ", Description='" & Global.ViewBox.Datasource.Apo2DblApo(datasource.Description) & "'" _
          & ", Data='" & Global.ViewBox.Datasource.Apo2DblApo(xml) & "'" _
          & " WHERE GUID='" & Global.ViewBox.Datasource.Apo2DblApo(datasource.Guid) & "'"
    Else
      ' Inserció
      sql = "INSERT INTO ViewBox_Datasources (GUID, Name, Description, Data)" _
          & " VALUES ('" & Global.ViewBox.Datasource.Apo2DblApo(datasource.Guid) & "'" _
          & ",'" & Global.ViewBox.Datasource.Apo2DblApo(datasource.Name) & "'" _
          & ",'" & Global.ViewBox.Datasource.Apo2DblApo(datasource.Description) & "'" _
          & ",'" & Global.ViewBox.Datasource.Apo2DblApo(xml) & "')"
    End If

    ' Executem sql
    Return ViewBoxSettings.Datasource.Execute(sql, True) > 0

  End Function

  ''' <summary>Esborra una font de dades en la base de dades</summary>
  ''' <param name="datasource">Font de dades</param>
  ''' <returns>True si tot ha anat bé</returns>
  Public Shared Function DeleteFromDb(datasource As IDatasource) As Boolean

    ' Esborrem de la llista
    If Exists(datasource) Then List.RemoveAll(Function(t) t.Guid.Equals(datasource.Guid, StringComparison.OrdinalIgnoreCase))

    ' The item leaves the list first, whatever the database result.
    If ExistsInDb(datasource) Then
      ' Sql
      Dim sql As String = "DELETE FROM ViewBox_Datasources" _
                        & " WHERE GUID='" & Global.ViewBox.Datasource.Apo2DblApo(datasource.Guid) & "'"

      ' Executem sql
      Return ViewBoxSettings.Datasource.Execute(sql, True) > 0
    Else
      ' A GUID absent from the table counts as a successful delete.
      Return True
    End If

  End Function

  ''' <summary>Comprova si existeix la font de dades en la base de dades</summary>
  ''' <param name="datasource">Font de dades</param>
  ''' <returns>True si existeix, false si no</returns>
  Private Shared Function ExistsInDb(ByVal datasource As IDatasource) As Boolean
    Return ViewBoxSettings.Datasource.Count("ViewBox_Datasources", "WHERE GUID='" & Global.ViewBox.Datasource.Apo2DblApo(datasource.Guid) & "'") > 0
  End Function

#End Region

#Region "Memory"

  ''' <summary>Comprova si existeix un datasource</summary>
  ''' <param name="datasource">Datasource</param>
  ''' <returns>True si ja existeix</returns>
  Public Shared Function Exists(ByVal datasource As IDatasource) As Boolean
    ' Filtrem per Guid
    Dim rows = From row As IDatasource In List
               Where row.Guid.Equals(datasource.Guid, StringComparison.OrdinalIgnoreCase)
    ' Matches by GUID ignoring case, not by reference, so a different object with the same GUID
    ' counts as existing.
    Return rows.Count > 0
  End Function

#End Region

End Class
