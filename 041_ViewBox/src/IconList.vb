' Keeps a shared in-memory list of icons in step with the ViewBox_Icons table. Initialize rebuilds
' the list from the database, converting each row's Data column from XML and copying the row's
' GUID, name and description onto the icon. Lookups search only the list. SaveToDb and
' DeleteFromDb change the list first, then write or delete the matching row, keyed on the GUID.
Imports System.Drawing
Imports System.Windows.Forms
Imports Svg

''' <summary>
''' Static class to manage Icon Collection
''' </summary>
Public Class IconList

    ''' <summary>
    ''' Table name used by ExistsInDb; the other statements spell the name out.
    ''' </summary>
    Private Const CTable As String = "ViewBox_Icons"

    Public Shared List As New List(Of Icon)

    Friend Shared Function Initialize() As Boolean
        ' The list is cleared first, so a False return leaves it empty; rows whose XML does not
        ' convert are skipped.
        List.Clear()

        If ViewBoxSettings.Datasource Is Nothing Then Return False

        Dim recordset As DataTable = ViewBoxSettings.Datasource.Read("SELECT * FROM ViewBox_Icons ORDER BY Name", True)
        If recordset Is Nothing Then Return False
        Dim icon As Icon
        For Each row As DataRow In recordset.Rows
            icon = Nothing
            If XmlUtils.XmlToIcon(row("Data"), icon) Then
                icon.Guid = row("GUID")
                icon.Name = row("Name")
                icon.Description = row("Description")
                List.Add(icon)
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Search for an icon in the list by GUID
    ''' </summary>
    Public Shared Function GetIconByGuid(guidIcon As String) As Icon
        Dim icon As Icon = Nothing
        If List IsNot Nothing Then
            ' GUIDs are compared ignoring case, so lowering the argument does not change the
            ' result; the first match or Nothing is returned.
            icon = List.Where(Function(t) t.Guid.Equals(guidIcon.ToLower, StringComparison.OrdinalIgnoreCase)).FirstOrDefault
        End If
        Return icon
    End Function


    ''' <summary>
    ''' Search for an icon in the list by Identification
    ''' </summary>
    Public Shared Function GetIconByIdentification(identificationIcon As String) As Icon
        Dim icon As Icon = Nothing
        If List IsNot Nothing Then
            icon = List.Where(Function(t) t.Identification.Equals(identificationIcon.ToLower, StringComparison.OrdinalIgnoreCase)).FirstOrDefault
        End If
        Return icon
    End Function

    ''' <summary>
    ''' Search for an icon in the list by name
    ''' </summary>
    Public Shared Function GetIconByName(nameIcon As String) As Icon
        Dim icon As Icon = Nothing
        If List IsNot Nothing Then
            ' Names must match exactly and with case, unlike the GUID and Identification lookups.
            icon = List.Where(Function(t) t.Name = nameIcon).FirstOrDefault
        End If
        Return icon
    End Function

    ''' <summary>
    ''' Create a new icon
    ''' </summary>
    Public Shared Function NewIcon() As Icon
        Dim icon As New Icon
        With icon
            ' The Guid is formatted as upper-case hyphenated text wrapped in braces.
            .Guid = "{" & Guid.NewGuid().ToString.ToUpper & "}"
            .Name = "New"
            .Description = ""
        End With
        Return icon
    End Function

    ''' <summary>
    ''' Save the Icon in Database and Memory
    ''' </summary>
    Public Shared Function SaveToDb(icon As Icon) As Boolean
        Dim sql As String
        Dim data As String = XmlUtils.IconToXml(icon)
        ' Serialization happens before the list is touched, so a failure here changes nothing.
        If String.IsNullOrEmpty(data) Then
            MsgBox(My.Resources.Language.Msg_ErrorCreateIconXml, MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
            Return False
        End If

        'List
        Dim idx As Integer = List.FindIndex(Function(t) t.Guid.Equals(icon.Guid, StringComparison.OrdinalIgnoreCase))
        ' An entry with the same GUID is replaced at its position; otherwise the icon is appended.
        If idx < 0 Then List.Add(icon) Else List(idx) = icon

        'Database
        If ExistsInDb(icon) Then
            sql = "UPDATE ViewBox_Icons SET Name='" & Datasource.Apo2DblApo(icon.Name) & "', Description='" & Datasource.Apo2DblApo(icon.Description) & "', Data='" & Datasource.Apo2DblApo(data) & "' WHERE GUID='" & Datasource.Apo2DblApo(icon.Guid) & "'"
        Else
            sql = "INSERT INTO ViewBox_Icons (GUID, Name, Description, Data) VALUES ('" & Datasource.Apo2DblApo(icon.Guid) & "','" & Datasource.Apo2DblApo(icon.Name) & "','" & Datasource.Apo2DblApo(icon.Description) & "','" & Datasource.Apo2DblApo(data) & "')"
        End If
        ' Success means at least one row was affected; the list has already changed even when this
        ' returns False.
        Return ViewBoxSettings.Datasource.Execute(sql, True) > 0
    End Function

    ''' <summary>
    ''' Delete Icon in Database and Memory
    ''' </summary>
    Public Shared Function DeleteFromDb(ico As Icon) As Boolean

        'List
        If Exists(ico) Then List.RemoveAll(Function(t) t.Guid.Equals(ico.Guid, StringComparison.OrdinalIgnoreCase))

        'Database
        If ExistsInDb(ico) Then
            Dim sql As String = "DELETE FROM ViewBox_Icons WHERE GUID='" & Datasource.Apo2DblApo(ico.Guid) & "'"
            Return ViewBoxSettings.Datasource.Execute(sql, True) > 0
        Else
            ' An icon with no database row counts as successfully deleted.
            Return True
        End If
    End Function

    ''' <summary>
    ''' Check if an icon exists in Database
    ''' </summary>
    Private Shared Function ExistsInDb(ico As Icon) As Boolean
        ' Counts the rows in CTable with this GUID.
        Return ViewBoxSettings.Datasource.Count(CTable, "WHERE GUID='" & Datasource.Apo2DblApo(ico.Guid) & "'") > 0
    End Function

    ''' <summary>
    ''' Check if an icon exists in the Memory List
    ''' </summary>
    Public Shared Function Exists(icon As Icon) As Boolean
        Return List.Where(Function(t) t.Guid.Equals(icon.Guid, StringComparison.OrdinalIgnoreCase)).Any
    End Function

End Class
