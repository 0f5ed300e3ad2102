' Edits the job and parameter values of one or more selected grid rows, each of which holds its
' real job-list row in a "Row" column. Setting SelectedObjects fills cboJob with the jobs that
' every selected connect type allows. It binds _bs either to the real table, filtered to one GUID,
' or, for several rows, to a single merged row in a cloned table. ShowControlGrid then lays out
' labels and editors on Panel1 by each parameter's spreadsheet-style cell address. Edits set
' Changed, which raises Change; AcceptChanges saves through JobList, and CancelChanges rejects the
' edits and rebuilds from SelectedObjects.
Imports System.ComponentModel

Public Class ParameterGrid
    ''' <summary>
    ''' Selected grid rows; each "Row" column holds the underlying job-list DataRow or DBNull, and a
    ''' DBNull row makes the selection read-only.
    ''' </summary>
    Private _rowsGrid As BindingList(Of DataRow)
    ''' <summary>
    ''' Parameter layout indexed (column-1, row-1); it is Nothing while no job is shown, which
    ''' ControlChanged, Panel1_Paint and Panel1_Resize use as their guard.
    ''' </summary>
    Private _ctrlGrid(,) As ControlGrid
    ''' <summary>
    ''' Set while code itself assigns cboJob.SelectedItem, so cboJob_SelectedIndexChanged does not
    ''' treat that as a user change.
    ''' </summary>
    Private _stopChange As Boolean = False
    ''' <summary>
    ''' Placeholder Job shown when the selected rows have different jobs; it is created once and
    ''' reused for later selections.
    ''' </summary>
    Private _jobMultipleValues As Job = Nothing

    Private Const CSizeColPadding As Integer = 3
    Private Const CSizeColLabelMin As Integer = 10
    Private Const CSizeColLabelMax As Integer = 150
    ''' <summary>
    ''' Label width is taken from the widest label text and clamped between CSizeColLabelMin and
    ''' CSizeColLabelMax; ControlGridResize recomputes the control width from the panel width.
    ''' </summary>
    Private _sizeColLabel As Integer = CSizeColLabelMin
    Private _sizeColControl As Integer = 300
    Private Const CSizeColControlMin As Integer = 200
    Private Const CSizeRow As Integer = 20
    Private Const CSizeRowPadding As Integer = 3

    Private _changed As Boolean = False
    ''' <summary>
    ''' _colLine(x, y) is True when a dotted vertical line is drawn at the left edge of column x in
    ''' row y; it is cleared where an autosized control spans the column.
    ''' </summary>
    Private _colLine As Boolean(,)
    ''' <summary>
    ''' Y coordinate of the line under each row; each row takes 20 + 2*3 = 26 pixels, so the lines
    ''' sit at 26, 52, 78 and so on.
    ''' </summary>
    Private _rowLine As Integer()
    ''' <summary>
    ''' Source of every bound editor; its Current row is the one being edited, either the real row
    ''' or the merged clone row.
    ''' </summary>
    Private _bs As BindingSource

#Region "Changed"
    Public Event Change(ByVal s As Object, ByVal e As EventArgs)
    Public Property Changed() As Boolean
        Get
            Return _changed
        End Get
        Set(ByVal value As Boolean)
            ' The event fires only on a real transition, so setting True repeatedly raises Change
            ' once.
            If _changed <> value Then
                _changed = value
                RaiseEvent Change(Me, New EventArgs)
            End If
        End Set
    End Property
#End Region

