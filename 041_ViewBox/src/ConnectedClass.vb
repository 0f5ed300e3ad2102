' Holds the configuration of a link between two object classes and reads the link records and
' linked objects for it. The configuration covers which directions (parent, child, equal) are
' allowed, which one is active, the linked actions, the tables for reading and writing link
' records, and a column set. Data flows from link records in TableRead: GetList_SolrotiaGuid or
' GetList_Connected turn rows into DataConnection items, and a filter over the linked class's
' index field is built from their guids. GetFilteredData then reads the matching objects and joins
' them back to the items, adding the connection kind, the link guid and typed attribute columns.
' The Class property caches a cloned class on first access; Columns and RebuildColumnsStandard
' read that cache through the _class field, so Class must be read before them. Setting any Allow
' flag runs CheckAllowed, which keeps at least one direction allowed and moves ConnectionActive
' onto an allowed one.
Imports System.ComponentModel
Imports System.Globalization

''' <summary>
''' Verbindung zwischen 2 Objektklassen
''' </summary>
Public Class ConnectedClass

    ''' <summary>
    ''' Maximal unterstütze Anzahl bzw. Indexe der Attribute.
    ''' </summary>
    Public Const AttributeCount As Int32 = 10

    ''' <summary>
    ''' Cache filled by the Class getter. Columns and RebuildColumnsStandard read this field
    ''' directly rather than through Class.
    ''' </summary>
    Private _class As [Class]
    Private ReadOnly _actions As New List(Of ActionItem)
    ''' <summary>
    ''' Guid of the class in whose area the link lives. It is compared with GUID_1 of each link
    ''' record to decide which side of the record is the current object.
    ''' </summary>
    Private ReadOnly _classAreaGuid As String = ""
    Private ReadOnly _classAreaName As String = ""
    ''' <summary>
    ''' Guid of the linked class. It is used to look up Class, to build the link record query, and
    ''' is returned by Guid.
    ''' </summary>
    Private ReadOnly _linkAreaGuid As String = ""
    ''' <summary>
    ''' Declared WithEvents so that _columns_StandardChanged runs when the column set raises
    ''' StandardChanged.
    ''' </summary>
    Private WithEvents _columns As New Columns()
    ''' <summary>
    ''' Default for both TableRead and TableWrite, and the DefaultValue shown for them.
    ''' </summary>
    Private Const CConnectedTable As String = "ViewBox_Connected"

    ''' <summary>
    ''' Neue Verbindung
    ''' </summary>
    ''' <param name="name">Name der Verbindung</param>
    ''' <param name="classAreaGuid">Guid der Klasse in deren Area die Verbindung angelegt wird.</param>
    ''' <param name="classAreaName">Name der Klasse in deren Area die Verbindung angelegt wird.</param>
    ''' <param name="linkAreaGuid">Guid der Klasse die in der Area der Verbindung angezeigt wird</param>
    Public Sub New(ByVal classAreaGuid As String, ByVal classAreaName As String, ByVal linkAreaGuid As String, ByVal name As String)
        ' The constructor assigns the backing fields directly, so CheckAllowed is not run here.
        _classAreaGuid = classAreaGuid
        _classAreaName = classAreaName
        _linkAreaGuid = linkAreaGuid
        _name = name
        ' A class linked to itself allows all three directions and starts with Child active.
        ' Otherwise the field initializers apply: only Equal is allowed and Equal is active.
        If classAreaGuid = linkAreaGuid Then
            _allowParent = True
            _allowChild = True
            _allowEqual = True
            _connectionActive = ConnectionEnum.Child
        End If
    End Sub

    Private _name As String = ""
    ''' <summary>
    ''' Name der Verbindung
    ''' </summary>
    <Category("Global_Category_Appearance")>
    <DisplayName("ConnectedClass_Name_DisplayName")>
    <Description("ConnectedClass_Name_Description")>
    <DefaultValue("")>
    <Required>
    Public Property Name As String
        Get
            ' An empty name falls back to the linked class's name. Reading Name therefore triggers
            ' the Class lookup when no name was set.
            If String.IsNullOrEmpty(_name) AndAlso Me.Class IsNot Nothing Then
                Return Me.Class.Name
            Else
                Return _name
            End If
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    ''' <summary>
    ''' TableRead is the table queried by GetList_SolrotiaGuid and GetList_Connected. The Columns
    ''' getter also uses it to find the Attribute fields.
    ''' </summary>
    Private _TableRead As String = CConnectedTable
    ''' <summary>
    ''' Tabelle Lesend
    ''' </summary>
    <Category("Global_Category_Connected")>
    <DisplayName("ConnectedClass_TableRead_DisplayName")>
    <Description("ConnectedClass_TableRead_Description")>
    <DefaultValue(CConnectedTable)>
    <ListViews()>
    Public Property TableRead As String
        Get
            Return _TableRead
        End Get
        Set(ByVal value As String)
            _TableRead = value
        End Set
    End Property

    ''' <summary>
    ''' TableWrite is only used by GetEditorConnectedWrite, which also stores it on the returned
    ''' table.
    ''' </summary>
    Private _TableWrite As String = CConnectedTable
    ''' <summary>
    ''' Tabelle Schreibend
    ''' </summary>
    <Category("Global_Category_Connected")>
    <DisplayName("ConnectedClass_TableWrite_DisplayName")>
    <Description("ConnectedClass_TableWrite_Description")>
    <DefaultValue(CConnectedTable)>
    <ListViews()>
    Public Property TableWrite As String
        Get
            Return _TableWrite
        End Get
        Set(ByVal value As String)
            _TableWrite = value
        End Set
    End Property

    Private _allowParent As Boolean = False
    ''' <summary>
    ''' Neue Verbindungen sind als Parentverbindungen erlaubt
    ''' </summary>
    <Category("ConnectedClass_Category_Option")>
    <DisplayName("ConnectedClass_AllowParent_DisplayName")>
    <Description("ConnectedClass_AllowParent_Description")>
    Public Property AllowParent As Boolean
        Get
            Return _allowParent
        End Get
        Set(ByVal value As Boolean)
            ' After each flag change CheckAllowed repairs the state. For example, clearing
            ' AllowEqual while Equal is active and Child is allowed switches ConnectionActive to
            ' Child.
            _allowParent = value
            CheckAllowed()
        End Set
    End Property

    Private _allowChild As Boolean = False
    ''' <summary>
    ''' Neue Verbindungen sind als Childverbindungen erlaubt
    ''' </summary>
    <Category("ConnectedClass_Category_Option")>
    <DisplayName("ConnectedClass_AllowChild_DisplayName")>
    <Description("ConnectedClass_AllowChild_Description")>
    Public Property AllowChild As Boolean
        Get
            Return _allowChild
        End Get
        Set(ByVal value As Boolean)
            _allowChild = value
            CheckAllowed()
        End Set
    End Property

    Private _allowEqual As Boolean = True
    ''' <summary>
    ''' Neue Verbindungen sind als Gleichwertverbindungen erlaubt
    ''' </summary>
    <Category("ConnectedClass_Category_Option")>
    <DisplayName("ConnectedClass_AllowEqual_DisplayName")>
    <Description("ConnectedClass_AllowEqual_Description")>
    Public Property AllowEqual As Boolean
        Get
            Return _allowEqual
        End Get
        Set(ByVal value As Boolean)
            _allowEqual = value
            CheckAllowed()
        End Set
    End Property

    Private _connectionActive As ConnectionEnum = ConnectionEnum.Equal
    ''' <summary>
    ''' Zuordnung zu was wird die Verbindung beim Add im ToolboxItem
    ''' </summary>
    <Category("ConnectedClass_Category_Option")>
    <DisplayName("ConnectedClass_ConnectionActive_DisplayName")>
    <Description("ConnectedClass_ConnectionActive_Description")>
    Public Property ConnectionActive As ConnectionEnum
        Get
            Return _connectionActive
        End Get
        Set(ByVal value As ConnectionEnum)
            ' A value whose direction is not allowed is ignored without error, and the previous
            ' value stays. For example, setting Parent while AllowParent is False leaves
            ' ConnectionActive unchanged.
            Select Case value
                Case ConnectionEnum.Child
                    If _allowChild Then
                        _connectionActive = value
                    End If
                Case ConnectionEnum.Parent
                    If _allowParent Then
                        _connectionActive = value
                    End If
                Case ConnectionEnum.Equal
                    If _allowEqual Then
                        _connectionActive = value
                    End If
            End Select
        End Set
    End Property

    Private _ConnectionAddAction As Action = Nothing
    ''' <summary>
    ''' Veknüpfte Aktion beim Add einer Verbindung
    ''' </summary>
    <Browsable(False)>
    <IgnoreSave()>
    Public Property ConnectionAddAction As Action
        Get
            Return _ConnectionAddAction
        End Get
        Set(ByVal value As Action)
            _ConnectionAddAction = value
        End Set
    End Property

    ''' <summary>
    ''' Veknüpfte Aktion beim Add einer Verbindung als String
    ''' </summary>
    <Category("Global_Category_Actions")>
    <DisplayName("ConnectedClass_ConnectionAddAction_DisplayName")>
    <Description("ConnectedClass_ConnectionAddAction_Description")>
    <ListActions()>
    <IgnoreSave()>
    Public Property ConnectionAddActionName As String
        Get
            ' The name form maps to and from the Action object. An empty string clears it, and any
            ' other value is looked up by name in ActionList.
            If ConnectionAddAction Is Nothing Then
                Return ""
            Else
                Return ConnectionAddAction.Name
            End If
        End Get
        Set(ByVal value As String)
            If String.IsNullOrEmpty(value) Then
                ConnectionAddAction = Nothing
            Else
                ' The lookup result is stored as returned, so an unknown name leaves whatever
                ' GetActionByName yields for it.
                ConnectionAddAction = ActionList.GetActionByName(value)
            End If
        End Set
    End Property

    Private _DoubleclickAction As Action = Nothing
    ''' <summary>
    ''' Veknüpfte Aktion beim Doppelklich auf die Verbindung
    ''' </summary>
    <Browsable(False)>
    <IgnoreSave()>
    Public Property DoubleclickAction As Action
        Get
            Return _DoubleclickAction
        End Get
        Set(ByVal value As Action)
            _DoubleclickAction = value
        End Set
    End Property

    ''' <summary>
    ''' Veknüpfte Aktion beim Doppelklich auf die Verbindung als String
    ''' </summary>
    <Category("Global_Category_Actions")>
    <DisplayName("ConnectedClass_DoubleclickAction_DisplayName")>
    <Description("ConnectedClass_DoubleclickAction_Description")>
    <ListActions()>
    <IgnoreSave()>
    Public Property DoubleclickActionName As String
        Get
            ' Same name mapping as ConnectionAddActionName, applied to the double-click action.
            If DoubleclickAction Is Nothing Then
                Return ""
            Else
                Return DoubleclickAction.Name
            End If
        End Get
        Set(ByVal value As String)
            If String.IsNullOrEmpty(value) Then
                DoubleclickAction = Nothing
            Else
                DoubleclickAction = ActionList.GetActionByName(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Die Guid für den Link.
    ''' </summary>
    <Browsable(False)>
    Public ReadOnly Property Guid As String
        Get
            ' Returns the guid of the linked class, not the guid of a link record.
            Return _linkAreaGuid
        End Get
    End Property

    ''' <summary>
    ''' Die Aktionen der Verbindung.
    ''' </summary>
    <Browsable(False)>
    <IgnoreSave()>
    Public ReadOnly Property Actions As List(Of ActionItem)
        Get
            Return _actions
        End Get
    End Property

    ''' <summary>
    ''' Die Klasse in deren Area der Link als verbundene Verbindung besteht.
    ''' </summary>
    <Browsable(False)>
    <IgnoreSave()>
    Public ReadOnly Property [Class] As [Class]
        Get
            ' Lazy lookup: the first access stores the Clone of the class registered under
            ' _linkAreaGuid, and later accesses return that stored object.
            If _class Is Nothing Then
                _class = ClassList.GetClassByGuid(_linkAreaGuid).Clone
            End If
            Return _class
        End Get
    End Property

    ''' <summary>
    ''' Columns, Die Attribute beignhalten, die in den Parametern dieser Verbindung hinzugefügt wurden.
    ''' </summary>
    <Browsable(False)>
    <IgnoreSave()>
    Public ReadOnly Property Columns As Columns
        Get
            ' The refresh runs once per request: ColumnAutorefresh is cleared first, and the
            ' refresh only happens when the linked class's datasource exists and reports Ok.
            ' Otherwise the flag stays set for a later read.
            If ColumnAutorefresh AndAlso _class.Datasource IsNot Nothing AndAlso _class.Datasource.Ok Then
                ColumnAutorefresh = False
                If _columns.Standard Then
                    RebuildColumnsStandard()
                End If
                ' The columns are matched against the linked class's read-view fields, excluding
                ' its not-visible fields.
                _columns.RefreshColumns(_class.Datasource.Fields(Datasource.ViewOriginEnum.ViewRead), _class.NotVisibleFields, True)

                ' Attribute columns get their Field from TableRead's field list in the settings
                ' datasource, matched case-insensitively. For example, a column with Attribute 3
                ' is paired with the field named Attribute3.
                For Each item In (From col In _columns.List
                                  Join fld In ViewBoxSettings.Datasource.Fields(TableRead) On ("Attribute" & col.Attribute.ToString).ToLower Equals fld.Name.ToLower()
                                  Where col.Attribute > 0
                                  Select col, fld)
                    item.col.Field = item.fld
                Next

            End If

            Return _columns
        End Get
    End Property

    ''' <summary>
    ''' Temporär zu rebuilden
    ''' </summary>
    <Browsable(False)>
    Public ColumnAutorefresh As Boolean = False

    ''' <summary>
    ''' One link record, seen from the current object's side: ClassArea is the current object and
    ''' LinkArea is the linked object.
    ''' </summary>
    Private Class DataConnection
        Public Property ConnectedGuid As String = ""
        Public Property ClassAreaSolrotiaGuid As String = ""
        Public Property LinkAreaSolrotiaGuid As String = ""
        Public Property Connection As ConnectionEnum = ConnectionEnum.Equal
        ''' <summary>
        ''' Eleven slots, so attribute indexes 1 to AttributeCount (10) are used directly. Slot 0
        ''' stays unused, and missing values stay empty strings.
        ''' </summary>
        Public Property Attribute As String() = {"", "", "", "", "", "", "", "", "", "", ""}
    End Class

    ''' <summary>
    ''' DataTable
    ''' </summary>
    Public Function GetData(ByVal classAreaSolrotiaGuid As String) As DataTable
        ' GetData returns Nothing when the linked class has no datasource instance. Otherwise it
        ' returns one row per link record of the given object.
        If Me.Class.Datasource.Instance Is Nothing Then
            Return Nothing
        End If
        Dim dtStartTime As DateTime = Now

        ' Collects the link records in both orientations for the given object.
        Dim list As List(Of DataConnection) = GetList_SolrotiaGuid(classAreaSolrotiaGuid)

        Dim filter = ""
        If list IsNot Nothing AndAlso list.Count > 0 Then
            For Each item As DataConnection In list
                If filter.Length > 0 Then filter &= ", "
                ' Single quotes inside the guid are doubled so that the value stays inside its
                ' quoted literal.
                filter &= String.Format("'{0}'", Replace(item.LinkAreaSolrotiaGuid, "'", "''"))
            Next
            ' Example: with the Index column ID this gives "[ID] IN ('g1', 'g2')".
            filter = String.Format("[{0}] IN ({1})", Me.Class.Datasource.Index, filter)
        End If
        ' When no link records exist, the filter "1=0" yields no rows. The result still carries
        ' the schema and the extra SOLROTIA columns.
        If filter.Length = 0 Then filter = "1=0"

        Dim ds As DataTable = GetFilteredData(filter, list)

        ' Elapsed time is logged at trace level under the class and link names.
        LogHelper.Log(LogHelper.LogLevel.Trace, String.Format("Class({0}).ConnectedClass({1}).GetData", _classAreaName, Name), Now.Subtract(dtStartTime))
        Return ds
    End Function
    ''' <summary>
    ''' DataTable
    ''' </summary>
    ''' <param name="connectedGuid">Die Guid vom Editor übergeben, dann beginnen die Attribute an der richtigen column. </param>
    ''' <param name="classAreaSolrotiaGuid">Aktueller SOLROTIAGuid.</param>
    ''' <param name="returnLinkAreaSolrotiaGuid">Der returnLinkAreaSolrotiaGuid kann beim Editor selektiert werden über  eine Listbox.</param>
    Public Function GetEditorRead(ByVal connectedGuid As String, ByVal classAreaSolrotiaGuid As String, ByRef returnLinkAreaSolrotiaGuid As String) As DataTable
        ' Builds a DisplayName/Value/Column table for an editor, with one row per shown column,
        ' from the link record selected by connectedGuid.
        If Me.Class.Datasource.Instance Is Nothing Then
            Return Nothing
        End If
        Dim dtStartTime As DateTime = Now

        Dim list As List(Of DataConnection) = GetList_Connected(connectedGuid, classAreaSolrotiaGuid)

        Dim filter = ""
        If list IsNot Nothing AndAlso list.Count > 0 Then
            ' Only the first record is used. Its linked object guid is returned ByRef, and the
            ' argument stays unchanged when no record is found.
            returnLinkAreaSolrotiaGuid = list(0).LinkAreaSolrotiaGuid
            filter &= String.Format("'{0}'", Replace(list(0).LinkAreaSolrotiaGuid, "'", "''"))
            filter = String.Format("[{0}] IN ({1})", Me.Class.Datasource.Index, filter)
        End If
        If filter.Length = 0 Then filter = "1=0"

        Dim dsin As DataTable = GetFilteredData(filter, list)
        Dim ds As DataTable = New DataTable
        ds.Columns.Add("DisplayName", GetType(System.String))
        ds.Columns.Add("Value", GetType(System.Object))
        ds.Columns.Add("Column", GetType(Column))
        For Each col As Column In Me.Columns.List
            ' A column is listed when it is visible and not Hidden, or when its Editable value is
            ' neither No nor Hidden, even if it is invisible.
            If (col.Visible AndAlso col.Editable <> Column.EditableEnum.Hidden) OrElse (col.Editable <> Column.EditableEnum.No AndAlso col.Editable <> Column.EditableEnum.Hidden) Then
                Dim row = ds.Rows.Add
                ' The alias name wins over the column name whenever it is not empty.
                row.Item("DisplayName") = IIf(col.AliasName.Length > 0, col.AliasName, col.Name)
                row.Item("Column") = col
                ' Values come from the first joined row only. Without data the Value cell stays
                ' DBNull.
                If (dsin IsNot Nothing And dsin.Rows.Count > 0) Then
                    Dim fldname = col.Name
                    If col.Attribute > 0 Then
                        ' Attribute values are read from the SOLROTIAAttributeN columns added by
                        ' GetFilteredData, not from a source field.
                        fldname = "SOLROTIAAttribute" + col.Attribute.ToString.Trim
                    End If
                    ' Columns with no matching field in the read data keep an empty Value.
                    If dsin.Columns.Contains(fldname) Then
                        row.Item("Value") = dsin(0).Item(fldname)
                    End If
                End If
            End If
        Next
        ' Marks all rows as unchanged, so that later edits are tracked as modifications rather
        ' than additions.
        ds.AcceptChanges()

        LogHelper.Log(LogHelper.LogLevel.Trace, String.Format("Class({0}).ConnectedClass({1}).GetEditorRead", _classAreaName, Name), Now.Subtract(dtStartTime))
        Return ds
    End Function

    ''' <summary>
    ''' DataTable
    ''' </summary>
    Public Function GetEditorWrite(ByVal connectedGuid As String, ByVal classAreaSolrotiaGuid As String) As DataTable
        ' Uses the same IN filter as GetData, but over the record selected by connectedGuid. It
        ' returns the datasource read without the extra SOLROTIA columns.
        If Me.Class.Datasource.Instance Is Nothing Then
            Return Nothing
        End If
        Dim dtStartTime As DateTime = Now

        Dim list As List(Of DataConnection) = GetList_Connected(connectedGuid, classAreaSolrotiaGuid)

        Dim filter = ""
        If list IsNot Nothing AndAlso list.Count > 0 Then
            For Each item As DataConnection In list
                If filter.Length > 0 Then filter &= ", "
                filter &= String.Format("'{0}'", Replace(item.LinkAreaSolrotiaGuid, "'", "''"))
            Next
            filter = String.Format("[{0}] IN ({1})", Me.Class.Datasource.Index, filter)
        End If
        If filter.Length = 0 Then filter = "1=0"

        Dim ds As DataTable = Me.Class.Datasource.Read(0, "WHERE " + filter, "")

        LogHelper.Log(LogHelper.LogLevel.Trace, String.Format("Class({0}).ConnectedClass({1}).GetEditorWrite", _classAreaName, Name), Now.Subtract(dtStartTime))
        Return ds
    End Function

    ''' <summary>
    ''' Reads the link record itself, by its GUID, from TableWrite through the settings datasource.
    ''' </summary>
    Public Function GetEditorConnectedWrite(ByVal connectedGuid As String) As DataTable
        If Me.Class.Datasource.Instance Is Nothing Then
            Return Nothing
        End If
        Dim dtStartTime As DateTime = Now
        Dim sql = String.Format("SELECT * FROM {0} WHERE GUID='{1}'", TableWrite, Replace(connectedGuid, "'", "''"))
        Dim ds As DataTable = ViewBoxSettings.Datasource().Read(sql, True)
        ' The table name travels with the data under the key TABLE.
        ds.ExtendedProperties.Add("TABLE", TableWrite)
        LogHelper.Log(LogHelper.LogLevel.Trace, String.Format("Class({0}).ConnectedClass({1}).GetEditorConnectedWrite", _classAreaName, Name), Now.Subtract(dtStartTime))
        Return ds
    End Function

    ''' <summary>
    ''' Datatable gefiltert und zusätzlichen Spalten für die Attribute.
    ''' </summary>
    Private Function GetFilteredData(filter As String, connectedlist As List(Of DataConnection)) As DataTable
        ' Reads the linked objects matching the filter, then adds the connection kind, the link
        ' guid and one typed column per attribute.
        Dim ds As DataTable = Me.Class.Datasource.Read(0, "WHERE " + filter, "")
        Dim add As Boolean = False
        ' These two columns are always added, even when no attribute columns are configured.
        ds.Columns.Add("SOLROTIAConnection", GetType(Integer))
        ds.Columns.Add("SOLROTIAConnectedGUID", GetType(String))
        ' Only columns with an attribute index and an attribute type get an extra column, named
        ' SOLROTIAAttributeN.
        If (From c In _columns.List Where c.Attribute > 0 AndAlso Not String.IsNullOrEmpty(c.Attributetype)).Count > 0 Then
            ' The type name is compared case-insensitively, and unknown names fall back to String.
            ' For example, Attributetype "Date" on Attribute 2 gives a DateTime column
            ' SOLROTIAAttribute2.
            For Each col In From c In _columns.List Where c.Attribute > 0 AndAlso Not String.IsNullOrEmpty(c.Attributetype)

                Dim atType As Type = GetType(String)
                Select Case col.Attributetype.ToLower
                    Case "String".ToLower
                        atType = GetType(String)
                    Case "Long".ToLower
                        atType = GetType(Long)
                    Case "Double".ToLower
                        atType = GetType(Double)
                    Case "Date".ToLower
                        atType = GetType(DateTime)
                End Select
                ds.Columns.Add("SOLROTIAAttribute" + col.Attribute.ToString.Trim, atType)
                add = True
            Next
        End If

        ' Clone copies only the schema, so the result holds only joined rows. Objects without a
        ' link record are dropped, and an object matched by two records appears twice.
        Dim ds2 As DataTable = ds.Clone
        ' A null or empty list returns the empty table with the full schema.
        If (connectedlist IsNot Nothing AndAlso connectedlist.Count > 0) Then
            For Each item In From row As DataRow In ds.Rows
                             Join connected In connectedlist On row(Me.Class.Datasource.Index).ToString.ToUpper Equals connected.LinkAreaSolrotiaGuid.ToUpper
                ds2.ImportRow(item.row)
                With ds2.Rows(ds2.Rows.Count - 1)
                    ' The connection kind is stored as the integer value of ConnectionEnum.
                    .Item("SOLROTIAConnection") = CInt(item.connected.Connection)
                    .Item("SOLROTIAConnectedGUID") = item.connected.ConnectedGuid

                    If (add) Then
                        ' Only indexes 1 to 10 that have a column added above are filled.
                        For i As Int32 = 1 To ConnectedClass.AttributeCount
                            If item.row.Table.Columns.Contains("SOLROTIAAttribute" + i.ToString.Trim) Then
                                Try
                                    Dim s As String = item.connected.Attribute(i)
                                    ' An empty text becomes DBNull; other text is converted with
                                    ' the invariant culture. For example, "3.5" for a Double
                                    ' column gives 3.5, while "abc" for a Long column yields
                                    ' Nothing from ConvertToType and is stored as DBNull.
                                    Dim dbnvalue = ConvertToType(IIf(s.Length = 0, DBNull.Value, s), item.row.Table.Columns("SOLROTIAAttribute" + i.ToString.Trim).DataType)
                                    If dbnvalue Is Nothing Then dbnvalue = DBNull.Value
                                    ' An exception while storing the value is caught, and that
                                    ' cell keeps DBNull.
                                    .Item("SOLROTIAAttribute" + i.ToString.Trim) = dbnvalue
                                Catch ex As Exception

                                End Try

                            End If
                        Next
                    End If

                End With
            Next
        End If
        ' Rows are accepted so that the returned table starts without pending changes.
        ds2.AcceptChanges()
        Return ds2
    End Function

    ''' <summary>
    ''' DataConnection Liste ermitteln
    ''' </summary>
    Private Function GetList_SolrotiaGuid(ByVal classAreaSolrotiaGuid As String) As List(Of ConnectedClass.DataConnection)
        ' An empty object guid is written as the SQL literal NULL instead of a quoted value.
        Dim qdpsGuid = "NULL"
        If Not String.IsNullOrEmpty(classAreaSolrotiaGuid) Then
            qdpsGuid = String.Format("'{0}'", Replace(classAreaSolrotiaGuid, "'", "''"))
        End If

        Dim sql As String = String.Format("SELECT * FROM {0} WHERE ", TableRead)
        ' Matches records in either orientation: this class on side 1 with the object as
        ' DPSGUID_1, or the linked class on side 1 with the object as DPSGUID_2.
        sql &= String.Format("((GUID_1='{0}' AND GUID_2='{1}'  AND DPSGUID_1={2}) OR ", _classAreaGuid, _linkAreaGuid, qdpsGuid)
        sql &= String.Format("( GUID_1='{0}'  AND GUID_2='{1}' AND DPSGUID_2={2}))", _linkAreaGuid, _classAreaGuid, qdpsGuid)
        Dim Result As New List(Of ConnectedClass.DataConnection)
        Dim ds As DataTable
        ds = ViewBoxSettings.Datasource().Read(sql, True)
        If ds IsNot Nothing Then
            For Each DhDSRow In ds.Rows
                ' Orientation is not inverted only when side 1 is both this class and this object
                ' (case-insensitive). For example, a record with GUID_1 equal to the linked class
                ' is inverted, and the linked object is taken from DPSGUID_1.
                Dim bInvertGuids = Not (DhDSRow.Item("GUID_1").ToString.Equals(_classAreaGuid, StringComparison.OrdinalIgnoreCase) And DhDSRow.Item("DPSGUID_1").ToString.Equals(classAreaSolrotiaGuid, StringComparison.OrdinalIgnoreCase))
                Dim item As New ConnectedClass.DataConnection
                item.ConnectedGuid = DhDSRow.Item("GUID").ToString
                item.ClassAreaSolrotiaGuid = classAreaSolrotiaGuid
                If bInvertGuids Then
                    item.LinkAreaSolrotiaGuid = DhDSRow.Item("DPSGUID_1").ToString
                Else
                    item.LinkAreaSolrotiaGuid = DhDSRow.Item("DPSGUID_2").ToString
                End If
                ' A null or nonzero Equal value means Equal. A zero gives Child when the object is
                ' on side 1 and Parent when the record is inverted.
                If IsDBNull(DhDSRow.Item("Equal")) OrElse DhDSRow.Item("Equal") <> 0 Then
                    item.Connection = ConnectionEnum.Equal
                Else
                    If bInvertGuids Then
                        item.Connection = ConnectionEnum.Parent
                    Else
                        item.Connection = ConnectionEnum.Child
                    End If
                End If
                ' The columns Attribute1 to Attribute10 are copied as text. Null values leave the
                ' default empty string.
                For attr As Int32 = 1 To ConnectedClass.AttributeCount
                    If Not IsDBNull(DhDSRow.Item("Attribute" + attr.ToString.Trim)) Then
                        item.Attribute(attr) = DhDSRow.Item("Attribute" + attr.ToString.Trim).ToString
                    End If
                Next
                Result.Add(item)
            Next
        End If
        Return Result

    End Function

    ''' <summary>
    ''' Reads the single record with the given GUID and orients it against the given object guid,
    ''' taking both object guids from the record.
    ''' </summary>
    Private Function GetList_Connected(ByVal connectedGuid As String, ByVal classAreaSolrotiaGuid As String) As List(Of ConnectedClass.DataConnection)
        Dim sql As String = String.Format("SELECT * FROM {0} WHERE GUID='{1}'", TableRead, Replace(connectedGuid, "'", "''"))
        Dim Result As New List(Of ConnectedClass.DataConnection)
        Dim ds As DataTable
        ds = ViewBoxSettings.Datasource().Read(sql, True)
        If ds IsNot Nothing Then
            For Each DhDSRow In ds.Rows
                Dim bInvertGuids = Not (DhDSRow.Item("GUID_1").ToString.Equals(_classAreaGuid, StringComparison.OrdinalIgnoreCase) And DhDSRow.Item("DPSGUID_1").ToString.Equals(classAreaSolrotiaGuid, StringComparison.OrdinalIgnoreCase))
                Dim item As New ConnectedClass.DataConnection
                item.ConnectedGuid = CStr(DhDSRow.Item("GUID"))
                If bInvertGuids Then
                    ' Unlike GetList_SolrotiaGuid, the current object's guid is taken from the
                    ' record rather than from the argument.
                    item.ClassAreaSolrotiaGuid = DhDSRow.Item("DPSGUID_2").ToString
                    item.LinkAreaSolrotiaGuid = DhDSRow.Item("DPSGUID_1").ToString
                Else
                    item.ClassAreaSolrotiaGuid = DhDSRow.Item("DPSGUID_1").ToString
                    item.LinkAreaSolrotiaGuid = DhDSRow.Item("DPSGUID_2").ToString
                End If
                If IsDBNull(DhDSRow.Item("Equal")) OrElse DhDSRow.Item("Equal") <> 0 Then
                    item.Connection = ConnectionEnum.Equal
                Else
                    If bInvertGuids Then
                        item.Connection = ConnectionEnum.Parent
                    Else
                        item.Connection = ConnectionEnum.Child
                    End If
                End If
                For attr As Int32 = 1 To ConnectedClass.AttributeCount
                    If Not IsDBNull(DhDSRow.Item("Attribute" + attr.ToString.Trim)) Then
                        item.Attribute(attr) = DhDSRow.Item("Attribute" + attr.ToString.Trim).ToString
                    End If
                Next
                Result.Add(item)
            Next
        End If
        Return Result

    End Function

    ''' <summary>
    ''' Konvertiert den übergebenen Wert gemäss des übergeben Typs
    ''' </summary>
    ''' <param name="value">Der zu konvertierende Wert.</param>
    ''' <param name="type">Der Zieltyp.</param>
    ''' <returns>Den konvertierten Wert, DBNull oder Nothing, wenn die Konvertierung fehlschlägt.</returns>
    Private Function ConvertToType(value As Object, type As Type) As Object
        ' Returns Nothing when the type is Nothing or when conversion throws. A null value for a
        ' non-nullable type counts as a throw. DBNull or null otherwise gives DBNull.
        Dim output As Object = Nothing
        Try
            If type IsNot Nothing Then
                ' Nullable types convert to their underlying type. For example, Nullable(Of Long)
                ' converts with Long.
                Dim valType As Type = Nullable.GetUnderlyingType(type)
                Dim isNullable As Boolean = valType IsNot Nothing
                If isNullable = False Then
                    valType = type
                End If
                If value Is Nothing AndAlso isNullable = False Then
                    Throw New Exception("Cant attrib null on non nullable. ")
                End If
                output = If(value Is Nothing OrElse Convert.IsDBNull(value), DBNull.Value, Convert.ChangeType(value, valType, CultureInfo.InvariantCulture))
            End If
        Catch ex As Exception

        End Try
        Return output
    End Function


#Region "Collumns"

    Private Sub _columns_StandardChanged(sender As Object, e As EventArgs) Handles _columns.StandardChanged
        ' The rebuild is skipped while an autorefresh is pending, because the Columns getter
        ' rebuilds itself when it refreshes.
        If Not ColumnAutorefresh AndAlso _columns.Standard Then
            RebuildColumnsStandard()
        End If
    End Sub

    ''' <summary>
    ''' Keeps the attribute columns, replaces all others with clones of the linked class's link-area
    ''' columns, and places the kept columns back at their Order positions. For example, link-area
    ''' columns A, B and C plus a kept X with Order 1 give A, X, B, C, renumbered 0 to 3.
    ''' </summary>
    Private Sub RebuildColumnsStandard()
        Dim columnsZeroIndex As List(Of Column) = New List(Of Column)
        If (_columns IsNot Nothing AndAlso _columns.List.Count > 0) Then
            ' Kept attribute columns are reinserted as the same instances, not as clones.
            columnsZeroIndex.AddRange((From c In _columns.List Where c.Attribute > 0 Order By c.Order).ToList)
            _columns.List = New List(Of Column)
            ' Link-area columns with a negative Order are left out.
            For Each col In _class.ColumnsLinkArea.List.Where(Function(c) c.Order >= 0).OrderBy(Function(c) c.Order).ToList
                Dim newCol As Column = col.Clone
                _columns.List.Add(newCol)
            Next
            For Each col As Column In columnsZeroIndex
                Dim ix = col.Order
                If ix = -1 Then Continue For
                ' An Order beyond the end of the list appends the column instead of inserting it.
                If ix >= _columns.List.Count Then
                    _columns.List.Add(col)
                Else
                    _columns.List.Insert(ix, col)
                End If
            Next
            ' Orders are renumbered before the Order -1 columns are appended, so those keep -1 and
            ' stay at the end.
            For Each col In _columns.List
                col.Order = _columns.List.IndexOf(col)
            Next
            For Each col In (From c In columnsZeroIndex Where c.Order = -1).ToList
                _columns.List.Add(col)
            Next
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Nach dem Laden:
    ''' - Wenn alle Types verboten sind, dann entweder child oder equal erlauben.
    ''' </summary>
    Private Sub CheckAllowed()
        ' If every direction is disallowed, Child is re-enabled for a self link and Equal
        ' otherwise, so at least one flag is always true.
        If Not (_allowParent Or _allowChild Or _allowEqual) Then
            If _classAreaGuid.Equals(_linkAreaGuid) Then
                _allowChild = True
            Else
                _allowEqual = True
            End If
        End If
        ' Moves a disallowed active direction onto an allowed one through the setter. Child falls
        ' to Equal, then Parent; Parent falls to Child, then Equal; Equal falls to Child, then
        ' Parent. Given the step above, the fallback is always allowed: for example, Child active
        ' with only Parent allowed ends on Parent.
        Select Case ConnectionActive
            Case ConnectionEnum.Child
                If Not _allowChild Then
                    If _allowEqual Then
                        ConnectionActive = ConnectionEnum.Equal
                    Else
                        ConnectionActive = ConnectionEnum.Parent
                    End If
                End If
            Case ConnectionEnum.Parent
                If Not _allowParent Then
                    If _allowChild Then
                        ConnectionActive = ConnectionEnum.Child
                    Else
                        ConnectionActive = ConnectionEnum.Equal
                    End If
                End If
            Case ConnectionEnum.Equal
                If Not _allowEqual Then
                    If _allowChild Then
                        ConnectionActive = ConnectionEnum.Child
                    Else
                        ConnectionActive = ConnectionEnum.Parent
                    End If
                End If
        End Select
    End Sub

End Class
