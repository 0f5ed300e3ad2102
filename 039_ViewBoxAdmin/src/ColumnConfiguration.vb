''' <summary>
''' Column layout of a class area, detail area, link area or link (connected class): a grid with one row
''' per column (alias, visible, editable, edit list SQL, sort, icon, selection list and, for links, the
''' attribute type). Detail, link and connected areas may take the class area's columns (Standard) or
''' their own (Custom). Changes go straight into the Columns and raise Changed.
''' </summary>
Public Class ColumnConfiguration
    Inherits UserControl

    ''' <summary>
    ''' Tells which kind of area the shown Columns belong to. ClassArea hides the Standard/Custom
    ''' choice and always keeps the grid editable. Only Connected shows the attribute type column
    ''' and leaves the name column editable.
    ''' </summary>
    Public Enum ColumnsOriginEnum
        ClassArea
        DetailArea
        LinkArea
        Connected
    End Enum

    ''' <summary>
    ''' Raised after each change that the grid or the Standard/Custom switch writes into the
    ''' Columns. It is never raised while SetColumns or FillGrid fill the controls themselves.
    ''' </summary>
    Public Event Changed()

    Private ReadOnly lblCaption As New Label With {.Dock = DockStyle.Top, .Height = 22, .Font = New Font(Font, FontStyle.Bold)}
    Private ReadOnly pnlOptions As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 26}
    Private ReadOnly optStandard As New RadioButton With {.AutoSize = True}
    Private ReadOnly optCustom As New RadioButton With {.AutoSize = True}
    Private ReadOnly dgvColumns As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
                                                          .RowHeadersVisible = False, .EditMode = DataGridViewEditMode.EditOnEnter}
    ''' <summary>
    ''' The Columns being edited, which the cell handler writes to directly. After Clear it is
    ''' Nothing, and the option handler then does nothing.
    ''' </summary>
    Private _columns As Columns
    Private _origin As ColumnsOriginEnum
    ''' <summary>
    ''' Set while the code itself fills the option buttons or the grid. The CheckedChanged and
    ''' CellValueChanged handlers then ignore those changes instead of writing them back and raising
    ''' Changed.
    ''' </summary>
    Private _filling As Boolean

    ''' <summary>
    ''' The combo columns show the keys of these maps, and the cell handler turns a cell's text back
    ''' into the enum by key. FillGrid finds the key by value with First, so every enum value a
    ''' Column can hold needs an entry here, or First throws.
    ''' </summary>
    Private ReadOnly _editable As New Dictionary(Of String, Column.EditableEnum) From {
        {My.Resources.Language.ColumnConfiguration_Editable_No, Column.EditableEnum.No}, {My.Resources.Language.ColumnConfiguration_Editable_Yes, Column.EditableEnum.Yes},
        {My.Resources.Language.ColumnConfiguration_Editable_OnlyList, Column.EditableEnum.OnlyList}, {My.Resources.Language.ColumnConfiguration_Editable_Hidden, Column.EditableEnum.Hidden},
        {My.Resources.Language.ColumnConfiguration_Editable_Date, Column.EditableEnum.Date}}
    Private ReadOnly _sortType As New Dictionary(Of String, Column.SortTypeEnum) From {
        {"", Column.SortTypeEnum.None}, {My.Resources.Language.ColumnConfiguration_SortType_Ascending, Column.SortTypeEnum.Ascending},
        {My.Resources.Language.ColumnConfiguration_SortType_Descending, Column.SortTypeEnum.Descending}}
    Private ReadOnly _selectionList As New Dictionary(Of String, Column.SelectionListEnum) From {
        {My.Resources.Language.ColumnConfiguration_SelectionList_None, Column.SelectionListEnum.None},
        {My.Resources.Language.ColumnConfiguration_SelectionList_SelectionList, Column.SelectionListEnum.SelectionList},
        {My.Resources.Language.ColumnConfiguration_SelectionList_DynamicSelectionList, Column.SelectionListEnum.DynamicSelectionList}}
    ''' <summary>
    ''' Values are the attribute type names stored on a Column. FillGrid matches them ignoring case
    ''' and uses FirstOrDefault, so an unknown type gives a Nothing key and an empty cell instead of
    ''' an exception.
    ''' </summary>
    Private ReadOnly _attributeType As New Dictionary(Of String, String) From {
        {"", ""}, {My.Resources.Language.Attribute_Type_String, "String"}, {My.Resources.Language.Attribute_Type_Long, "Long"},
        {My.Resources.Language.Attribute_Type_Double, "Double"}, {My.Resources.Language.Attribute_Type_Date, "Date"}}

    Public Sub New()
        lblCaption.Text = My.Resources.Language.ColumnConfiguration_lblCaption
        optStandard.Text = My.Resources.Language.ColumnConfiguration_optStandard
        optCustom.Text = My.Resources.Language.ColumnConfiguration_optCustom
        pnlOptions.Controls.AddRange({optStandard, optCustom})
        ' Local factories for the grid columns. The Name given here is what FillGrid's column
        ' lookups and the cell handler's Select Case go by.
        Dim text = Function(name As String, header As String) New DataGridViewTextBoxColumn With {.Name = name, .HeaderText = header}
        Dim check = Function(name As String, header As String) New DataGridViewCheckBoxColumn With {.Name = name, .HeaderText = header}
        Dim combo = Function(name As String, header As String, items As IEnumerable(Of String))
                        Dim c As New DataGridViewComboBoxColumn With {.Name = name, .HeaderText = header, .FlatStyle = FlatStyle.Flat}
                        c.Items.AddRange(items.ToArray())
                        Return c
                    End Function
        ' FillGrid fills each row by position with Rows.Add, so the order of the columns here must
        ' match the order of its arguments.
        dgvColumns.Columns.AddRange({text("colName", My.Resources.Language.ColumnConfiguration_dgvColumns_colName),
                                     text("colAlias", My.Resources.Language.ColumnConfiguration_dgvColumns_colAlias),
                                     check("colVisible", My.Resources.Language.ColumnConfiguration_dgvColumns_colVisible),
                                     combo("colEditable", My.Resources.Language.ColumnConfiguration_dgvColumns_colEditable, _editable.Keys),
                                     text("colEditListSql", My.Resources.Language.ColumnConfiguration_dgvColumns_colEditListSql),
                                     combo("colSortType", My.Resources.Language.ColumnConfiguration_dgvColumns_colSortType, _sortType.Keys),
                                     text("colSortOrder", My.Resources.Language.ColumnConfiguration_dgvColumns_colSortOrder),
                                     check("colIcon", My.Resources.Language.ColumnConfiguration_dgvColumns_colIcon),
                                     combo("colSelectionList", My.Resources.Language.ColumnConfiguration_dgvColumns_colSelectionList, _selectionList.Keys),
                                     combo("colAttributetype", My.Resources.Language.ColumnConfiguration_dgvColumns_colAttributetype, _attributeType.Keys)})
        dgvColumns.Columns("colName").ReadOnly = True
        ' WinForms docks the control added last first. So the caption goes to the very top, the
        ' option panel sits under it, and the grid fills the rest.
        Controls.AddRange({dgvColumns, pnlOptions, lblCaption})
        ' The two buttons share one panel, so checking either one also changes optCustom. One
        ' handler therefore sees every switch.
        AddHandler optCustom.CheckedChanged, AddressOf Option_CheckedChanged
        AddHandler dgvColumns.CellValueChanged, AddressOf dgvColumns_CellValueChanged
        ' A check box cell normally commits only when the user leaves it. Committing as soon as it
        ' turns dirty makes CellValueChanged fire on the click itself.
        AddHandler dgvColumns.CurrentCellDirtyStateChanged, Sub() If dgvColumns.IsCurrentCellDirty AndAlso TypeOf dgvColumns.CurrentCell Is DataGridViewCheckBoxCell Then dgvColumns.CommitEdit(DataGridViewDataErrorContexts.Commit)
        ' With this handler the grid neither throws nor shows its default error dialog when a cell
        ' value cannot be handled.
        AddHandler dgvColumns.DataError, Sub(s, e) e.ThrowException = False
    End Sub

    ''' <summary>
    ''' The option buttons are set under _filling, so loading is not taken as a user switch.
    ''' FillGrid then builds the rows for the new origin.
    ''' </summary>
    Public Sub SetColumns(columns As Columns, origin As ColumnsOriginEnum)
        _columns = columns
        _origin = origin
        _filling = True
        pnlOptions.Visible = origin <> ColumnsOriginEnum.ClassArea
        optStandard.Checked = columns.Standard
        optCustom.Checked = Not columns.Standard
        _filling = False
        FillGrid()
    End Sub

    ''' <summary>
    ''' Dropping the reference makes later option clicks do nothing. The option buttons and the
    ''' grid's column layout stay as they were.
    ''' </summary>
    Public Sub Clear()
        _columns = Nothing
        dgvColumns.Rows.Clear()
    End Sub

    ''' <summary>Commits the cell being edited; False when its value is refused.</summary>
    Public Function EndEdit() As Boolean
        Return dgvColumns.EndEdit()
    End Function

    ''' <summary>
    ''' Rebuilds every row from _columns. The read-only state depends on origin and Standard, so a
    ''' switch between Standard and Custom needs a refill.
    ''' </summary>
    Private Sub FillGrid()
        _filling = True
        dgvColumns.Rows.Clear()
        dgvColumns.Columns("colAttributetype").Visible = _origin = ColumnsOriginEnum.Connected
        ' Standard areas show the class area's columns, which are edited there.
        dgvColumns.ReadOnly = _origin <> ColumnsOriginEnum.ClassArea AndAlso _columns.Standard
        ' A negative Order sorts after all others. For example, orders 2, -1, 0 show as 0, 2, -1.
        ' OrderBy is stable, so several negatives keep their list order.
        For Each col In _columns.List.OrderBy(Function(c) If(c.Order < 0, Integer.MaxValue, c.Order))
            Dim i = dgvColumns.Rows.Add(col.Name, col.AliasName, col.Visible, _editable.First(Function(p) p.Value = col.Editable).Key, col.EditListSql,
                                        _sortType.First(Function(p) p.Value = col.SortType).Key, col.SortOrder, col.Icon,
                                        _selectionList.First(Function(p) p.Value = col.SelectionList).Key,
                                        _attributeType.FirstOrDefault(Function(p) p.Value.Equals(col.Attributetype, StringComparison.OrdinalIgnoreCase)).Key)
            ' The Tag ties the row to its Column object, which the cell handler changes directly.
            dgvColumns.Rows(i).Tag = col
        Next
        dgvColumns.Columns("colName").ReadOnly = _origin <> ColumnsOriginEnum.Connected
        _filling = False
    End Sub

    Private Sub Option_CheckedChanged(sender As Object, e As EventArgs)
        ' Both the unchecking and the checking of optCustom land here. The comparison returns when
        ' the buttons already match Standard, so each switch is handled once.
        If _filling OrElse _columns Is Nothing OrElse optCustom.Checked <> _columns.Standard Then Return
        ' Going back to Standard needs a Yes. On No, optCustom is checked again under _filling, so
        ' Standard, the grid and Changed stay untouched.
        If optStandard.Checked AndAlso MsgBox(My.Resources.Language.ColumnConfiguration_Msg_OptStandardSet, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, My.Resources.Language.Global_Title) <> MsgBoxResult.Yes Then
            _filling = True
            optCustom.Checked = True
            _filling = False
            Return
        End If
        _columns.Standard = optStandard.Checked
        FillGrid()
        RaiseEvent Changed()
    End Sub

    Private Sub dgvColumns_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs)
        ' Changes made while filling, and header cells (row index -1), are not written to a
        ' Column.
        If _filling OrElse e.RowIndex < 0 Then Return
        Dim row = dgvColumns.Rows(e.RowIndex)
        Dim col = TryCast(row.Tag, Column)
        Dim value = row.Cells(e.ColumnIndex).Value
        Select Case dgvColumns.Columns(e.ColumnIndex).Name
            Case "colName" : col.Name = Convert.ToString(value)
            Case "colAlias" : col.AliasName = Convert.ToString(value)
            Case "colVisible" : col.Visible = CBool(value)
            ' The combo cell's text is a map key, so the lookup returns the enum value shown.
            Case "colEditable" : col.Editable = _editable(CStr(value))
            Case "colEditListSql" : col.EditListSql = Convert.ToString(value)
            Case "colSortType" : col.SortType = _sortType(Convert.ToString(value))
            ' Val reads the leading number of the text, and CInt rounds it to even. For example,
            ' "12abc" gives 12, "2.5" gives 2, and text without a number gives 0.
            Case "colSortOrder" : col.SortOrder = CInt(Val(value))
            Case "colIcon" : col.Icon = CBool(value)
            Case "colSelectionList" : col.SelectionList = _selectionList(CStr(value))
            Case "colAttributetype" : col.Attributetype = _attributeType(Convert.ToString(value))
        End Select
        RaiseEvent Changed()
    End Sub

End Class