#Region "AcceptChanges/CancelEdit"
    ''' <summary>
    ''' Pushes each editable control's value into _bs and collects the parameters that were not left
    ''' on "multiple values". With one row the whole real table is written; with several rows only
    ''' those collected columns are copied from the merged row into each real row. Columns the user
    ''' did not touch therefore keep their per-row values.
    ''' </summary>
    Public Sub AcceptChanges()
        Dim listColsChanged As New List(Of String)
        For Each c As Control In Panel1.Controls
            ' Read-only TextBoxes bound with DataSourceUpdateMode.Never are skipped, so they are
            ' neither written back nor copied.
            If c.DataBindings.Count > 0 AndAlso c.DataBindings(0).DataSourceUpdateMode <> DataSourceUpdateMode.Never Then
                c.DataBindings(0).WriteValue()

                Dim name As String = TryCast(c.Tag, ControlGrid).Parameter.Name
                Dim multipleValues As Boolean = False
                Select Case True
                    Case TypeOf c Is SolrotiaComboBox
                        multipleValues = TryCast(c, SolrotiaComboBox).MultipleValues
                    Case TypeOf c Is PathTextBox
                        multipleValues = TryCast(c, PathTextBox).MultipleValues
                    Case TypeOf c Is SolrotiaTextBox
                        multipleValues = TryCast(c, SolrotiaTextBox).MultipleValues
                End Select
                ' A control still flagged MultipleValues was not edited, and its merged value is
                ' DBNull; copying it would wipe the distinct values of the rows.
                If Not multipleValues Then
                    listColsChanged.Add(name)
                End If
            End If
        Next

        ' EndEdit commits the pending edit of the current row view before rows are read or saved.
        _bs.EndEdit()
        If _bs.Current IsNot Nothing Then
            If _rowsGrid.Count = 1 Then
                ' With one row, _bs is bound to the real table, so the bound values are already in
                ' the database row.
                JobList.WriteJobList(TryCast(_bs.Current, DataRowView).Row.Table)
            Else
                Dim row As DataRow = TryCast(_bs.Current, DataRowView).Row
                For Each r As DataRow In _rowsGrid
                    Dim rowDb As DataRow = CType(r("Row"), DataRow)
                    For Each colname As String In listColsChanged
                        rowDb(colname) = row(colname)
                    Next
                Next
                ' The table of the first underlying row is written; all selected rows are taken to
                ' share it.
                JobList.WriteJobList(CType(_rowsGrid(0)("Row"), DataRow).Table)
            End If
        End If

        ' Accepting the grid rows commits the alias columns that ControlChanged wrote, so a later
        ' CancelChanges no longer rolls them back.
        For Each row As DataRow In _rowsGrid
            row.AcceptChanges()
        Next
        Changed = False
    End Sub
    ''' <summary>
    ''' Drops the pending edit and rejects changes on each grid row and on its underlying row,
    ''' including JobGuid written by the combo handler. It then reassigns the same list so the
    ''' setter rebuilds the combo and the editors from the restored values.
    ''' </summary>
    Public Sub CancelChanges()
        _bs.CancelEdit()
        For Each row As DataRow In _rowsGrid
            row.RejectChanges()
            CType(row("Row"), DataRow).RejectChanges()
        Next
        SelectedObjects = _rowsGrid
        Changed = False
    End Sub
#End Region

#Region "SelectedObjects"
    ''' <summary>
    ''' Three cases: an empty selection disables cboJob, one row edits its real row directly, and
    ''' several rows edit a merged row in a detached clone table.
    ''' </summary>
    Public Property SelectedObjects As BindingList(Of DataRow)
        Get
            Return _rowsGrid
        End Get
        Set(ByVal value As BindingList(Of DataRow))
            _rowsGrid = value
            Changed = False
            ' Old editors and their bindings are removed before _bs is replaced, so no control
            ' stays bound to the previous source.
            ClearControlGrid()
            cboJob.Items.Clear()
            If _bs IsNot Nothing Then
                ' CancelEdit discards any uncommitted edit on the old source; callers must call
                ' AcceptChanges first to keep it.
                _bs.CancelEdit()
                _bs.DataSource = Nothing
            End If
            _bs = Nothing

            If value Is Nothing OrElse _rowsGrid.Count = 0 Then
                cboJob.Text = ""
                cboJob.Enabled = False
            ElseIf _rowsGrid.Count = 1 Then
                If IsDBNull(_rowsGrid(0)("Row")) Then
                    cboJob.Text = ""
                    cboJob.Enabled = False
                Else
                    cboJob.Items.Clear()
                    cboJob.SelectedItem = Nothing
                    cboJob.Enabled = True

                    Dim row As DataRow = CType(_rowsGrid(0)("Row"), DataRow)

                    _bs = New BindingSource
                    _bs.DataSource = row.Table
                    ' The filter leaves only the row with this GUID in view, so _bs.Current is
                    ' that row.
                    _bs.Filter = "GUID = '" + row("GUID") + "'"

                    Dim connecttype As String = CStr(row("Connecttype"))
                    ' A job is offered when some connection type with the row's connect type name
                    ' (compared case-insensitively) lists the job's Guid.
                    For Each jobItem As Job In JobList.Jobs
                        If JobList.Connectiontypes.Exists(Function(ct) _
                                       ct.Name.Equals(connecttype, StringComparison.OrdinalIgnoreCase) AndAlso _
                                       ct.JobGuids.Contains(jobItem.Guid)) Then
                            cboJob.Items.Add(jobItem)
                        End If
                    Next

                    cboJob.DisplayMember = "Name"
                    If Not String.IsNullOrEmpty(row("JobGuid").ToString) Then
                        ' Selecting the stored job with _stopChange set builds the editors without
                        ' marking Changed.
                        _stopChange = True
                        cboJob.SelectedItem = JobList.GetJobByGuid(row("JobGuid"))
                        ShowControlGrid()
                        _stopChange = False
                    End If
                End If
            Else
                ' A single selected row without an underlying row makes GetRowsDb return Nothing,
                ' and the whole selection is then not editable.
                Dim rowsDb As BindingList(Of DataRow) = GetRowsDb(_rowsGrid)
                If rowsDb Is Nothing Then
                    cboJob.Text = ""
                    cboJob.Enabled = False
                Else
                    cboJob.Items.Clear()
                    cboJob.SelectedItem = Nothing
                    cboJob.Enabled = True

                    ' Clone copies only the schema, so edits to the merged row leave the database
                    ' rows untouched until AcceptChanges copies the columns across.
                    Dim tbl As DataTable = rowsDb(0).Table.Clone
                    Dim row As DataRow = tbl.NewRow
                    Dim colsMultipleValues As New List(Of String)
                    GroupRows(rowsDb, row, colsMultipleValues)
                    ' A fresh GUID in braces keeps the merged row distinct from every real row.
                    row("GUID") = "{" & Guid.NewGuid.ToString & "}"
                    tbl.Rows.Add(row)

                    _bs = New BindingSource
                    _bs.DataSource = tbl

                    Dim connecttypes As List(Of String) = (From r As DataRow In rowsDb _
                                                           Select ctName = r("Connecttype").ToString).Distinct.ToList
                    ' The empty entry lets the user clear the job; the handler turns a String
                    ' selection into DBNull.
                    cboJob.Items.Add("")
                    For Each jobItem As Job In JobList.Jobs
                        Dim jobOK As Boolean = True
                        ' A job is kept only if every connect type in the selection allows it;
                        ' with two connect types where only one lists the job, the job is dropped.
                        For Each connecttype As String In connecttypes
                            If Not JobList.Connectiontypes.Exists(Function(ctJob) _
                                           ctJob.Name.Equals(connecttype, StringComparison.OrdinalIgnoreCase) AndAlso _
                                           ctJob.JobGuids.Contains(jobItem.Guid)) Then
                                jobOK = False
                            End If
                        Next
                        If jobOK Then
                            cboJob.Items.Add(jobItem)
                        End If
                    Next

                    cboJob.DisplayMember = "Name"
                    ' JobGuid is non-empty only when all rows share the same job, because
                    ' GroupRows sets differing columns to DBNull.
                    If Not String.IsNullOrEmpty(row("JobGuid").ToString) Then
                        _stopChange = True
                        cboJob.SelectedItem = JobList.GetJobByGuid(row("JobGuid"))
                        ShowControlGrid(colsMultipleValues)
                        _stopChange = False
                    ElseIf cboJob.Items.Count = 1 Then
                        cboJob.Enabled = False
                    Else
                        ' Reached when the merged JobGuid is empty, whether the rows differ or all
                        ' have no job; the placeholder is added and selected without triggering
                        ' the handler.
                        _stopChange = True
                        If _jobMultipleValues Is Nothing Then
                            _jobMultipleValues = New Job() With {.Name = My.Resources.Language.SolrotiaTextBox_MultipleValues,
                                                                 .Guid = My.Resources.Language.SolrotiaTextBox_MultipleValues}
                        End If
                        ' The handler compares JobGuid with this text to know when to remove the
                        ' placeholder from the list.
                        row("JobGuid") = My.Resources.Language.SolrotiaTextBox_MultipleValues
                        cboJob.Items.Add(_jobMultipleValues)
                        cboJob.SelectedItem = _jobMultipleValues
                        _stopChange = False
                    End If
                End If
            End If

            ' Refresh repaints Panel1 so the grid lines match the new layout.
            Me.Refresh()
        End Set
    End Property
    ''' <summary>
    ''' Seeds the merged row with the first row's values, then compares every column of every row
    ''' against it. A column whose values differ, including a null against a non-null, is listed
    ''' once (compared case-insensitively) and set to DBNull. For example, with values "a", "a",
    ''' "b", the third row marks the column; later rows then keep it null through the null branch.
    ''' </summary>
    Private Sub GroupRows(ByVal rowsDb As BindingList(Of DataRow), ByVal row As DataRow, ByVal colsMultipleValues As List(Of String))
        Dim columns As DataColumnCollection = rowsDb(0).Table.Columns
        For Each column As DataColumn In columns
            row(column.ColumnName) = rowsDb(0)(column.ColumnName)
        Next
        For Each r As DataRow In rowsDb
            For Each column As DataColumn In columns
                If IsDBNull(row(column.ColumnName)) OrElse IsDBNull(r(column.ColumnName)) Then
                    If Not IsDBNull(row(column.ColumnName)) OrElse Not IsDBNull(r(column.ColumnName)) Then
                        If Not colsMultipleValues.Contains(column.ColumnName, StringComparer.OrdinalIgnoreCase) Then
                            colsMultipleValues.Add(column.ColumnName)
                        End If
                        row(column.ColumnName) = DBNull.Value
                    End If
                ElseIf row(column.ColumnName) <> r(column.ColumnName) Then
                    If Not colsMultipleValues.Contains(column.ColumnName, StringComparer.OrdinalIgnoreCase) Then
                        colsMultipleValues.Add(column.ColumnName)
                    End If
                    row(column.ColumnName) = DBNull.Value
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Builds the underlying rows in selection order, reading the field _rowsGrid, and stops with
    ''' Nothing at the first DBNull row.
    ''' </summary>
    Private Function GetRowsDb(ByVal rowsGrid As BindingList(Of DataRow)) As BindingList(Of DataRow)
        Dim rowsDb As New BindingList(Of DataRow)
        For Each row As DataRow In _rowsGrid
            If IsDBNull(row("Row")) Then
                Return Nothing
            End If
            Dim rowDb As DataRow = CType(row("Row"), DataRow)
            rowsDb.Add(rowDb)
        Next
        Return rowsDb
    End Function

    ''' <summary>
    ''' Compares the current row's JobGuid with the Guid of the selection (empty for the "" entry).
    ''' On a change it marks Changed, rebuilds the editors for the new job and updates every
    ''' selected row.
    ''' </summary>
    Private Sub cboJob_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) _
    Handles cboJob.SelectedIndexChanged
        If _stopChange OrElse _bs Is Nothing Then
            Return
        End If

        Dim jobOld As String = _bs.Current("JobGuid").ToString
        Dim jobNew As String = ""
        Dim jobNewName As String = ""
        If TypeOf cboJob.SelectedItem Is Job Then
            jobNew = TryCast(cboJob.SelectedItem, Job).Guid
            jobNewName = TryCast(cboJob.SelectedItem, Job).Name
        End If
        If jobOld <> jobNew Then
            Changed = True

            ' The placeholder is removed only when the selection moves away from it, so it cannot
            ' be chosen again.
            If jobOld = My.Resources.Language.SolrotiaTextBox_MultipleValues Then
                cboJob.Items.Remove(_jobMultipleValues)
            End If
            ClearControlGrid()

            ' The "" entry is the only String item in the list; choosing it clears the job and
            ' shows no editors.
            If TypeOf cboJob.SelectedItem Is String Then
                _bs.Current("JobGuid") = DBNull.Value
                _bs.Current("Job") = DBNull.Value
            Else
                _bs.Current("JobGuid") = jobNew
                _bs.Current("Job") = jobNewName
                If _rowsGrid.Count = 1 Then
                    ShowControlGrid()
                Else
                    ' With several rows, the new job is written to each real row before
                    ' re-merging, so the parameter columns of the new job show shared values or
                    ' "multiple values".
                    Dim rowsDb As BindingList(Of DataRow) = GetRowsDb(_rowsGrid)
                    For Each rowDb As DataRow In rowsDb
                        rowDb("JobGuid") = jobNew
                        rowDb("Job") = jobNewName
                    Next
                    Dim colsMultipleValues As New List(Of String)
                    ' Re-merging into the existing _bs row overwrites all of its columns with the
                    ' new merged values.
                    GroupRows(rowsDb, TryCast(_bs.Current, DataRowView).Row, colsMultipleValues)
                    ShowControlGrid(colsMultipleValues)
                End If
            End If

            Panel1.Refresh()

            ' With several rows this also sets each real row's JobGuid, DBNull when "" was chosen.
            ' JobList.UpdateJobListRowColumns then runs for every grid row.
            For Each r As DataRow In _rowsGrid
                If _rowsGrid.Count > 1 Then
                    CType(r("Row"), DataRow)("JobGuid") = _bs.Current("JobGuid")
                End If
                JobList.UpdateJobListRowColumns(r)
            Next
        End If
    End Sub
