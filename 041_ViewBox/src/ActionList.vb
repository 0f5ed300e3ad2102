''' <summary>
''' Holds every Action in a shared in-memory list, filled from the ViewBox_Actions table by
''' Initialize, and keeps that list and the table in step. Each row's XML is parsed into an Action,
''' then its GUID, Name and Description columns overwrite the parsed values. SaveToDb and
''' DeleteFromDb update the list first and then the table, matching entries by guid without regard
''' to case. Lookups return the first match in list order and Nothing when none matches. The shared
''' ActionsSettings instance is loaded at the end of Initialize, so code reading it beforehand sees
''' its defaults.
''' </summary>
Public Class ActionList

    Public Shared List As List(Of Action) = New List(Of Action)

    Private Shared _ActionsSettings As New ActionsSettings()

    ''' <summary>
    ''' Returns False and leaves the list empty when there is no datasource or the read fails; rows
    ''' whose XML cannot be parsed are skipped without an error.
    ''' </summary>
    Friend Shared Function Initialize() As Boolean

        'Liste löschen
        List.Clear()

        'keine Verbindung zu einer Datenquelle
        If ViewBoxSettings.Datasource Is Nothing Then Return False

        'read datatable from datasource
        Dim tblActions As DataTable = ViewBoxSettings.Datasource.Read("SELECT * FROM ViewBox_Actions ORDER BY Name", True)
        If tblActions Is Nothing Then Return False

        For Each row As DataRow In tblActions.Rows

            'Import xml
            Dim act As Action = Nothing
            Dim DataImported = False
            If XmlUtils.XmlToAction(CStr(row("Data")), act, DataImported) Then
                act.Guid = CStr(row("GUID"))
                act.Name = CStr(row("Name"))
                act.Description = CStr(row("Description"))
                List.Add(act)

                'wenn die xml importiert werden musste, dann erst in die datenbank schreiben
                If DataImported Then
                    ' DataImported marks XML that had to be converted; writing it back at once
                    ' stores the converted form, and SaveToDb finds this same object by guid, so
                    ' no duplicate is added.
                    SaveToDb(act)
                End If

            End If

        Next

        ActionsSettings.Initialize()
        Return True

    End Function

    Public Shared Function NewAction() As Action

        Dim action As New Action

        With action
            ' Example form: {3F2504E0-4F89-11D3-9A0C-0305E82C3301}. The new action is not added to
            ' the list until SaveToDb is called.
            .Guid = "{" & System.Guid.NewGuid.ToString.ToUpper & "}"
            .Name = "New"
            .Description = ""
        End With

        Return action

    End Function

    Public Shared Function GetActionByGuid(guidAction As String) As Action

        Dim action As Action = Nothing

        If List IsNot Nothing Then
            Dim qry = List.Where(Function(t As Action) t.Guid.Equals(guidAction, StringComparison.OrdinalIgnoreCase))
            If qry.Count > 0 Then
                action = qry(0)
            End If
        End If

        Return action

    End Function

    Public Shared Function GetSpecialAction(e As SpecialActionEnum) As Action

        Dim action As Action = Nothing

        Select Case e

            Case SpecialActionEnum.ConnectionAddAction

                If List IsNot Nothing Then
                    ' Special actions are found by Tag without regard to case; any other enum
                    ' value returns Nothing.
                    Dim qry = List.Where(Function(t As Action) t.Tag.Equals("ConnectionAdd", StringComparison.OrdinalIgnoreCase))
                    If qry.Count > 0 Then
                        action = qry(0)
                    End If
                End If

            Case SpecialActionEnum.ConnectionRemoveAction

                If List IsNot Nothing Then
                    Dim qry = List.Where(Function(t As Action) t.Tag.Equals("ConnectionRemove", StringComparison.OrdinalIgnoreCase))
                    If qry.Count > 0 Then
                        action = qry(0)
                    End If
                End If

            Case SpecialActionEnum.ConnectedShowAction

                If List IsNot Nothing Then
                    Dim qry = List.Where(Function(t As Action) t.Tag.Equals("ConnectedShow", StringComparison.OrdinalIgnoreCase))
                    If qry.Count > 0 Then
                        action = qry(0)
                    End If
                End If

        End Select

        Return action

    End Function

    Friend Shared Function GetActionByName(nameDatasource As String) As Action

        Dim action As Action = Nothing

        'Action über Namen holen
        If List IsNot Nothing Then
            ' Matches names with the = operator, unlike the guid lookups, which ignore case
            ' explicitly.
            Dim qry = List.Where(Function(t As Action) t.Name = nameDatasource)
            If qry.Count > 0 Then
                action = qry(0)
            End If
        End If

        Return action

    End Function

    Public Shared Function SaveToDb(action As Action) As Boolean

        Dim action_xml As String = XmlUtils.ActionToXml(action)
        If String.IsNullOrEmpty(action_xml) Then
            MsgBox(My.Resources.Language.Msg_ErrorCreateActionXml, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
            Return False
        End If

        'zur Actionliste dazugeben
        Dim idx As Integer = List.FindIndex(Function(t) t.Guid.Equals(action.Guid, StringComparison.OrdinalIgnoreCase))
        If idx < 0 Then List.Add(action) Else List(idx) = action

        'SQL Befehl erstellen
        Dim sql As String
        ' An existing guid gets an UPDATE and a new one an INSERT; the result is True only when
        ' the datasource reports at least one affected row.
        If ExistsInDb(action) Then
            sql = "UPDATE ViewBox_Actions SET " &
        "Name='" & Datasource.Apo2DblApo(action.Name) & "', " &
        "Description='" & Datasource.Apo2DblApo(action.Description) & "', " &
        "Data='" & Datasource.Apo2DblApo(action_xml) & "' " &
        "WHERE GUID='" & Datasource.Apo2DblApo(action.Guid) & "'"
        Else
            sql = "INSERT INTO ViewBox_Actions" &
                   " (GUID, Name, Description, Data) " &
                   "VALUES (" &
                   "'" & Datasource.Apo2DblApo(action.Guid) & "'," &
                   "'" & Datasource.Apo2DblApo(action.Name) & "'," &
                   "'" & Datasource.Apo2DblApo(action.Description) & "'," &
                   "'" & Datasource.Apo2DblApo(action_xml) & "')"
        End If

        'in Datenbank schreiben
        Return ViewBoxSettings.Datasource.Execute(sql, True) > 0

    End Function

    Public Shared Function DeleteFromDb(action As Action) As Boolean

        'aus Liste entfernen
        If Exists(action) Then
            List.RemoveAll(Function(t) t.Guid.Equals(action.Guid, StringComparison.OrdinalIgnoreCase))
        End If

        ' An action that was never stored counts as deleted successfully.
        If ExistsInDb(action) Then

            'DELETE Command erzeugen
            Dim sql As String = "DELETE FROM ViewBox_Actions WHERE GUID='" & Datasource.Apo2DblApo(action.Guid) & "'"

            'Aus Datenbank löschen
            Return ViewBoxSettings.Datasource.Execute(sql, True) > 0

        End If

        'nicht in Datenbank gewesen
        Return True

    End Function

    Private Shared Function ExistsInDb(action As Action) As Boolean
        Return ViewBoxSettings.Datasource.Count("ViewBox_Actions", "WHERE GUID='" & Datasource.Apo2DblApo(action.Guid) & "'") > 0
    End Function

    Public Shared Function Exists(action As Action) As Boolean
        Return List.
                Where(Function(t As Action) t.Guid.Equals(action.Guid, StringComparison.OrdinalIgnoreCase)).
                Count > 0
    End Function

    Public Shared ReadOnly Property ActionsSettings() As ActionsSettings
        Get
            Return _ActionsSettings
        End Get
    End Property

End Class
