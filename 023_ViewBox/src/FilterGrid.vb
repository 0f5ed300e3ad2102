''' <summary>
''' Shows the records of a class in a read-only data grid, with a one-row filter grid whose columns
''' match the data columns by index. Initialize builds the data columns from the class's column
''' list, loads the rows through the class and then builds the matching filter columns. Each
''' committed filter edit calls RefreshData, which turns the filter row into a WHERE clause through
''' FilterWhere, reloads the shared binding source and restores sort and selection. Column width,
''' column order and horizontal scrolling are copied between the grids by column index, and
''' _stoplayout holds that copying off while Initialize rebuilds. Dragging a cell starts a link drag
''' that carries the class Guid and the row's index value, and the RowChange and RowDoubleClick
''' events report to the host.
''' </summary>
Public Class FilterGrid
  ''' <summary>
  ''' Starts True so the width, order and scroll handlers copy nothing until Initialize has built
  ''' both grids with columns that match by index.
  ''' </summary>
  Private _stoplayout As Boolean = True
  ''' <summary>
  ''' Box around the mouse-down point, four times the system drag size; a drag starts only once the
  ''' pointer leaves it. Rectangle.Empty means no drag is armed.
  ''' </summary>
  Private _dragBoxFromMouseDown As Rectangle
  Private _dragRowindex As Integer = -1
  Private _cls As BO.Class
  ''' <summary>
  ''' dgvData is bound to this source, and FilterWhere reads its DataSource back as a DataTable to
  ''' learn the column types, so it must always hold the table returned by GetData.
  ''' </summary>
  Private ReadOnly _bs As New BindingSource
  ''' <summary>
  ''' Key under which GridUtil saves, loads, deletes and resets the column layout; Initialize sets
  ''' it to "ClassArea_" plus the class Guid.
  ''' </summary>
  Private _gridSaveName As String = ""
  ''' <summary>
  ''' Clears the combo box items a short time after a filter dropdown closes.
  ''' </summary>
  Private WithEvents _timerComboClear As New Timer
  ''' <summary>
  ''' Placeholder image for icon cells with no value or no matching icon.
  ''' </summary>
  Private ReadOnly _blankIcon As New System.Drawing.Bitmap(32, 32)
  Public Sub New()
    ' Dieser Aufruf ist für den Designer erforderlich.
    InitializeComponent()
    dgvData.Focus()
  End Sub

  ''' <summary>
  ''' Rebuilds both grids for a class. A non-empty solrotiaGuid loads only the record with that index
  ''' value and puts the value into the index column's filter cell.
  ''' </summary>
  Public Sub Initialize(ByVal cls As BO.Class, ByVal solrotiaGuid As String)
    ' Set before any column is touched, so the column adds and resizes below do not start the
    ' copying handlers while the filter grid is stale.
    _stoplayout = True
    _cls = cls
    _gridSaveName = "ClassArea_" & _cls.Guid
    dgvData.SuspendLayout()
    dgvData.Columns.Clear()
    ' Only columns with Order >= 0 that are Visible are shown, sorted by Order. Each grid column
    ' keeps its Column in Tag, and FilterWhere, CellFormatting and the dropdown handler read Icon
    ' and SelectionList from there.
    For Each clsCol In From c As Column In _cls.ColumnsClassArea.List Where c.Order >= 0 AndAlso c.Visible Order By c.Order
      ' Icon columns get no DataPropertyName, so they are not bound. CellFormatting fills them by
      ' looking the value up under the column name, and FilterWhere skips them because of the
      ' empty DataPropertyName.
      If clsCol.Icon Then
        Dim col As New DataGridViewImageColumn
        col.HeaderText = CStr(IIf(String.IsNullOrEmpty(clsCol.AliasName), clsCol.Name, clsCol.AliasName))
        col.ReadOnly = True
        col.Name = clsCol.Name
        col.Tag = clsCol
        col.SortMode = DataGridViewColumnSortMode.Automatic
        dgvData.Columns.Add(col)
      Else
        Dim col As New DataGridViewTextBoxColumn
        col.HeaderText = CStr(IIf(String.IsNullOrEmpty(clsCol.AliasName), clsCol.Name, clsCol.AliasName))
        col.DataPropertyName = clsCol.Name
        col.ReadOnly = True
        col.Name = clsCol.Name
        col.Tag = clsCol
        col.SortMode = DataGridViewColumnSortMode.Automatic
        dgvData.Columns.Add(col)
      End If
    Next
    ' Turned off so binding the DataTable adds no columns of its own for fields not listed above.
    dgvData.AutoGenerateColumns = False
        ' The saved layout is applied before the data is bound.
        GridUtil.Load(dgvData, _gridSaveName)
        Dim dtColData As DataTable = Nothing
    Dim where As String = ""
    ' solrotiaGuid must not be Nothing, because Length is called on it. An empty string loads
    ' every row, and a non-empty one loads only the record whose index column equals it.
    If solrotiaGuid.Length > 0 Then
      ' Datensatz-Fokus
      If _cls.Datasource.IndexType Is GetType(String) Then
        where = String.Format("WHERE [{0}]='{1}'", _cls.Datasource.Index, solrotiaGuid.Replace("'", "''"))
      Else
        where = String.Format("WHERE CAST([{0}] AS VarChar(max))='{1}'", _cls.Datasource.Index, solrotiaGuid.Replace("'", "''"))
      End If
    End If

    dtColData = _cls.GetData(where)

    _bs.DataSource = dtColData
    dgvData.DataSource = _bs
    ' Headers are shown only for the resize so that header text counts toward each column width,
    ' then they are hidden again.
    dgvData.ColumnHeadersVisible = True
    dgvData.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
    dgvData.ColumnHeadersVisible = False
    dgvData.ResumeLayout()
    dgvFilter.Columns.Clear()
    dgvFilter.Rows.Clear()
    ' One filter column per data column, added in the same order, so index i in either grid means
    ' the same field. The width, order and scroll handlers and FilterWhere all rely on this match.
    For Each dgc As DataGridViewColumn In dgvData.Columns
      Dim clsCol = TryCast(dgc.Tag, Column)
      ' A column with a SelectionList gets an editable dropdown whose items are filled only when
      ' it opens (see cbo_DropDownChange). Other columns get a plain text filter.
      If clsCol.SelectionList <> 0 Then
                Dim col As New DevComponents.DotNetBar.Controls.DataGridViewComboBoxExColumn
                col.DropDownStyle = ComboBoxStyle.DropDown
                col.FlatStyle = System.Windows.Forms.FlatStyle.Flat

                col.Name = "filter" & dgc.Name
                col.HeaderText = dgc.HeaderText
        col.Visible = dgc.Visible
        col.Width = dgc.Width
        col.DisplayIndex = dgc.DisplayIndex
        AddHandler col.DropDownChange, AddressOf cbo_DropDownChange
        dgvFilter.Columns.Add(col)
      Else
                Dim col As New DataGridViewTextBoxColumn
                col.Name = "filter" & dgc.Name
                col.HeaderText = dgc.HeaderText
        col.Visible = dgc.Visible
        col.Width = dgc.Width
        col.DisplayIndex = dgc.DisplayIndex
        dgvFilter.Columns.Add(col)
      End If

    Next
    ' The single filter row; FilterWhere, RefreshData and ClearFilter always use Rows(0).
    dgvFilter.Rows.Add()
    If solrotiaGuid.Length > 0 Then
      ' The index column may not be shown, and then no value is displayed. _lockRefresh stops
      ' CellValueChanged from calling RefreshData, because the rows are already limited by the
      ' WHERE clause above.
      If dgvFilter.Columns.Contains("filter" & _cls.Datasource.Index) Then
        _lockRefresh = True
        dgvFilter.Rows(0).Cells("filter" & _cls.Datasource.Index).Value = solrotiaGuid
        _lockRefresh = False
      End If
    End If
    ' Makes the first row current at the first displayed column, so CurrentRow is set after
    ' loading.
    If dgvData.RowCount > 0 Then dgvData.CurrentCell = dgvData.Rows(0).Cells(dgvData.FirstDisplayedCell.ColumnIndex)

    _stoplayout = False
  End Sub

  Public ReadOnly Property CurrentRow As DataGridViewRow
    Get
      Return dgvData.CurrentRow
    End Get
  End Property

  ''' <summary>
  ''' Guard against re-entry. RefreshData sets it while it runs, because its own EndEdit and reload
  ''' can raise filter cell events, and Initialize sets it while writing a filter value.
  ''' </summary>
  Private _lockRefresh As Boolean
  Public Sub RefreshData()
    If _lockRefresh Then Return
    _lockRefresh = True
    ' Commits a filter edit that is still open, so FilterWhere reads the typed text.
    dgvFilter.EndEdit()
    Dim iInvalidColumn As Integer = -1
    Dim where As String = FilterWhere(iInvalidColumn)
    ' A numeric filter that could not be parsed: focus moves to that filter cell in edit mode, a
    ' beep sounds, and the rows stay unchanged.
    If iInvalidColumn >= 0 Then
      dgvFilter.Focus()
      dgvFilter.CurrentCell = dgvFilter.Rows(0).Cells(iInvalidColumn)
      dgvFilter.BeginEdit(True)
      Beep()

    Else

      Dim dt As DataTable = _cls.GetData(where)
      If dt IsNot Nothing Then
        ' The selection is remembered by index column value rather than by row position, because
        ' the new table may hold other rows in another order. The query is deferred, so ToList
        ' must run it before the data source is replaced.
        Dim selectedItems = From row As DataGridViewRow In dgvData.SelectedRows Select TryCast(row.DataBoundItem, DataRowView).Row(_cls.Datasource.Index)

        Dim lSelectedItems As List(Of Object) = selectedItems.ToList

        ' The sort column and direction are captured now, because replacing the data source drops
        ' the grid's sort.
        Dim iSortColumn = -1
        If dgvData.SortedColumn IsNot Nothing Then iSortColumn = dgvData.SortedColumn.Index
        Dim currentSortOrder = dgvData.SortOrder
        dgvData.SuspendLayout()
        dgvData.AutoGenerateColumns = False
        _bs.SuspendBinding()
        _bs.DataSource = dt
        _bs.ResumeBinding()
        dgvData.ColumnHeadersVisible = True
        dgvData.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
        dgvData.ColumnHeadersVisible = False
        ' Copies the new automatic widths onto the filter columns by index, so the two grids stay
        ' aligned.
        For Each dgc As DataGridViewColumn In dgvData.Columns
          dgvFilter.Columns(dgc.Index).Width = dgc.Width
        Next

        ' The old sort is applied again; SortOrder.None applies nothing.
        If iSortColumn >= 0 Then
          Select Case currentSortOrder
            Case SortOrder.Ascending
              dgvData.Sort(dgvData.Columns(iSortColumn), ComponentModel.ListSortDirection.Ascending)
            Case SortOrder.Descending
              dgvData.Sort(dgvData.Columns(iSortColumn), ComponentModel.ListSortDirection.Descending)

          End Select
        End If
        ' Rows whose index value was selected before are selected again. The first match becomes
        ' the current cell, which is why CurrentCell is set only while SelectedRows is still
        ' empty.
        If lSelectedItems.Count > 0 Then
          dgvData.ClearSelection()
          For Each row As DataGridViewRow In dgvData.Rows
            If lSelectedItems.Contains(TryCast(row.DataBoundItem, DataRowView).Row(_cls.Datasource.Index)) Then
              If dgvData.SelectedRows.Count = 0 Then dgvData.CurrentCell = row.Cells(dgvData.FirstDisplayedCell.ColumnIndex)
              row.Selected = True
            End If
          Next
        End If
        dgvData.ResumeLayout()

        dgvData.Refresh()
        ' Raised directly for an empty result, so listeners also learn that no row is shown.
        If dt.DefaultView.Count = 0 Then RaiseEvent RowChange(Me, New EventArgs)
      Else
        dgvFilter.Focus()
        Beep()
      End If
    End If
    ' Run after every refresh, because the row count decides whether the data grid's vertical
    ' scroll bar shows.
    FitDataGridWidth()
    _lockRefresh = False
  End Sub

  ''' <summary>
  ''' Replaces the filter row with a new empty one instead of clearing cells one by one, which would
  ''' raise CellValueChanged once per cell, and then refreshes a single time.
  ''' </summary>
  Public Sub ClearFilter()
    dgvFilter.Rows.Remove(dgvFilter.Rows(0))
    dgvFilter.Rows.Add()
    RefreshData()
  End Sub

  Public ReadOnly Property SelectedRows As DataGridViewSelectedRowCollection
    Get
      Return dgvData.SelectedRows
    End Get
  End Property

  Public ReadOnly Property Columns As DataGridViewColumnCollection
    Get
      Return dgvData.Columns
    End Get
  End Property

  Public ReadOnly Property BindingSource As BindingSource
    Get
      Return _bs
    End Get
  End Property

  ''' <summary>
  ''' ANDs one condition for each non-empty filter cell, skipping ignoreColumn and columns without
  ''' DataPropertyName. Boolean, XElement, Date, DateTimeOffset and TimeSpan columns add no
  ''' condition. If a numeric filter does not parse, invalidColumn is set to its index and "" is
  ''' returned. With no conditions the result is "".
  ''' </summary>
  Private Function FilterWhere(ByRef invalidColumn As Integer, Optional ByVal ignoreColumn As Integer = -1) As String
    invalidColumn = -1
    Dim msg As String = ""
    Dim dt As DataTable = _bs.DataSource
    Dim lstDataFieldsRead As List(Of IField) = _cls.GetDataFieldsRead

    Dim row As DataGridViewRow = dgvFilter.Rows(0)

    For Each dgcol As DataGridViewColumn In dgvData.Columns
      Dim filter As String = ""
      Dim cell = row.Cells(dgcol.Index)
      If cell.Value IsNot Nothing Then
        filter = cell.Value.ToString.Trim()
      End If
      If filter <> String.Empty AndAlso
          ignoreColumn <> dgcol.Index AndAlso
          dgcol.DataPropertyName.Length > 0 Then

        Dim colType As Type = dt.Columns.Item(dgcol.DataPropertyName).DataType
        ' For a column typed Object, the first row value that is neither Object nor DBNull decides
        ' the type. If every value is DBNull, colType ends as DBNull, which matches no Case, so
        ' the column adds nothing.
        If colType Is GetType(Object) AndAlso dt.Rows.Count > 0 Then
          ' auch Objekt statt DBNull checken!
          For Each dtRow As DataRow In dt.Rows
            colType = dtRow.Item(dgcol.DataPropertyName).GetType
            If colType IsNot GetType(Object) AndAlso Not colType.Name.Equals("DBNull", StringComparison.OrdinalIgnoreCase) Then
              Exit For
            End If
          Next
        End If
        Select Case colType
          Case GetType(Boolean), GetType(XElement)

          ' The operator comes from the first one or two characters: "<>", "><" and "!=" become
          ' <>, ">=" and "<=" are kept, a single "=", "<" or ">" is taken as is, and anything else
          ' means "=". For example "<=10" gives "[Amount] <= 10".
          Case GetType(Decimal), GetType(Single), GetType(Double), GetType(Int16), GetType(Int32), GetType(Int64)
            Dim sign As String = "="
            If filter.Length > 0 Then
              Select Case filter.Substring(0, IIf(filter.Length = 1, 1, 2))
                Case "<>", "><", "!="
                  sign = "<>"
                  filter = filter.Substring(2)
                Case ">=", "<="
                  sign = filter.Substring(0, IIf(filter.Length = 1, 1, 2))
                  filter = filter.Substring(2)
                Case "!"
                  If filter.Length > 1 Then
                    Return "-1"
                  Else
                    filter = ""
                    sign = ""
                  End If
                Case Else
                  Select Case filter.Substring(0, 1)
                    Case "=", "<", ">"
                      sign = filter.Substring(0, 1)
                      filter = filter.Substring(1)
                  End Select
              End Select
              Try
                ' "-" alone, or a lone "!", clears the filter. A lone "=" leaves an empty value
                ' with sign "=", which becomes "[X] IS NULL" below. A lone "<" adds nothing.
                If filter = "-" Then
                  filter = ""
                  sign = ""
                ElseIf filter.Length > 0 Then
                  ' The text is parsed with the current culture and written back with the
                  ' invariant culture, so SQL always gets a dot separator. In a comma-decimal
                  ' culture "1,5" for a Decimal column becomes 1.5. A failed parse marks the
                  ' column invalid.
                  filter = CStr(Convert.ChangeType(Convert.ChangeType(filter, colType, Globalization.CultureInfo.CurrentCulture), GetType(String), Globalization.CultureInfo.InvariantCulture)) ' check valid number otherwise exit
                End If
              Catch ex As Exception
                invalidColumn = dgcol.Index
                Return ""
              End Try
              If filter.Length > 0 Then
                If msg.Length > 0 Then msg &= " AND "
                msg &= "" & "[" & dgcol.DataPropertyName & "] " & sign & " " & filter
              ElseIf sign = "=" Then
                If msg.Length > 0 Then msg &= " AND "
                msg &= "[" & dgcol.DataPropertyName & "] IS NULL "
              End If
            End If
          Case GetType(Date), GetType(DateTimeOffset), GetType(TimeSpan)

          ' Text filters: a "<>" or "><" prefix means not equal, or NOT LIKE when the text has
          ' "*". A leading "=", "<" or ">" compares. Other text is a prefix LIKE, with "*" turned
          ' into "%".
          Case GetType(String)
            Select Case filter.Length
              Case Is > 1
                'check for filtertype
                Dim sType As String = filter.Substring(0, 2)
                If sType = "<>" OrElse sType = "><" Then
                  If msg.Length > 0 Then msg &= " AND "
                  If InStr(filter, "*") = 0 Then

                    filter = filter.Replace("'", "''")
                    Dim colname = "[" & dgcol.DataPropertyName & "]"
                    ' Fields reported with type name "text" are compared through CONVERT on their
                    ' first 255 characters, because SQL Server cannot use = or <> on the text
                    ' type.
                    If lstDataFieldsRead.Exists(Function(ff As IField) _
                                                  ff.Name.Equals(dgcol.DataPropertyName, StringComparison.OrdinalIgnoreCase) AndAlso
                                                  ff.TypeName.Equals("text", StringComparison.InvariantCultureIgnoreCase)) Then
                      colname = "CONVERT(VarChar(255),SUBSTRING(" & dgcol.DataPropertyName & ",1,255))"
                    End If
                    msg &= "" & colname & " <> '" & filter.Substring(2) & "'"

                  Else
                    ' For example "<>ab*" becomes " NOT [Name] LIKE 'ab%'". The " AND " joiner was
                    ' already added before the branch.
                    filter = filter.Replace("'", "''").Replace("*", "%").Substring(2)
                    If Not filter.EndsWith("%") Then filter = filter & "%"
                    msg &= " NOT [" & dgcol.DataPropertyName & "] LIKE " & "'" & filter & "'"
                  End If
                Else
                  ' check for comp
                  Select Case filter.Substring(0, 1)
                    Case "=", "<", ">"
                      If msg.Length > 0 Then msg &= " AND "
                      Dim colname = "[" & dgcol.DataPropertyName & "]"
                      If lstDataFieldsRead.Exists(Function(ff As IField) _
                                                    ff.Name.Equals(dgcol.DataPropertyName, StringComparison.OrdinalIgnoreCase) AndAlso
                                                    ff.TypeName.Equals("text", StringComparison.InvariantCultureIgnoreCase)) Then
                        colname = "CONVERT(VarChar(255),SUBSTRING(" & dgcol.DataPropertyName & ",1,255))"
                      End If

                      ' For example ">M" becomes "[Name] > 'M'". Only the first character is the
                      ' operator, so ">=M" compares with '=M'.
                      msg &= "" & colname & " " & filter.Substring(0, 1) & " " & "'" & filter.Substring(1).Replace("'", "''") & "'"
                    Case Else
                      ' For example "ab*c" becomes "[Name] LIKE 'ab%c%'", a prefix match with "*"
                      ' as a wildcard.
                      filter = filter.Replace("'", "''").Replace("*", "%")
                      If Not filter.EndsWith("%") Then filter = filter & "%"
                      If msg.Length > 0 Then msg &= " AND "
                      msg &= "" & "[" & dgcol.DataPropertyName & "] LIKE '" & filter & "'"
                  End Select

                End If
              ' With one character, "=" matches NULL or empty text, and any other character
              ' matches values that start with it.
              Case 1 ' begins with
                If msg.Length > 0 Then msg &= " AND "
                filter = filter.Replace("'", "''").Replace("*", "%")
                If filter = "=" Then
                  msg &= "ISNULL([" & dgcol.DataPropertyName & "],'') =''"
                Else
                  If Not filter.EndsWith("%") Then filter = filter & "%"
                  msg &= "[" & dgcol.DataPropertyName & "] " & "LIKE '" & filter & "%'"
                End If

            End Select
        End Select
      End If
    Next
    row = Nothing
    ' Callers pass the result straight to GetData, so the WHERE keyword is added here, and only
    ' when there is a condition.
    If msg.Length > 0 Then msg = "WHERE " & msg

    Return msg
  End Function

  ''' <summary>
  ''' Because of dgvFilter_CurrentCellDirtyStateChanged, this runs on each committed change, so the
  ''' rows follow the filter as it is typed.
  ''' </summary>
  Private Sub dgvFilter_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvFilter.CellValueChanged
    RefreshData()
  End Sub


  Private Sub dgvFilter_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgvFilter.DataError
    ' Handling the event stops the grid from showing its default error dialog for filter cell
    ' values.
    e.Cancel = False
  End Sub

  ''' <summary>
  ''' On opening, the list is filled with an empty entry and the distinct values of the column. Q1
  ''' takes every value, while Q2 takes only values allowed by the other filter cells, leaving out
  ''' the current column. On closing, the items are cleared later by the timer.
  ''' </summary>
  Private Sub cbo_DropDownChange(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.Controls.DropDownChangeEventArgs)
    Dim cbo As DevComponents.DotNetBar.Controls.DataGridViewComboBoxExEditingControl = CType(sender, DevComponents.DotNetBar.Controls.DataGridViewComboBoxExEditingControl)
    If e.Expanded Then
      cbo.Items.Clear()
      cbo.Items.Add("")
      Dim dgCol As Column = TryCast(dgvData.Columns(dgvFilter.CurrentCell.ColumnIndex).Tag, Column)
      Select Case dgCol.SelectionList
        Case Column.SelectionListEnum.Q1
          For Each listItem In _cls.Datasource.GetDistinctColumnValues(Datasource.ViewOriginEnum.Original, dgCol.Name, "")
            cbo.Items.Add(listItem.ToString)
          Next
        Case Column.SelectionListEnum.Q2
          Dim iInvalidColumn As Integer
          ' An unparseable numeric filter elsewhere makes FilterWhere return "", so the list is
          ' then not restricted.
          Dim where As String = FilterWhere(iInvalidColumn, dgvFilter.CurrentCell.ColumnIndex)
          For Each listItem In _cls.Datasource.GetDistinctColumnValues(Datasource.ViewOriginEnum.Original, dgCol.Name, where)
            cbo.Items.Add(listItem.ToString)
          Next
      End Select
    Else
      ' Clearing is put off to the timer tick, so it happens after the close event has returned.
      _timerComboClear.Interval = 10
      _timerComboClear.Start()
    End If
  End Sub

  Private Sub _timerComboClear_Tick(sender As Object, e As EventArgs) Handles _timerComboClear.Tick
    _timerComboClear.Enabled = False
    _timerComboClear.Stop()

    ' The text selection is saved and restored around Items.Clear, so the selection in the typed
    ' filter text is kept.
    Dim cbo As DevComponents.DotNetBar.Controls.DataGridViewComboBoxExEditingControl = CType(dgvFilter.EditingControl, DevComponents.DotNetBar.Controls.DataGridViewComboBoxExEditingControl)
    If cbo IsNot Nothing Then
      Dim start As Integer = cbo.SelectionStart
      Dim length As Integer = cbo.SelectionLength
      cbo.Items.Clear()
      cbo.SelectionStart = start
      cbo.SelectionLength = length
    End If
  End Sub

  Private Sub dgvFilter_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dgvFilter.CurrentCellDirtyStateChanged
    ' Committing at once raises CellValueChanged on each change, for typed text and for dropdown
    ' picks alike.
    If dgvFilter.IsCurrentCellDirty Then dgvFilter.CommitEdit(DataGridViewDataErrorContexts.Commit)
  End Sub

  Private Sub dgvData_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgvData.CellFormatting


    ' Only image cells of icon columns are handled. The row's value under the column name is an
    ' identification that IconList turns into a 32x32 picture, with the blank bitmap as fallback.
    ' Errors are swallowed, so the cell keeps its unformatted value.
    If e.DesiredType Is GetType(System.Drawing.Image) AndAlso TryCast(dgvData.Columns(e.ColumnIndex).Tag, Column).Icon Then

      Dim colname As String = dgvData.Columns(e.ColumnIndex).Name
      Try
        Dim drv As DataRowView = TryCast(dgvData.Rows(e.RowIndex).DataBoundItem, DataRowView)
        If drv.DataView.Table.Columns.Contains(colname) AndAlso drv.Item(colname) IsNot DBNull.Value Then
          Dim identification As String = drv.Item(colname).ToString.Trim
          If Not String.IsNullOrEmpty(identification) Then
            Dim iconItem As Icon = IconList.GetIconByIdentification(identification)
            If iconItem IsNot Nothing Then e.Value = iconItem.Picture(32, 32)

          End If
        End If
        If e.Value Is Nothing Then e.Value = _blankIcon
      Catch ex As Exception
      End Try
    End If

  End Sub

  Private Sub dgvData_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvData.CellMouseDoubleClick
    ' Header double-clicks report row index -1 and are ignored.
    If e.RowIndex >= 0 Then RaiseEvent RowDoubleClick(Me, New RowDoubleClickEventArgs(e.RowIndex))
  End Sub

  Private Sub dgvData_ColumnDisplayIndexChanged(sender As Object, e As DataGridViewColumnEventArgs) Handles dgvData.ColumnDisplayIndexChanged
    Try
      If Not _stoplayout Then
        ' Copies the new column position to the filter column with the same index, then aligns its
        ' scroll offset.
        dgvFilter.Columns(e.Column.Index).DisplayIndex = e.Column.DisplayIndex
        dgvFilter.HorizontalScrollingOffset = dgvData.HorizontalScrollingOffset
      End If
    Catch ex As Exception

    End Try
  End Sub

  Private Sub dgvData_ColumnWidthChanged(sender As Object, e As DataGridViewColumnEventArgs) Handles dgvData.ColumnWidthChanged
    Try
      If Not _stoplayout Then
        ' The data grid's scroll offset is saved before the filter column is resized and restored
        ' afterward.
        Dim pos = dgvData.HorizontalScrollingOffset
        dgvFilter.Columns(e.Column.Index).Width = e.Column.Width
        dgvData.HorizontalScrollingOffset = pos
      End If
    Catch ex As Exception

    End Try
  End Sub

  Private Sub dgvData_Scroll(sender As Object, e As ScrollEventArgs) Handles dgvData.Scroll
    Try
      If Not _stoplayout Then dgvFilter.HorizontalScrollingOffset = dgvData.HorizontalScrollingOffset
    Catch ex As Exception

    End Try
  End Sub

  Private Sub dgvData_SizeChanged(sender As Object, e As EventArgs) Handles dgvData.SizeChanged
    Try
      FitDataGridWidth()
    Catch ex As Exception

    End Try
  End Sub

  Private Sub dgvFilter_ColumnWidthChanged(sender As Object, e As DataGridViewColumnEventArgs) Handles dgvFilter.ColumnWidthChanged
    Try
      If Not _stoplayout Then
        Dim pos = dgvData.HorizontalScrollingOffset
        dgvData.Columns(e.Column.Index).Width = e.Column.Width
        dgvData.HorizontalScrollingOffset = pos
      End If
    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' Unlike the other copying handlers, this one also runs while _stoplayout is set.
  ''' </summary>
  Private Sub dgvFilter_Scroll(sender As Object, e As ScrollEventArgs) Handles dgvFilter.Scroll
    Try
      dgvData.HorizontalScrollingOffset = dgvFilter.HorizontalScrollingOffset
    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' A header click in the filter grid sorts the data grid by the column with the same index. The
  ''' direction is Ascending only when the filter grid reports Ascending, and Descending otherwise.
  ''' </summary>
  Private Sub dgvFilter_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvFilter.ColumnHeaderMouseClick
    Dim direction As System.ComponentModel.ListSortDirection
    If dgvFilter.SortOrder = SortOrder.Ascending Then
      direction = System.ComponentModel.ListSortDirection.Ascending
    Else
      direction = System.ComponentModel.ListSortDirection.Descending
    End If
    dgvData.Sort(dgvData.Columns(e.ColumnIndex), direction)
  End Sub

  Private Sub dgvFilter_ColumnDisplayIndexChanged(sender As Object, e As DataGridViewColumnEventArgs) Handles dgvFilter.ColumnDisplayIndexChanged
    Try
      If Not _stoplayout Then
        dgvData.Columns(e.Column.Index).DisplayIndex = e.Column.DisplayIndex
        dgvData.HorizontalScrollingOffset = dgvFilter.HorizontalScrollingOffset
      End If
    Catch ex As Exception

    End Try
  End Sub

  Private Sub FitDataGridWidth()
    Try
      ' Controls(1) is taken as the data grid's vertical scroll bar. While it shows, the filter
      ' grid is 17 pixels narrower so its columns line up with the data columns.
      If dgvData.Controls(1).Visible Then
        dgvFilter.Width = dgvData.Width - 17
      Else
        dgvFilter.Width = dgvData.Width
      End If
    Catch ex As Exception

    End Try
  End Sub

  Private Sub dgvData_MouseDown(sender As Object, e As MouseEventArgs) Handles dgvData.MouseDown

    Dim hti As DataGridView.HitTestInfo = dgvData.HitTest(e.X, e.Y)
    ' Only a press on a cell arms a drag; other presses disarm it.
    If hti.Type = DataGridViewHitTestType.Cell Then
      ' remember drag position
      Dim dragsize As Size = SystemInformation.DragSize
      dragsize.Width *= 4
      dragsize.Height *= 4
      _dragBoxFromMouseDown = New Rectangle(New Point(CInt(e.X - dragsize.Width / 2.0), CInt(e.Y - dragsize.Height / 2.0)), dragsize)
      _dragRowindex = hti.RowIndex

    Else
      _dragBoxFromMouseDown = Rectangle.Empty
    End If

  End Sub

  Private Sub dgvData_MouseUp(sender As Object, e As MouseEventArgs) Handles dgvData.MouseUp
    _dragBoxFromMouseDown = Rectangle.Empty
    _dragRowindex = -1
  End Sub

  Private Sub dgvData_MouseMove(sender As Object, e As MouseEventArgs) Handles dgvData.MouseMove
    ' A drag starts only while the left button is held, a drag box is armed, the pointer has left
    ' the box and a row was recorded.
    If (e.Button And MouseButtons.Left) = MouseButtons.Left AndAlso _dragBoxFromMouseDown <> Rectangle.Empty And Not _dragBoxFromMouseDown.Contains(e.X, e.Y) AndAlso _dragRowindex >= 0 Then

      ' The payload holds the class Guid and the dragged row's index value, serialized by
      ' DragDropSer and stored under the full type name of DragDropClass.
      Dim db As DragDropClass = New DragDropClass(_cls.Guid, TryCast(dgvData.Rows(_dragRowindex).DataBoundItem, DataRowView).Item(_cls.Datasource.Index).ToString)
      Dim da As New DataObject
      da.SetData(GetType(DragDropClass).ToString, DragDropClass.DragDropSer(db))

      DoDragDrop(da, DragDropEffects.Link)
    End If
  End Sub

  Private Sub dgvData_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvData.SelectionChanged
    RaiseEvent RowChange(Me, New EventArgs)
  End Sub

  ''' <summary>
  ''' Focused grids show the system highlight for selected rows, and unfocused grids show light gray
  ''' (see FilterGrid_Leave).
  ''' </summary>
  Private Sub FilterGrid_Enter(sender As Object, e As EventArgs) Handles Me.Enter
    dgvData.DefaultCellStyle.SelectionBackColor = SystemColors.Highlight
    dgvData.DefaultCellStyle.SelectionForeColor = SystemColors.HighlightText
  End Sub

  Private Sub FilterGrid_Leave(sender As Object, e As EventArgs) Handles Me.Leave
    dgvData.DefaultCellStyle.SelectionBackColor = Color.LightGray
    dgvData.DefaultCellStyle.SelectionForeColor = SystemColors.ControlText
  End Sub

  ''' <summary>
  ''' The layout menu items all work on dgvData under _gridSaveName.
  ''' </summary>
  Private Sub miSave_Click(sender As Object, e As EventArgs) Handles miSave.Click
    GridUtil.Save(dgvData, _gridSaveName)

  End Sub

  Private Sub miLoad_Click(sender As Object, e As EventArgs) Handles miLoad.Click
    GridUtil.Load(dgvData, _gridSaveName)
  End Sub

  Private Sub miDelete_Click(sender As Object, e As EventArgs) Handles miDelete.Click
    ' The delete asks first, and No is the default button.
    Dim answer = MsgBox(My.Resources.Language.Msg_DeleteColumnsOrder, CType(CInt(MsgBoxStyle.YesNo) + CInt(MsgBoxStyle.Question) + CInt(MsgBoxStyle.DefaultButton2), MsgBoxStyle), My.Resources.Language.Global_Title)
    If answer = MsgBoxResult.Yes Then
            GridUtil.Delete(dgvData, _gridSaveName)
        End If
    End Sub

  Private Sub miStandard_Click(sender As Object, e As EventArgs) Handles miStandard.Click
    GridUtil.Standard(dgvData, _gridSaveName)
  End Sub

  Public Event RowChange(sender As Object, e As EventArgs)
  Public Event RowDoubleClick(sender As Object, e As RowDoubleClickEventArgs)
  ''' <summary>
  ''' RowIndex is the index of the row in dgvData at the moment of the double-click.
  ''' </summary>
  Public Class RowDoubleClickEventArgs
    Inherits EventArgs

    Public ReadOnly RowIndex As Integer

    Friend Sub New(ByVal index As Integer)
      Me.RowIndex = index
    End Sub
  End Class

End Class