#End Region

#Region "Init ControlGrid"
    ''' <summary>
    ''' Unbinds each editor, detaches ControlChanged by control type, and takes it off the panel.
    ''' Setting _ctrlGrid to Nothing makes ControlChanged and resizing ignore later events.
    ''' </summary>
    Private Sub ClearControlGrid()
        ' The loop runs over a snapshot list because removing controls while enumerating the live
        ' collection would change it.
        For Each c As Control In Panel1.Controls.Cast(Of Object).ToList
            If c.DataBindings.Count > 0 Then
                c.DataBindings.Remove(c.DataBindings(0))
            End If
            Select Case True
                Case TypeOf c Is SolrotiaComboBox
                    RemoveHandler TryCast(c, SolrotiaComboBox).SelectedIndexChanged, AddressOf ControlChanged
                Case TypeOf c Is PathTextBox
                    RemoveHandler TryCast(c, PathTextBox).TextChanged, AddressOf ControlChanged
                Case TypeOf c Is SolrotiaTextBox
                    RemoveHandler TryCast(c, SolrotiaTextBox).TextChanged, AddressOf ControlChanged
            End Select
            ' Clearing Parent removes the control from Panel1.
            c.Parent = Nothing
            Me.Controls.Remove(c)
        Next
        _ctrlGrid = Nothing
    End Sub
    ''' <summary>
    ''' Returns early without a source or a job. Only parameters with a Cell get a place. A first
    ''' pass measures label widths and autosize spans; a second pass creates a label and an editor
    ''' per occupied cell. Names in colsMultipleValues are shown as "multiple values".
    ''' </summary>
    Private Sub ShowControlGrid(Optional ByVal colsMultipleValues As List(Of String) = Nothing)
        If _bs Is Nothing Then
            Return
        End If
        If colsMultipleValues Is Nothing Then
            colsMultipleValues = New List(Of String)
        End If

        Dim currentJob As Job = JobList.GetJobByGuid(_bs.Current("JobGuid"))
        If currentJob Is Nothing Then
            Return
        End If
        Dim listParameters As List(Of ControlGrid) = (From para As Parameter In currentJob.Parameters _
             Where Not String.IsNullOrEmpty(para.Cell) Select New ControlGrid(para)).ToList
        Dim parameterCount As Integer = listParameters.Count
        If parameterCount = 0 Then
            ' Empty arrays leave _ctrlGrid non-Nothing, but the paint and resize loops then find
            ' nothing to draw or move.
            _ctrlGrid = New ControlGrid(-1, -1) {}
            _rowLine = New Integer() {}
            _colLine = New Boolean(-1, -1) {}
            ControlGridResize()
            Return
        End If
        ' Cell "B3" gives Col 2, Row 3 and array index (1, 2); if two parameters share a cell,
        ' only the later one stays in the array and gets controls.
        Dim lastCol As Integer = listParameters.Max(Function(c) c.Col) - 1
        Dim lastRow As Integer = listParameters.Max(Function(c) c.Row) - 1
        _ctrlGrid = New ControlGrid(lastCol, lastRow) {}
        For Each para As ControlGrid In listParameters
            _ctrlGrid(para.Col - 1, para.Row - 1) = para
        Next

        ReDim _rowLine(_ctrlGrid.GetUpperBound(1))
        ReDim _colLine(_ctrlGrid.GetUpperBound(0), _ctrlGrid.GetUpperBound(1))
        For y As Integer = 0 To _ctrlGrid.GetUpperBound(1)
            ' Column 0 has no vertical line at its left edge, so x starts at 1.
            For x As Integer = 1 To _ctrlGrid.GetUpperBound(0)
                _colLine(x, y) = True
            Next
        Next
        ' A temporary autosizing label measures each text and is removed after the first pass.
        Dim line As New Label
        line.Parent = Panel1

        _sizeColLabel = CSizeColLabelMin
        For y As Integer = 0 To _ctrlGrid.GetUpperBound(1)
            For x As Integer = 0 To _ctrlGrid.GetUpperBound(0)
                Dim cg As ControlGrid = _ctrlGrid(x, y)
                If cg IsNot Nothing Then
                    line.Text = IIf(String.IsNullOrEmpty(cg.Parameter.Alias), cg.Parameter.Name, cg.Parameter.Alias)
                    line.AutoSize = True
                    ' For example, text widths of 60 and 180 give a label column width of 150.
                    If line.Width > _sizeColLabel Then
                        If line.Width > CSizeColLabelMax Then
                            _sizeColLabel = CSizeColLabelMax
                        Else
                            _sizeColLabel = line.Width
                        End If
                    End If

                    ' An autosized parameter spans the empty cells to its right until the next
                    ' occupied cell or the grid end. With A1 set, B1 and C1 empty and D1 occupied,
                    ' Resize is 2 and the lines at B and C are cleared.
                    If cg.Parameter.CellAutosize Then
                        Dim resize As Integer = 0
                        For x1 As Integer = x + 1 To _ctrlGrid.GetUpperBound(0)
                            If _ctrlGrid(x1, cg.Row - 1) IsNot Nothing Then
                                Exit For
                            End If
                            resize += 1
                            _colLine(x1, y) = False
                        Next
                        If resize > 0 Then
                            cg.Resize = resize
                        End If
                    End If
                End If
            Next
        Next
        line.Parent = Nothing
        Panel1.Controls.Remove(line)

        For y As Integer = 0 To _ctrlGrid.GetUpperBound(1)
            _rowLine(y) = (y + 1) * (CSizeRow + CSizeRowPadding * 2)
            For x As Integer = 0 To _ctrlGrid.GetUpperBound(0)
                Dim cg As ControlGrid = _ctrlGrid(x, y)
                If cg IsNot Nothing Then
                    Dim lbl As New Label
                    lbl.Text = IIf(String.IsNullOrEmpty(cg.Parameter.Alias), cg.Parameter.Name, cg.Parameter.Alias)
                    lbl.Parent = Panel1
                    lbl.AutoSize = False
                    lbl.Width = _sizeColLabel
                    lbl.Height = CSizeRow
                    ' Row y's label top is y*26 + 6, and its editor sits 3 pixels higher.
                    lbl.Top = y * (CSizeRow + CSizeRowPadding * 2) + CSizeRowPadding * 2
                    ' Column stride is label + control + 9; with 150 and 300 the label of column x
                    ' = 1 starts at 459 + 3 = 462.
                    lbl.Left = x * (_sizeColLabel + _sizeColControl + CSizeColPadding * 3) + CSizeColPadding
                    lbl.Visible = True
                    lbl.Tag = cg

                    ' Parameter names match GroupRows' column names case-insensitively.
                    Dim multipleValues As Boolean = colsMultipleValues.Contains(cg.Parameter.Name, StringComparer.OrdinalIgnoreCase)
                    Select Case cg.Parameter.ControlType
                        ' Standard and MultipleRows are shown read-only, bound one way with Never
                        ' and with no change handler; when the values differ they show the
                        ' placeholder text unbound.
                        Case Parameter.ControlTypeEnum.Standard, Parameter.ControlTypeEnum.MultipleRows
                            Dim tb As New TextBox
                            tb.Tag = cg
                            With tb
                                If multipleValues Then
                                    .Text = My.Resources.Language.SolrotiaTextBox_MultipleValues
                                Else
                                    .DataBindings.Add("Text", _bs, cg.Parameter.Name, False, DataSourceUpdateMode.Never)
                                End If
                                .Parent = Panel1
                                .AutoSize = False
                                .ReadOnly = True
                                .Visible = True
                                .Width = _sizeColControl
                                .Height = CSizeRow
                                .Top = lbl.Top - CSizeRowPadding
                                .Left = lbl.Left + lbl.Width + CSizeColPadding
                                .BackColor = SystemColors.ControlLight
                            End With
                        Case Parameter.ControlTypeEnum.ComboBox
                            Dim combo As New SolrotiaComboBox
                            combo.Tag = cg
                            With combo
                                ' The combo's choices come from ControlTypeAddition, separated by
                                ' semicolons.
                                .Items.AddRange(cg.Parameter.ControlTypeAddition.Split(";"c))
                                ' With the default update mode, the editable controls write to _bs
                                ' on validation; AcceptChanges also writes them explicitly.
                                .DataBindings.Add("Text", _bs, cg.Parameter.Name)
                                .FlatStyle = FlatStyle.Flat
                                .Parent = Panel1
                                .MultipleValues = multipleValues
                                .Visible = True
                                .Width = _sizeColControl
                                .Height = CSizeRow
                                .Top = lbl.Top - CSizeRowPadding
                                .Left = lbl.Left + lbl.Width + CSizeColPadding
                                AddHandler .SelectedIndexChanged, AddressOf ControlChanged
                            End With
                        Case Parameter.ControlTypeEnum.PathBox
                            Dim path As New PathTextBox
                            path.Tag = cg
                            With path
                                .DataBindings.Add("Text", _bs, cg.Parameter.Name)
                                .Parent = Panel1
                                .MultipleValues = multipleValues
                                .Visible = True
                                .Width = _sizeColControl
                                .Height = CSizeRow
                                .Top = lbl.Top - CSizeRowPadding
                                .Left = lbl.Left + lbl.Width + CSizeColPadding
                                AddHandler .TextChanged, AddressOf ControlChanged
                            End With
                        Case Parameter.ControlTypeEnum.TextBox
                            Dim tb As New SolrotiaTextBox
                            tb.Tag = cg
                            With tb
                                .DataBindings.Add("Text", _bs, cg.Parameter.Name)
                                .Parent = Panel1
                                .Width = _sizeColControl
                                .MultipleValues = multipleValues
                                .Visible = True
                                .Height = CSizeRow
                                .Top = lbl.Top - CSizeRowPadding
                                .Left = lbl.Left + lbl.Width + CSizeColPadding
                                AddHandler .TextChanged, AddressOf ControlChanged
                            End With
                    End Select
                End If
            Next
        Next

        ControlGridResize()
    End Sub
    ''' <summary>
    ''' Holds one parameter with its 1-based column and row, parsed from a cell address such as
    ''' "C12", plus how many empty columns its control spans.
    ''' </summary>
    Private Class ControlGrid
        Public ReadOnly Row As Integer
        Public ReadOnly Col As Integer
        Public ReadOnly Parameter As Parameter
        Public Property Resize As Integer = 0

        Public Sub New(ByVal para As Parameter)
            Me.Parameter = para
            Dim r, c As Integer
            DevideCell(para.Cell, r, c)
            Row = r
            Col = c
        End Sub
        ''' <summary>
        ''' Collects letters until a digit has been seen; a letter after the digits ends the scan,
        ''' and digits before any letter are ignored. "AB12" gives column 28 and row 12. A cell with
        ''' no digits makes CInt("") throw.
        ''' </summary>
        Private Sub DevideCell(ByVal cell As String, ByRef retRow As Integer, ByRef retCol As Integer)
            Dim rowText As String = ""
            Dim colText As String = ""
            For Each l As Char In cell
                Select Case l.ToString.ToUpper
                    Case "A" To "Z"
                        If rowText.Length <> 0 Then
                            Exit For
                        End If
                        colText &= l
                    Case "0" To "9"
                        If colText.Length > 0 Then
                            rowText &= l
                        End If
                End Select
            Next

            retCol = ColumnLetterToColumnIndex(colText)
            retRow = CInt(rowText)
        End Sub
        ''' <summary>
        ''' Base 26 with A = 1: "Z" gives 26 and "AB" gives 1*26 + 2 = 28.
        ''' </summary>
        Private Function ColumnLetterToColumnIndex(ByVal columnLetter As String) As Integer
            columnLetter = columnLetter.ToUpper
            Dim sum As Integer = 0

            For i As Integer = 0 To columnLetter.Length - 1
                sum *= 26
                sum += (AscW(columnLetter.Chars(i)) - AscW("A"c) + 1)
            Next

            Return sum
        End Function
    End Class
#End Region

#Region "Controls"
    ''' <summary>
    ''' Ignored while _ctrlGrid is Nothing. It marks Changed and clears the edited control's
    ''' MultipleValues, so AcceptChanges will copy its value. For an aliased parameter it writes the
    ''' text into the "JobList_Column_Parameter_" + alias column of every selected grid row.
    ''' Property access on sender is late-bound.
    ''' </summary>
    Private Sub ControlChanged(ByVal sender As Object, ByVal e As EventArgs)
        If _ctrlGrid IsNot Nothing Then
            Changed = True
            Dim cg As ControlGrid = TryCast(sender.tag, ControlGrid)
            Select Case True
                Case TypeOf sender Is SolrotiaComboBox,
                    TypeOf sender Is PathTextBox,
                    TypeOf sender Is SolrotiaTextBox
                    If sender.MultipleValues = True Then
                        sender.MultipleValues = False
                    End If
            End Select
            If Not String.IsNullOrEmpty(cg.Parameter.Alias) Then
                For Each r As DataRow In _rowsGrid
                    r("JobList_Column_Parameter_" & cg.Parameter.Alias) = sender.text
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws a dotted line under each row across the full panel width, and dotted vertical lines at
    ''' column edges where _colLine is set, spanning from the previous row line (or 0) to this row's
    ''' line.
    ''' </summary>
    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Panel1.Paint
        If _ctrlGrid Is Nothing Then
            Return
        End If
        Dim linePen As New Pen(Color.Black, 1.0!)
        linePen.DashStyle = Drawing2D.DashStyle.Dot

        Dim gr As Graphics = e.Graphics
        For y As Integer = 0 To _rowLine.GetUpperBound(0)
            gr.DrawLine(linePen, New Point(0, _rowLine(y)), New Point(Panel1.Width, _rowLine(y)))
            For x As Integer = 1 To _ctrlGrid.GetUpperBound(0)
                If _colLine(x, y) Then
                    ' With label 150 and control 300, the line for x = 1 sits at 459.
                    Dim lineLeft As Integer = x * (_sizeColLabel + _sizeColControl + CSizeColPadding * 3)
                    Dim lineTop As Integer = 0
                    If y > 0 Then
                        lineTop = _rowLine(y - 1)
                    End If
                    gr.DrawLine(linePen, New Point(lineLeft, lineTop), New Point(lineLeft, _rowLine(y)))
                End If

            Next
        Next
        linePen.Dispose()
    End Sub
    ''' <summary>
    ''' Sets the control width to panel width / column count - label width - 9, never below 200; a
    ''' 1000-pixel panel with 2 columns and 100-pixel labels gives 391. Labels and editors then move
    ''' to their column's left edge. An autosized editor is widened by Resize full column strides.
    ''' Tops are unchanged.
    ''' </summary>
    Private Sub ControlGridResize()
        For Each c As Control In Panel1.Controls
            Dim cg As ControlGrid = TryCast(c.Tag, ControlGrid)
            If cg IsNot Nothing Then
                Dim scc As Integer = (Panel1.Width / (_ctrlGrid.GetUpperBound(0) + 1)) - _sizeColLabel - (CSizeColPadding * 3)
                If scc < CSizeColControlMin Then
                    scc = CSizeColControlMin
                End If
                _sizeColControl = scc

                Dim colLeft As Integer = (cg.Col - 1) * (_sizeColLabel + _sizeColControl + CSizeColPadding * 3) + CSizeColPadding
                If TypeOf c Is Label Then
                    c.Left = colLeft
                Else
                    c.Left = colLeft + CSizeColPadding + _sizeColLabel
                    If cg.Resize > 0 Then
                        c.Width = _sizeColControl + (cg.Resize * (_sizeColLabel + _sizeColControl + CSizeColPadding * 3))
                    Else
                        c.Width = _sizeColControl
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Refresh redraws the grid lines at the new panel width.
    ''' </summary>
    Private Sub Panel1_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Panel1.Resize
        If _ctrlGrid IsNot Nothing Then
            ControlGridResize()
        End If

        Panel1.Refresh()
    End Sub

#End Region

End Class
