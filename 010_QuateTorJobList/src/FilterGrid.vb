' Shows job data in a data grid with a one-row filter grid above it, whose cells hold per-column
' filter text. Initialize rebuilds the data columns from the given column definitions, binds a
' sorted view, creates one filter column per data column in the same order, and restores the
' previous selection by key. Each edit in a filter cell is committed at once and calls
' RefreshData. RefreshData turns the filter row into a RowFilter expression through FilterWhere
' and builds the sort through GetSort. The shared _stoplayout flag silences relayed selection
' events and the width, order and scroll mirroring between the grids while either grid is rebuilt.
Imports System.ComponentModel
Imports System.Linq

''' <summary>
''' Datagrid mit schaltbarem Filter
''' </summary>
<ToolboxBitmap(GetType(DataGridView))>
Public Class FilterGrid

    ''' <summary>
    ''' Starts True, so the mirroring handlers and the SelectionChanged relay do nothing until
    ''' Initialize has built both grids. Every rebuild sets it again and clears it afterwards.
    ''' </summary>
    Private _stoplayout As Boolean = True
    ''' <summary>
    ''' Job list column definitions from the last Initialize. They decide which parameter columns
    ''' are shown, and GetSort reads them to build the sort order.
    ''' </summary>
    Private _columns As List(Of Column) = Nothing
    ''' <summary>
    ''' Picks the primary key field, the extra server columns, the delete behaviour and whether
    ''' duplication is possible.
    ''' </summary>
    Private _dataType As DataType = DataType.JobList
    ''' <summary>
    ''' User name compared case-insensitively in CellFormatting to highlight that user's outstanding
    ''' jobs.
    ''' </summary>
    Private _user As String = ""

#Region "Public Events"

    ''' <summary>
    ''' Relays the data grid's selection changes unless _stoplayout is set. Rebuilds raise it once
    ''' themselves instead of once per row.
    ''' </summary>
    Public Event SelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Raised after completed jobs are deleted, because that path does not remove the rows from the
    ''' grid itself.
    ''' </summary>
    Public Event NeedRefresh(ByVal sender As Object, ByVal e As EventArgs)

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Daten neu laden
    ''' </summary>
    ''' <param name="colsJobList">Gitterspalten</param>
    ''' <param name="rs">Daten</param>
    ''' <param name="datatype">Art der Datentabelle</param>
    Public Sub Initialize(ByVal colsJobList As List(Of Column), colsQuateTorServer As List(Of ColumnQuateTorServer), ByVal rs As DataTable, ByVal datatype As DataType, user As String)

        'Hilfsvariablen
        Dim priKey As Object

        'Einstellungen setzen
        _dataType = datatype
        ' Set before any column is cleared, so the width, display index and scroll handlers don't
        ' touch filter columns that are about to be replaced.
        _stoplayout = True

        _columns = colsJobList
        _user = user

        'Unique key
        priKey = IIf(_dataType = FilterGrid.DataType.JobList, "GUID", "JobLlist_Job_Id")
        'Selektierte Zeilen sichern (DatenID)
        Dim sel As List(Of Object) = dgvData.SelectedRows.Cast(Of Object)().Select(Function(row) DirectCast(row, DataGridViewRow)).Select(Function(row) TryCast(TryCast(row.DataBoundItem, DataRowView).Row(0), DataRow).Item(priKey)).ToList

        'Suspend
        dgvData.SuspendLayout()

        'Spalten neu erzeugen (Data)
        dgvData.Columns.Clear()

        'Select according to datatype
        Select Case _dataType
            ' Only outstanding and completed jobs get the server columns, and these come before
            ' the job list parameter columns. A definition whose Field is not in the table is
            ' skipped rather than bound to a missing column.
            Case FilterGrid.DataType.OutstandingJob, FilterGrid.DataType.CompletedJob
                For Each col As ColumnQuateTorServer In colsQuateTorServer
                    If rs.Columns.Contains(col.Field) Then
                        ' The column is named after its field, which is the name CellFormatting
                        ' matches (e.g. JobLlist_Job_State). Tag keeps the definition for callers.
                        Dim newColumn As New DataGridViewTextBoxColumn With {.HeaderText = col.Name, .DataPropertyName = col.Field, .ReadOnly = True, .Name = col.Field, .SortMode = DataGridViewColumnSortMode.Automatic, .Tag = col}
                        dgvData.Columns.Add(newColumn)
                    End If
                Next
        End Select

        'Sort
        Dim qry = From c In _columns Where c.Order >= 0 AndAlso c.Visible Order By c.Order

        ' Only visible definitions with Order of zero or more are shown, in ascending Order. A
        ' definition named Priority binds to the table column JobList_Column_Parameter_Priority.
        For Each col As Column In qry
            Dim newColumn As New DataGridViewTextBoxColumn With {.HeaderText = col.Name, .DataPropertyName = "JobList_Column_Parameter_" & col.Name, .ReadOnly = True, .Name = col.Name, .SortMode = DataGridViewColumnSortMode.Automatic, .Tag = col}
            dgvData.Columns.Add(newColumn)
        Next

        'Daten in das Grid übertragen
        Dim v As New DataView(rs) With {.Sort = GetSort()}
        ' Auto-generation is turned off so that only the columns built above appear, and not every
        ' column of the table.
        dgvData.AutoGenerateColumns = False
        dgvData.DataSource = v

        'Spaltenbreite ermitteln
        dgvData.ColumnHeadersVisible = True
        ' Headers are turned on only while sizing so that header text counts toward column width.
        ' They are then hidden, because the filter grid above shows the header texts and its
        ' header clicks sort this grid.
        dgvData.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
        dgvData.ColumnHeadersVisible = False

        ' A rebuild resets any typed filter: the new DataView carries only the sort, and the
        ' filter row below is recreated empty.
        dgvData.ResumeLayout()


        'Suspend
        ' Rows first: Mono's Columns.Clear fails while the filter row holds the current cell.
        dgvFilter.Rows.Clear()
        ' Filter column i must match data column i, because the filter and width code look up the
        ' counterpart by index.
        dgvFilter.Columns.Clear()

        'Spalten neu erzeugen (Filter)
        For Each gridColumn As DataGridViewColumn In dgvData.Columns
            ' Visibility, width and display index are copied so that each filter cell sits exactly
            ' above its data column.
            Dim filter As New DataGridViewTextBoxColumn With {.Name = "filter" & gridColumn.Name, .HeaderText = gridColumn.HeaderText, .Visible = gridColumn.Visible, .Width = gridColumn.Width, .DisplayIndex = gridColumn.DisplayIndex}
            dgvFilter.Columns.Add(filter)
        Next

        'Filterzeile anfügen
        dgvFilter.Rows.Add()

        'Restore selection
        _stoplayout = False

        ' Rows are compared by the primary key field of the DataRow held in the first column of
        ' each bound row. Rows whose key was selected before the rebuild are selected again.
        If dgvData.RowCount > 0 Then
            If sel.Count > 0 Then
                Try
                    ' The flag stays set while rows are selected one by one, so a single
                    ' SelectionChanged is raised afterwards. Any failure during the restore is
                    ' swallowed.
                    _stoplayout = True
                    dgvData.ClearSelection()
                    For Each row As DataGridViewRow In dgvData.Rows
                        If sel.Contains(TryCast(TryCast(row.DataBoundItem, DataRowView).Row(0), DataRow).Item(priKey)) Then
                            row.Selected = True
                        End If
                    Next
                Catch ex As Exception
                Finally
                    _stoplayout = False
                End Try
                RaiseEvent SelectionChanged(Me, New EventArgs)
            Else
                ' With no previous selection, the first row becomes current at the first displayed
                ' column.
                dgvData.CurrentCell = dgvData.Rows(0).Cells(dgvData.FirstDisplayedCell.ColumnIndex)
                RaiseEvent SelectionChanged(Me, New EventArgs)
            End If
        End If

        ' The filter grid width must follow the data grid again after the rebuild.
        FitDataGridWidth()
    End Sub

    ''' <summary>
    ''' The three properties expose the inner data grid directly. Browsable(False) hides them from
    ''' the designer's property window.
    ''' </summary>
    <Browsable(False)>
    Public ReadOnly Property CurrentRow() As DataGridViewRow
        Get
            Return dgvData.CurrentRow
        End Get
    End Property

    <Browsable(False)>
    Public ReadOnly Property SelectedRows() As DataGridViewSelectedRowCollection
        Get
            Return dgvData.SelectedRows
        End Get
    End Property

    <Browsable(False)>
    Public ReadOnly Property Columns() As DataGridViewColumnCollection
        Get
            Return dgvData.Columns
        End Get
    End Property

    ''' <summary>
    ''' Selektierte Zeile löschen
    ''' </summary>
    Public Sub DeleteSelected()

        'Art des Gitters überprüfen
        Select Case _dataType
            ' Job list rows are deleted in the data table and persisted through
            ' JobList.WriteJobList. Rows leave the grid only when that write reports success.
            Case DataType.JobList
                Dim table As DataTable = Nothing
                'Liste aller entfernten Zeilen
                Dim removedRows As New List(Of DataGridViewRow)
                'Löschen
                For Each row In dgvData.SelectedRows.Cast(Of Object).Select(Function(rowView) DirectCast(rowView, DataGridViewRow)).ToList
                    'Zeile löschen
                    removedRows.Add(row)
                    ' The Row column of each bound row holds the source DataRow. The table of the
                    ' first selected row is the one that is written back.
                    Dim dr As DataRow = TryCast(row.DataBoundItem, DataRowView).Row("Row")
                    If table Is Nothing Then table = dr.Table
                    ' Delete only marks the row, so WriteJobList receives the pending deletions of
                    ' the whole table.
                    dr.Delete()
                Next
                'Waren die Änderungen erfolgreich?
                'Einzelzeilen entfernen
                If JobList.WriteJobList(table) Then
                    ' Removing grid rows changes the selection. The flag suppresses those events,
                    ' and the Finally block raises exactly one SelectionChanged even if a removal
                    ' fails.
                    Try
                        _stoplayout = True
                        For Each rowView In removedRows
                            dgvData.Rows.Remove(rowView)
                        Next
                    Catch ex As Exception
                    Finally
                        _stoplayout = False
                        RaiseEvent SelectionChanged(Me, New EventArgs)
                    End Try
                End If
            ' Completed jobs are deleted by GUID through JobList.DeleteJobs. Outstanding jobs fall
            ' through both cases and nothing is deleted.
            Case DataType.CompletedJob
                Dim delRows As List(Of String) = dgvData.SelectedRows.Cast(Of Object).Select(Function(rowView) DirectCast(rowView, DataGridViewRow)).Select(Function(rowView) TryCast(TryCast(rowView.DataBoundItem, DataRowView).Row("Row"), DataRow).Item("GUID").ToString()).ToList
                JobList.DeleteJobs(delRows)
                RaiseEvent NeedRefresh(Me, New EventArgs)
        End Select

    End Sub

    ''' <summary>
    ''' Lines duplizieren (mit neuer GUID)
    ''' </summary>
    Public Function DuplicateSelected() As List(Of String)

        'Hilfsvariablen
        Dim guids As New List(Of String)

        'Nur Jobliste!
        Select Case _dataType
            ' Duplication runs only for the job list. For any other type an empty list is
            ' returned.
            Case DataType.JobList
                Dim columnList As String = String.Empty
                'Spalten der Tabelle zusammenstellen
                For Each tableColumn As DataColumn In CType(TryCast(dgvData.SelectedRows(0).DataBoundItem, DataRowView).Row("Row"), DataRow).Table.Columns
                    ' The list is built from the columns of the first selected row's source table,
                    ' e.g. GUID and Name give ",[GUID]='{0}',[Name]". That becomes
                    ' "[GUID]='{0}',[Name]" once the leading comma is cut.
                    columnList &= ",[" & tableColumn.ColumnName & "]"
                    'GUID?
                    If tableColumn.ColumnName.Equals("GUID", StringComparison.OrdinalIgnoreCase) Then columnList &= "='{0}'"
                Next
                ' Drops the leading comma added before the first column.
                columnList = columnList.Substring(1)
                'Für alle selektierten Dateien Insert-Statement ausführen
                'Dieses Vorgehen ist notwendig, weil einerseits die 
                'Spalten der SQL-Tabelle übernommen werden müssen (Codetabellen-Statement),
                'andererseits auch die nicht via Format-Optionen einsehbaren Spalten.
                For Each row As DataGridViewRow In dgvData.SelectedRows.Cast(Of Object).Select(Function(rowView) DirectCast(rowView, DataGridViewRow)).ToList
                    ' The quotes in the old GUID are doubled before it is put into the WHERE
                    ' literal.
                    Dim oldGuid As Object = TryCast(TryCast(row.DataBoundItem, DataRowView).Row("Row"), DataRow).Item("GUID")
                    ' A new key such as {1A2B...} is built in upper case inside braces.
                    Dim newGuid As String = "{" & Guid.NewGuid.ToString.ToUpper & "}"
                    ' Only the {0} placeholder after GUID is filled, so every other column is
                    ' copied unchanged from the source row. The GUID position receives the new
                    ' literal. The statement lists no target columns, so the source table's column
                    ' order has to match JobList_Files.
                    Dim columnList2 As String = String.Format(columnList, newGuid)
                    guids.Add(newGuid)
                    'SQL-Statement zusammensetzen 
                    Dim sql As String = String.Format("INSERT INTO {0} SELECT {1} FROM {0} WHERE [{2}] = '{3}'", "JobList_Files", columnList2, "GUID", oldGuid.ToString.Replace("'", "''"))
                    'Statement ausführen
                    Dim result = JobListSettings.Datasource.Execute(sql, True)
                    ' Each new GUID is added to the result before its statement runs. The loop
                    ' stops at the first Execute result of -2.
                    If result = -2 Then Exit For
                Next
        End Select

        'Liste der eingefügten Zeilen zurückliefern
        Return guids

    End Function

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Sortierfolge gemäss gewählter Spalte
    ''' </summary>
    Private Function GetSort() As String

        'Hilfsvariablen
        Dim sort As String = ""

        'Join columns
        Dim qry = From c In _columns Where c.SortOrder > 0 AndAlso c.Visible Order By c.SortOrder

        'Sort string
        For Each col In qry
            ' Visible columns with a SortOrder above zero are joined in SortOrder order. A (1,
            ' Desc) and B (2, Asc) give "[JobList_Column_Parameter_A] DESC,
            ' [JobList_Column_Parameter_B] ASC".
            Dim s As String = "[JobList_Column_Parameter_" & col.Name & "]" + IIf(col.SortType = Column.SortTypeEnum.Desc, " DESC", " ASC")
            If sort.Length > 0 Then sort &= ", "
            sort &= s
        Next

        ' An empty string means the view is left unsorted.
        Return sort

    End Function

    ''' <summary>
    ''' Filterausdruck
    ''' </summary>
    Private Function FilterWhere(ByRef invalidColumn As Integer, Optional ByVal ignoreColumn As Integer = -1) As String

        'Invalid column
        invalidColumn = -1

        'Filterausdruck
        Dim filter As String = ""

        'Datasource
        Dim data As DataTable

        'Get datatable
        data = TryCast(dgvData.DataSource, DataTable)
        ' Initialize binds a DataView and RefreshData binds the table itself. Both cases therefore
        ' lead to the same DataTable, whose column types decide how each filter is parsed.
        If data Is Nothing Then data = TryCast(dgvData.DataSource, DataView).Table

        'Values
        Dim row As DataGridViewRow = dgvFilter.Rows(0)

        'Spalten durchlaufen
        For Each gridColumn As DataGridViewColumn In dgvData.Columns
            'Hilfsvariable
            Dim value As String = ""
            'Wert
            If (row.Cells(gridColumn.Index).Value IsNot Nothing) Then value = row.Cells(gridColumn.Index).Value.ToString.Trim
            'Leerer Wert?
            If value <> String.Empty AndAlso ignoreColumn <> gridColumn.Index AndAlso gridColumn.DataPropertyName.Length > 0 Then

                'Spaltentyp ermitteln
                Dim colType As Type = data.Columns(gridColumn.DataPropertyName).DataType

                'Typ erraten
                If colType Is GetType(Object) Then
                    ' For columns typed Object, the runtime type of the first row value that is
                    ' neither Object nor DBNull is used. If all values are DBNull, or there are no
                    ' rows, no case below matches and the column adds no condition.
                    If data.Rows.Count > 0 Then
                        For Each rrow As DataRow In data.Rows
                            colType = rrow.Item(gridColumn.DataPropertyName).GetType
                            If colType IsNot GetType(Object) AndAlso Not colType.Name.Equals("DBNull", StringComparison.OrdinalIgnoreCase) Then Exit For
                        Next
                    End If
                End If

                'Spaltentyp testen
                Select Case colType
                    'Boolean
                    Case GetType(Boolean), GetType(XElement)
                    'Numeric
                    Case GetType(Decimal), GetType(Single), GetType(Double), GetType(Int16), GetType(Int32), GetType(Int64)
                        'Vergleichsoperator ermitteln
                        Dim op As String = "="
                        ' Boolean, XML and date-like columns fall through empty cases and never
                        ' add a condition. Numeric text may start with =, <, >, <> or ><, and both
                        ' of the last two mean <>.
                        If value.Length > 0 Then
                            ' A single character is checked on its own. Otherwise the first two
                            ' characters are tested for a two-character operator before a
                            ' one-character one.
                            Dim ops As String = value.Substring(0, IIf(value.Length = 1, 1, 2))
                            If ops = "<>" OrElse ops = "><" Then
                                op = "<>"
                                value = value.Substring(2)
                            Else
                                ' Text without a leading operator keeps "=". For example, ">5"
                                ' gives op ">" and value "5".
                                Dim opp As String = value.Substring(0, 1)

                                If opp = "=" OrElse opp = "<" OrElse opp = ">" Then
                                    op = value.Substring(0, 1)
                                    value = value.Substring(1)
                                End If
                            End If
                            'Test ob alles numerisch ist
                            Try
                                'Check
                                If value.Length > 0 Then
                                    'Check data
                                    value = Convert.ChangeType(Convert.ChangeType(value, data.Columns(gridColumn.DataPropertyName).DataType, Globalization.CultureInfo.CurrentCulture), GetType(String), Globalization.CultureInfo.InvariantCulture)
                                    ' The value is parsed in the current culture as the column
                                    ' type and written back in invariant culture. In a
                                    ' comma-decimal culture, "1,5" on a Decimal column becomes
                                    ' "1.5". Parse or IsNumeric failure reports this column's
                                    ' index and returns an empty filter.
                                    If Not IsNumeric(value) Then
                                        'Jump out
                                        invalidColumn = gridColumn.Index
                                        Return ""
                                    End If
                                End If
                            Catch ex As Exception
                                invalidColumn = gridColumn.Index
                                Return ""
                            End Try
                            'Wert definiert?
                            If value.Length > 0 Then
                                If filter.Length > 0 Then filter &= " AND "
                                ' ">5" produces "[col] > 5". Every further condition is joined
                                ' with AND.
                                filter &= "[" & gridColumn.DataPropertyName & "] " & op & " " & value
                            ElseIf op = "=" Then
                                If filter.Length > 0 Then filter &= " AND "
                                ' A bare "=" leaves an empty value and produces an IS NULL test. A
                                ' bare "<" or ">" adds nothing.
                                filter &= "[" & gridColumn.DataPropertyName & "] IS NULL "
                            End If
                        End If
                    'Date
                    Case GetType(Date), GetType(DateTimeOffset), GetType(TimeSpan)
                    'String
                    Case GetType(String)
                        ' String filters use LIKE with * turned into %, and every quote is
                        ' doubled.
                        Select Case value.Length
                            Case Is > 1
                                Dim ops As String = value.Substring(0, 2)
                                ' "<>x" gives "[col] <> 'x'". "<>x*" gives "NOT [col] LIKE 'x%'",
                                ' and a trailing % is added if missing.
                                If ops = "<>" OrElse ops = "><" Then
                                    If filter.Length > 0 Then filter &= " AND "
                                    If InStr(value, "*") = 0 Then
                                        value = value.Replace("'", "''")
                                        filter &= "[" & gridColumn.DataPropertyName & "] <> '" & value.Substring(2) & "'"
                                    Else
                                        value = value.Replace("'", "''").Replace("*", "%").Substring(2)
                                        If Not value.EndsWith("%") Then value &= "%"
                                        filter &= " NOT [" & gridColumn.DataPropertyName & "] LIKE '" & value & "'"
                                    End If
                                Else
                                    Dim opp As String = value.Substring(0, 1)

                                    ' "=abc", "<m" or ">m" compare with the operator against the
                                    ' rest of the text, e.g. ">m" gives "[col] > 'm'".
                                    If opp = "=" OrElse opp = "<" OrElse opp = ">" Then
                                        If filter.Length > 0 Then filter &= " AND "
                                        filter &= "[" & gridColumn.DataPropertyName & "] " & value.Substring(0, 1) & " '" & value.Substring(1).Replace("'", "''") & "'"
                                    Else
                                        ' Plain text is a prefix match: "ab*c" gives "[col] LIKE
                                        ' 'ab%c%'".
                                        value = value.Replace("'", "''").Replace("*", "%")
                                        If Not value.EndsWith("%") Then value &= "%"
                                        If filter.Length > 0 Then filter &= " AND "
                                        filter &= "[" & gridColumn.DataPropertyName & "] LIKE '" & value & "'"
                                    End If
                                End If
                            Case 1
                                If filter.Length > 0 Then filter &= " AND "
                                value = value.Replace("'", "''").Replace("*", "%")
                                ' A lone "=" matches rows whose value is null or empty. Any other
                                ' single character becomes a prefix LIKE.
                                If value = "=" Then
                                    filter &= "ISNULL([" & gridColumn.DataPropertyName & "],'') =''"
                                Else
                                    If Not value.EndsWith("%") Then value &= "%"
                                    filter &= "[" & gridColumn.DataPropertyName & "] LIKE '" & value & "%'"
                                End If
                        End Select
                End Select
            End If
        Next

        row = Nothing

        'Rückgabe
        FilterWhere = filter

    End Function

    ''' <summary>
    ''' Each committed change in a filter cell reapplies the filter.
    ''' </summary>
    Private Sub dgvFilter_CellValueChanged(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvFilter.CellValueChanged
        'Daten abfragen
        RefreshData()
    End Sub

    ''' <summary>
    ''' Cancel is False, so the grid does not hold the cell in edit after a data error.
    ''' </summary>
    Private Sub dgvFilter_DataError(sender As Object, e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgvFilter.DataError
        e.Cancel = False
    End Sub

    ''' <summary>
    ''' Committing as soon as the cell becomes dirty raises CellValueChanged while the user types.
    ''' Without it the filter would apply only when the cell is left.
    ''' </summary>
    Private Sub dgvFilter_CurrentCellDirtyStateChanged(sender As Object, e As System.EventArgs) Handles dgvFilter.CurrentCellDirtyStateChanged
        If dgvFilter.IsCurrentCellDirty Then
            dgvFilter.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    ''' <summary>
    ''' The filter grid's own SortOrder gives the direction. Anything other than Ascending sorts the
    ''' data grid descending by the column at the clicked index.
    ''' </summary>
    Private Sub dgvFilter_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvFilter.ColumnHeaderMouseClick
        'Hilfsvariablen
        Dim direction As System.ComponentModel.ListSortDirection
        'Sortierrichtung
        If dgvFilter.SortOrder = SortOrder.Ascending Then
            direction = System.ComponentModel.ListSortDirection.Ascending
        Else
            direction = System.ComponentModel.ListSortDirection.Descending
        End If

        'Gitter sortieren
        dgvData.Sort(dgvData.Columns(e.ColumnIndex), direction)

    End Sub

    ''' <summary>
    ''' Reapplies the sort and filter to the bound table, keeps the selection where possible and
    ''' keeps the filter column widths in line.
    ''' </summary>
    Private Sub RefreshData()

        ' The static flag persists between calls. It makes calls raised from inside this method
        ' return at once, e.g. through EndEdit or changes to the current cell.
        Static busy As Boolean

        'Nur falls nicht selbst getriggert
        If busy Then Exit Sub

        busy = True

        'Änderung akzeptieren
        dgvFilter.EndEdit()

        'Ohne Error?
        Dim invalidColumn As Integer = 0
        ' FilterWhere first sets invalidColumn to -1. Any other value is the index of a filter
        ' cell whose text could not be parsed.
        Dim filter As String = FilterWhere(invalidColumn)

        ' For invalid input, the focus moves to the bad cell. The cell enters edit mode, or its
        ' editing TextBox undoes back to the last accepted text, and the control beeps without
        ' refiltering.
        If invalidColumn >= 0 Then
            dgvFilter.CurrentCell = dgvFilter.Rows(0).Cells(invalidColumn)
            If Not dgvFilter.IsCurrentCellInEditMode Then
                dgvFilter.BeginEdit(True)
            Else
                DirectCast(dgvFilter.EditingControl, TextBox).Undo() : DirectCast(dgvFilter.EditingControl, TextBox).ClearUndo() : If Not DirectCast(dgvFilter.EditingControl, TextBox).Focused Then DirectCast(dgvFilter.EditingControl, TextBox).Focus()
            End If
            Beep()
        Else
            ' Clearing the undo buffer after a valid filter means a later Undo only returns to
            ' this accepted text. Mono's EndEdit above leaves edit mode, so there may be no editing
            ' control.
            TryCast(dgvFilter.EditingControl, TextBox)?.ClearUndo()

            'Datasource
            Dim data As DataTable
            Dim selectionDiffers As Boolean
            Dim col As DataGridViewColumn
            Dim selGUID As List(Of Object)

            'Get datatable
            data = TryCast(dgvData.DataSource, DataTable)
            If data Is Nothing Then data = TryCast(dgvData.DataSource, DataView).Table

            ' The table comes from either a DataTable or a DataView source.
            If Not data Is Nothing Then

                'Start layout
                _stoplayout = True

                Try

                    ' Same key choice as Initialize. The selection is saved before the view
                    ' changes so it can be compared afterwards.
                    Dim priKey As Object = IIf(_dataType = DataType.JobList, "GUID", "JobLlist_Job_Id")

                    'Selektierte Zeilen sichern (Item(0))
                    Dim sel As List(Of Object) = dgvData.SelectedRows.Cast(Of Object)().Select(Function(row) DirectCast(row, DataGridViewRow)).Select(Function(row) TryCast(TryCast(row.DataBoundItem, DataRowView).Row(0), DataRow).Item(priKey)).ToList

                    'Datenfilter ausführen
                    data.DefaultView.Sort = GetSort()
                    ' The sort and filter are set on the table's DefaultView. The grid is then
                    ' bound to the table, which shows through that view, and this replaces the
                    ' separate DataView created by Initialize.
                    data.DefaultView.RowFilter = filter

                    'Suspend
                    dgvData.SuspendLayout()

                    'Daten in das Grid übertragen
                    dgvData.AutoGenerateColumns = False
                    dgvData.DataSource = data

                    'Spaltenbreite ermitteln
                    dgvData.ColumnHeadersVisible = True
                    dgvData.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
                    dgvData.ColumnHeadersVisible = False

                    'Syncronise columns
                    For Each col In dgvData.Columns
                        ' Filter column i is assumed to be the counterpart of data column i, as
                        ' Initialize built them.
                        dgvFilter.Columns(col.Index).Width = col.Width
                    Next

                    'Selektierte Zeilen wiederherstellen
                    selectionDiffers = False
                    ' The saved keys are reselected. selectionDiffers turns true if the count or
                    ' membership changed, for example when the filter hid a selected row.
                    If sel.Count > 0 Then
                        dgvData.ClearSelection()
                        For Each row As DataGridViewRow In dgvData.Rows
                            If sel.Contains(TryCast(TryCast(row.DataBoundItem, DataRowView).Row(0), DataRow).Item(priKey)) Then
                                row.Selected = True
                            End If
                        Next
                        'GUID einsammeln
                        selGUID = New List(Of Object)
                        selGUID = dgvData.SelectedRows.Cast(Of Object)().Select(Function(row) DirectCast(row, DataGridViewRow)).Select(Function(row) TryCast(TryCast(row.DataBoundItem, DataRowView).Row(0), DataRow).Item(priKey)).ToList
                        'Übereinstimmung hergestellt?
                        If sel.Count <> selGUID.Count Then
                            selectionDiffers = True
                        Else
                            For Each selKey In selGUID
                                If Not sel.Contains(selKey) Then
                                    selectionDiffers = True : Exit For
                                End If
                            Next
                        End If

                    Else
                        ' With nothing selected before, the change is always reported.
                        selectionDiffers = True
                    End If

                    'No rows selected?
                    If dgvData.SelectedRows.Count = 0 AndAlso dgvData.RowCount > 0 Then
                        ' Selecting the first row happens while _stoplayout is still set, so it is
                        ' not relayed by itself.
                        dgvData.Rows(0).Selected = True
                    End If

                    'Clear refresh flag
                    _stoplayout = False

                    'Resume
                    dgvData.ResumeLayout()

                    ' SelectionChanged is raised for an empty view or a changed selection. An
                    ' unchanged selection raises nothing, because the events during rebinding were
                    ' suppressed.
                    dgvData.Refresh()

                    'Mindestens einmal feuern zwecks Bearbeitung der sich ändernden Formularoberfläche!
                    If data.DefaultView.Count = 0 OrElse selectionDiffers Then RaiseEvent SelectionChanged(Me, New EventArgs)

                Catch ex As Exception
                    _stoplayout = False
                    Throw ex
                End Try
            Else
                'TextBox als nächstes fokussieren
                dgvFilter.Focus() : Beep()
            End If
        End If

        FitDataGridWidth()

        ' busy is reset only at the end of a normal pass.
        busy = False

    End Sub

    ''' <summary>
    ''' Replaces the filter row with an empty one and refreshes, which removes every filter
    ''' condition.
    ''' </summary>
    Private Sub ClearFilter()
        'Filterzeile entfernen
        dgvFilter.Rows.Remove(dgvFilter.Rows(0))
        'Filterzeile neu anfügen
        dgvFilter.Rows.Add()
        RefreshData()
    End Sub

#End Region

#Region "Private Events (dgvData)"

    ''' <summary>
    ''' Selection changes pass to the host only outside rebuilds and deletions.
    ''' </summary>
    Private Sub dgvData_SelectionChanged(sender As Object, e As EventArgs) Handles dgvData.SelectionChanged
        If Not _stoplayout Then RaiseEvent SelectionChanged(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Column names are compared in lower case, so the match ignores case.
    ''' </summary>
    Private Sub dgvData_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgvData.CellFormatting

        'Hilfsvariablen
        Dim col As String = dgvData.Columns(e.ColumnIndex).Name.ToLower

        ' Job state 0, 1 and 2 are shown as waiting, running and completed texts. Any other value
        ' keeps the unknown text.
        If col = "JobLlist_Job_State".ToLower Then
            Dim value As String = My.Resources.Language.Job_State_Unknown

            Dim s As Object = e.Value

            If s = 0 Then
                value = My.Resources.Language.Job_State_Waiting
            ElseIf s = 1 Then
                value = My.Resources.Language.Job_State_Running
            ElseIf s = 2 Then
                value = My.Resources.Language.Job_State_Completed
            End If

            e.Value = value
        ElseIf col = "JobLlist_Job_RetCode".ToLower Then
            Dim value As String = "unbekannt"

            ' The return code accepts numeric or Boolean text: "0"/"false" shows the error text,
            ' "-1"/"true" shows the OK text, and anything else shows "unbekannt".
            Dim s As String = e.Value.ToString.ToLower

            If s = "0" OrElse s = "False".ToLower Then
                value = My.Resources.Language.Job_State_Error
            ElseIf s = "-1" OrElse s = "True".ToLower Then
                value = My.Resources.Language.Job_State_Ok
            End If

            e.Value = value
        ElseIf col = "JobLlist_Job_From_User".ToLower AndAlso _dataType = DataType.OutstandingJob AndAlso _user.Equals(e.Value.ToString, StringComparison.OrdinalIgnoreCase) Then
            'Zeilenhintergrund einfärben
            For Each cell As DataGridViewCell In dgvData.Rows(e.RowIndex).Cells
                ' For outstanding jobs, every cell of the row gets a Bisque background when its
                ' From_User value equals the current user.
                cell.Style.BackColor = Color.Bisque
            Next
        End If

        Select Case _dataType
            Case DataType.JobList
            Case DataType.OutstandingJob, DataType.CompletedJob
        End Select

    End Sub

    ''' <summary>
    ''' A column reordered in the data grid gives the filter column of the same index the same
    ''' display index, and the horizontal offsets are aligned. Failures are ignored.
    ''' </summary>
    Private Sub dgvData_ColumnDisplayIndexChanged(sender As Object, e As DataGridViewColumnEventArgs) Handles dgvData.ColumnDisplayIndexChanged
        Try
            'Copy width
            If Not _stoplayout Then
                dgvFilter.Columns(e.Column.Index).DisplayIndex = e.Column.DisplayIndex
                dgvFilter.HorizontalScrollingOffset = dgvData.HorizontalScrollingOffset
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Data column widths are mirrored to the filter grid. The data grid's scroll offset is saved
    ''' and restored so the width change does not shift it.
    ''' </summary>
    Private Sub dgvData_ColumnWidthChanged(sender As Object, e As DataGridViewColumnEventArgs) Handles dgvData.ColumnWidthChanged
        Try
            'Copy width
            If Not _stoplayout Then
                Dim scrollOffset As Long = dgvData.HorizontalScrollingOffset
                dgvFilter.Columns(e.Column.Index).Width = e.Column.Width
                dgvData.HorizontalScrollingOffset = scrollOffset
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' The reverse direction: resizing a filter column resizes the matching data column, again
    ''' keeping the data grid's scroll offset.
    ''' </summary>
    Private Sub dgvFilter_ColumnWidthChanged(sender As Object, e As DataGridViewColumnEventArgs) Handles dgvFilter.ColumnWidthChanged
        Try
            'Copy width
            If Not _stoplayout Then
                Dim scrollOffset As Long = dgvData.HorizontalScrollingOffset
                dgvData.Columns(e.Column.Index).Width = e.Column.Width
                dgvData.HorizontalScrollingOffset = scrollOffset
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Horizontal scrolling of the data grid moves the filter grid with it, except during rebuilds.
    ''' </summary>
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

    ''' <summary>
    ''' When the data grid's second child control is visible, the filter grid is made 17 pixels
    ''' narrower than the data grid. Otherwise it gets the full width. Any failure is ignored.
    ''' </summary>
    Private Sub FitDataGridWidth()

        Try
            If dgvData.Controls(1).Visible Then
                dgvFilter.Width = dgvData.Width - 17
            Else
                dgvFilter.Width = dgvData.Width
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Scrolling the filter grid moves the data grid without checking _stoplayout.
    ''' </summary>
    Private Sub dgvFilter_Scroll(sender As Object, e As ScrollEventArgs) Handles dgvFilter.Scroll
        Try
            dgvData.HorizontalScrollingOffset = dgvFilter.HorizontalScrollingOffset
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Enumerations"

    ''' <summary>
    ''' Type of data source to build the grid
    ''' </summary>
    Public Enum DataType
        ''' <summary>
        ''' Keyed by GUID. Uses only parameter columns, and allows deletion through WriteJobList and
        ''' duplication.
        ''' </summary>
        JobList
        ''' <summary>
        ''' Keyed by JobLlist_Job_Id. Uses server columns, and rows of the current user are
        ''' highlighted.
        ''' </summary>
        OutstandingJob
        ''' <summary>
        ''' Keyed by JobLlist_Job_Id. Uses server columns, and allows deletion through
        ''' JobList.DeleteJobs.
        ''' </summary>
        CompletedJob
    End Enum

#End Region

End Class
