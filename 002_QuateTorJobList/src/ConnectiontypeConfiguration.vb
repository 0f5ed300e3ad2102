''' <summary>
''' Edits a list of Connectiontype objects in a DataGridView with a fixed name column, a
''' standard-job combo column, and one checkbox column per job that is added at bind time and
''' mirrors each item's JobGuids. Assigning SelectedObject removes the previous job columns, builds
''' new ones, binds the list through a BindingSource and fills the checkboxes, with _changeAktive
''' held False so these writes raise no Changed event. Cell validation keeps names unique ignoring
''' case and uppercases them, and CellValidated writes checkbox edits back into JobGuids. Rows are
''' reordered by dragging from the row header or name column: DragOver draws a black insertion line,
''' and DragDrop moves the item and renumbers every Order to its list index.
''' </summary>
Public Class ConnectiontypeConfiguration
    ''' <summary>
    ''' Gate for every Changed event; it is False while the grid is being filled, so binding,
    ''' CheckCheckboxes and Clear do not count as user edits.
    ''' </summary>
    Private _changeAktive As Boolean = False
    Private _connectiontypes As List(Of Connectiontype) = Nothing

    ''' <summary>
    ''' The grid binds to this source, which wraps the same list instance held in _connectiontypes.
    ''' </summary>
    Private ReadOnly _connectiontypesBindingSource As New BindingSource

    Public Event Changed(ByVal s As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Drag threshold box centred on the mouse-down point; Rectangle.Empty means no drag may start.
    ''' </summary>
    Private _mouseDownRectangle As Rectangle
    Private _rowIndexFromMouseDown As Integer
    ''' <summary>
    ''' List index where the dragged item will be inserted; -1 means there is no valid drop target.
    ''' </summary>
    Private _rowIndexOfItemUnderMouseToDrop As Integer = -1
    ''' <summary>
    ''' -99 means no insertion marker is drawn for this edge, because no painted row has that index.
    ''' </summary>
    Private _rowTop As Integer = -99
    Private _rowBottom As Integer = -99

#Region "Constructor"

    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforder .
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.lblCaption.Text = My.Resources.Language.ConnectiontypeConfiguration_lblCaption
        Me.colName.HeaderText = My.Resources.Language.ConnectiontypeConfiguration_dgvColumns_colName
        Me.colStandardjob.HeaderText = My.Resources.Language.ConnectiontypeConfiguration_dgvColumns_colStandardjob
        Me.colStandardjob.CellTemplate = New ComboBoxValueCell
    End Sub

#End Region

#Region "Propertys"

    Public Property SelectedObject() As List(Of Connectiontype)
        Get
            Return _connectiontypes
        End Get
        Set(ByVal value As List(Of Connectiontype))
            ' Clear removes the job columns of the previous binding, so assigning repeatedly does
            ' not pile up duplicate checkbox columns.
            Clear()
            _changeAktive = False
            _connectiontypes = value

            If value Is Nothing Then
                dgvConnectiontypes.DataSource = Nothing
                ' With no list the grid shows nothing and offers no new-row line.
                dgvConnectiontypes.AllowUserToAddRows = False
            Else
                '#####Neue Spalten einblenden (fix)
                For Each column As DataGridViewColumn In dgvConnectiontypes.Columns
                    ' After Clear only the fixed columns remain, and each of them is shown.
                    column.Visible = True
                Next

                '#####Neue Spalten einblenden (variabel)
                For Each job As Job In Jobs
                    ' The Tag holds the job's Guid, which CheckCheckboxes and CellValidated
                    ' compare with each item's JobGuids; the header shows the job name.
                    Dim t As New DataGridViewCheckBoxColumn() With {.HeaderText = job.Name, _
                                                                    .Tag = job.Guid, _
                                                                    .TrueValue = True, _
                                                                    .FalseValue = False}

                    dgvConnectiontypes.Columns.Add(t)
                Next

                ' The combo's values are job Guid strings, and its first entry is the blank row
                ' from JobTable, so a connection type may have no standard job.
                colStandardjob.DataSource = JobTable()
                colStandardjob.DisplayMember = "DisplayMember"
                colStandardjob.ValueMember = "ValueMember"
                colStandardjob.ValueType = GetType(String)

                _connectiontypesBindingSource.DataSource = _connectiontypes
                ' Turning off generation stops binding from adding a column for every
                ' Connectiontype property.
                dgvConnectiontypes.AutoGenerateColumns = False
                dgvConnectiontypes.DataSource = _connectiontypesBindingSource
                dgvConnectiontypes.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
                dgvConnectiontypes.AllowUserToAddRows = True
                dgvConnectiontypes.AllowUserToDeleteRows = True
                ' The job columns are unbound, so their ticks must be written by hand after
                ' binding.
                CheckCheckboxes()
            End If
            _changeAktive = True
        End Set
    End Property
#End Region

#Region "Interface Methoden"
    Public Sub SetCurrentCell(ByVal connectiontype As Connectiontype, ByVal columnName As String)
        ' Row index equals list index because the grid is bound to this list in order; the item
        ' must be in the list.
        dgvConnectiontypes.CurrentCell = dgvConnectiontypes.Rows(_connectiontypes.IndexOf(connectiontype)).Cells(columnName)
    End Sub

    Private Sub CheckCheckboxes()
        ' The caller's flag is saved and restored, because each cell write below fires
        ' CellValueChanged, which would otherwise raise Changed.
        Dim change As Boolean = _changeAktive
        _changeAktive = False

        For Each row As DataGridViewRow In dgvConnectiontypes.Rows
            ' The new-row placeholder has no Connectiontype and is skipped.
            Dim connectiontype As Connectiontype = TryCast(row.DataBoundItem, Connectiontype)

            If connectiontype IsNot Nothing Then
                For Each column As DataGridViewColumn In dgvConnectiontypes.Columns
                    If TypeOf column Is DataGridViewCheckBoxColumn Then
                        ' Matching ignores case, so a column tagged "ABC" is ticked when JobGuids
                        ' holds "abc".
                        row.Cells(column.Index).Value = connectiontype.JobGuids.Contains(CStr(column.Tag), StringComparer.OrdinalIgnoreCase)
                    End If
                Next
            End If
        Next

        _changeAktive = change
    End Sub

    Public Function EndEdit() As Boolean
        Try
            ' The pending text runs through the same uniqueness check as CellValidating, so a
            ' duplicate name cannot be committed this way; the result is False for a duplicate or
            ' any exception, otherwise the grid's own EndEdit result.
            If dgvConnectiontypes.IsCurrentCellDirty AndAlso dgvConnectiontypes.IsCurrentCellInEditMode Then
                If Not CellOk(dgvConnectiontypes.CurrentCell.ColumnIndex, dgvConnectiontypes.CurrentCell.RowIndex, dgvConnectiontypes.CurrentCell.EditedFormattedValue) Then
                    Return False
                End If
            End If

            Return dgvConnectiontypes.EndEdit()
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Only checkbox columns, which are the per-job columns, are removed; they are collected first
    ''' because removing from the collection while enumerating it would fail.
    ''' </summary>
    Public Sub Clear()
        _changeAktive = False
        _connectiontypes = Nothing
        Dim removeColumns As New List(Of DataGridViewColumn)
        For Each Column As Object In dgvConnectiontypes.Columns
            If (TypeOf Column Is DataGridViewCheckBoxColumn) Then
                removeColumns.Add(Column)
            End If
        Next

        For Each column As DataGridViewColumn In removeColumns
            dgvConnectiontypes.Columns.Remove(column)
        Next
    End Sub

    ''' <summary>
    ''' Builds the combo's choices: two string columns named as in DisplayMember and ValueMember, a
    ''' blank first row, then one row per job as name and Guid.
    ''' </summary>
    Private Function JobTable() As DataTable
        Dim t As New DataTable

        t.Columns.Add("DisplayMember", GetType(String))
        t.Columns.Add("ValueMember", GetType(String))

        Dim r As DataRow = t.NewRow()
        r.ItemArray = New Object() {"", ""}
        t.Rows.Add(r)

        For Each job As Job In Jobs
            r = t.NewRow()
            r.ItemArray = New Object() {job.Name, job.Guid}
            t.Rows.Add(r)
        Next

        Return t
    End Function
#End Region

#Region "Events dgvConnectiontypes"

    Private Sub dgvConnectiontypes_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles dgvConnectiontypes.DataError

    End Sub

    Private Sub dgvConnectiontypes_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dgvConnectiontypes.CurrentCellDirtyStateChanged
        ' This fires as soon as the current cell turns dirty, before the value is committed, so
        ' listeners hear of edits in progress.
        If _changeAktive Then
            RaiseEvent Changed(Me, New EventArgs)
        End If
    End Sub

    Private Sub dgvConnectiontypes_CellValidating(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs) Handles dgvConnectiontypes.CellValidating
        If Not CellOk(e.ColumnIndex, e.RowIndex, e.FormattedValue) Then
            ' A rejected name cancels validation, and focus stays in the cell until the user
            ' changes it.
            e.Cancel = True
            Return
        Else
            Select Case e.ColumnIndex
                Case colName.Index
                    If e.FormattedValue.ToString().Length > 0 Then
                        ' The name is stored in upper case, e.g. "lan" becomes "LAN"; since CellOk
                        ' compares ignoring case, this cannot create a duplicate.
                        dgvConnectiontypes.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = e.FormattedValue.ToString().ToUpper
                    End If

                Case colStandardjob.Index
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Only the name column is checked; other columns, empty names and an unbound grid always pass.
    ''' </summary>
    Private Function CellOk(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal value As Object) As Boolean
        If columnIndex = colName.Index Then '#1:Name muss eindeutig sein.
            If value.ToString.Length > 0 AndAlso _connectiontypes IsNot Nothing AndAlso value.length > 0 Then
                ' The row's own item is left out of the search, so keeping an unchanged name
                ' passes; on the new-row line this is Nothing, so any existing match fails.
                Dim changed As Connectiontype = TryCast(Me.dgvConnectiontypes.Rows(rowIndex).DataBoundItem, Connectiontype)
                If (From ex As Connectiontype In _connectiontypes Where value.ToString.Equals(ex.Name, StringComparison.OrdinalIgnoreCase) AndAlso changed IsNot ex).Count > 0 Then
                    Return False
                End If
            End If
        End If

        Return True
    End Function

    Private Sub dgvConnectiontypes_CellValidated(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgvConnectiontypes.CellValidated
        If TypeOf dgvConnectiontypes.Columns(e.ColumnIndex) Is DataGridViewCheckBoxColumn Then
            ' Checkbox edits are written into JobGuids on validation. Changed is raised only when
            ' membership actually changes.
            ' The edited value: Mono raises CellValidated before it writes it to the cell.
            Dim isChecked As Boolean = dgvConnectiontypes.Rows(e.RowIndex).Cells(e.ColumnIndex).EditedFormattedValue
            Dim rowObject As Connectiontype = TryCast(dgvConnectiontypes.Rows(e.RowIndex).DataBoundItem, Connectiontype)
            If rowObject Is Nothing Then Return
            ' The job Guid held in the column's Tag.
            Dim columnObject As String = dgvConnectiontypes.Columns(e.ColumnIndex).Tag

            If rowObject.JobGuids.Contains(columnObject, StringComparer.OrdinalIgnoreCase) Then
                If Not isChecked Then
                    ' The stored entry is found ignoring case and removed as stored, because its
                    ' casing may differ from the Tag's.
                    rowObject.JobGuids.Remove(rowObject.JobGuids.First(Function(g) String.Equals(g, columnObject, StringComparison.OrdinalIgnoreCase)))
                    If _changeAktive Then RaiseEvent Changed(Me, New EventArgs)
                End If
            Else
                If isChecked Then
                    rowObject.JobGuids.Add(columnObject)
                    If _changeAktive Then RaiseEvent Changed(Me, New EventArgs)
                End If
            End If
        End If
    End Sub

    Private Sub dgvConnectiontypes_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgvConnectiontypes.CellValueChanged
        ' Committed edits raise Changed here as well, so a single edit may raise it more than
        ' once.
        If _changeAktive Then RaiseEvent Changed(Me, New EventArgs)
    End Sub


    Private Sub dgvConnectiontypes_UserDeletedRow(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles dgvConnectiontypes.UserDeletedRow
        ' Deleting leaves a gap in Order, e.g. 0,1,2 with item 1 deleted becomes 0,2; renumbering
        ' gives 0,1.
        CorrectOrder()
        If _changeAktive Then RaiseEvent Changed(Me, New EventArgs)
    End Sub

    Private Sub CorrectOrder()
        ' Each item's Order is set to its current position in the list.
        For Each connectiontype As Connectiontype In _connectiontypes
            connectiontype.Order = _connectiontypes.IndexOf(connectiontype)
        Next
    End Sub

    Private Sub dgvConnectiontypes_RowPostPaint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs) Handles dgvConnectiontypes.RowPostPaint
        ' The _rowTop row gets a 1-pixel line along its top edge and the _rowBottom row a 2-pixel
        ' line along its bottom edge; on adjacent rows the two lines meet as one insertion mark.
        Select Case e.RowIndex
            Case _rowTop
                Dim TopRect As New Rectangle(e.RowBounds.X, e.RowBounds.Y, e.RowBounds.Width, 1)
                e.Graphics.FillRectangle(Brushes.Black, TopRect)
            Case _rowBottom
                Dim BottomRect As New Rectangle(e.RowBounds.X, _
                    e.RowBounds.Y + e.RowBounds.Height - 1, _
                    e.RowBounds.Width, 2)
                e.Graphics.FillRectangle(Brushes.Black, BottomRect)
        End Select
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub dgvConnectiontypes_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgvConnectiontypes.MouseMove
        ' A drag begins only when the left button moves out of the threshold box; the data carried
        ' is the source row index.
        If ((e.Button And MouseButtons.Left) = MouseButtons.Left) AndAlso _mouseDownRectangle <> Rectangle.Empty AndAlso Not _mouseDownRectangle.Contains(e.X, e.Y) Then
            dgvConnectiontypes.DoDragDrop(_rowIndexFromMouseDown, DragDropEffects.Move)
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub dgvConnectiontypes_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgvConnectiontypes.MouseDown
        _mouseDownRectangle = Rectangle.Empty

        ' Only the row header or name column can start a drag; presses in other cells never do.
        If dgvConnectiontypes.HitTest(e.X, e.Y).Type = DataGridViewHitTestType.RowHeader Or
            dgvConnectiontypes.HitTest(e.X, e.Y).ColumnIndex = dgvConnectiontypes.Columns("colName").Index Then
            _rowIndexFromMouseDown = dgvConnectiontypes.HitTest(e.X, e.Y).RowIndex
            ' Index -1 (headers or empty area) and the new-row line leave the box Empty, so no
            ' drag starts.
            If _rowIndexFromMouseDown <> -1 AndAlso Not dgvConnectiontypes.Rows(_rowIndexFromMouseDown).IsNewRow Then
                Dim dragSize As Size = SystemInformation.DragSize
                ' E.g. DragSize 4x4 and a press at (100,50) give a box at (98,48) of size 4x4.
                _mouseDownRectangle = New Rectangle(New Point(e.X - (dragSize.Width \ 2), e.Y - (dragSize.Height \ 2)), dragSize)
            End If
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub dgvConnectiontypes_DragOver(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles dgvConnectiontypes.DragOver
        e.Effect = DragDropEffects.Move

        ' Drag coordinates arrive in screen space and are converted to grid client space.
        Dim clientPoint As Point = dgvConnectiontypes.PointToClient(New Point(e.X, e.Y))
        Dim RowIndexUnderMouseToDrop As Integer = dgvConnectiontypes.HitTest(clientPoint.X, clientPoint.Y).RowIndex

        Dim OldTopRow As Integer = _rowTop
        Dim OldBottomRow As Integer = _rowBottom

        _rowTop = -99
        _rowBottom = -99

        If RowIndexUnderMouseToDrop <> -1 AndAlso Not dgvConnectiontypes.Rows(RowIndexUnderMouseToDrop).IsNewRow Then
            Dim topOfRow As Integer = dgvConnectiontypes.GetRowDisplayRectangle(RowIndexUnderMouseToDrop, False).Top
            Dim bottomOfRow As Integer = dgvConnectiontypes.GetRowDisplayRectangle(RowIndexUnderMouseToDrop, False).Bottom

            ' E.g. top 20 and bottom 42 give a middle of 31; a point above it drops before the
            ' row, otherwise after it.
            Dim MiddleOfRow As Integer = (topOfRow + bottomOfRow) / 2

            ' E.g. over row 3: upper half gives _rowTop 3, _rowBottom 2 and target 3; lower half
            ' gives _rowBottom 3, _rowTop 4 and target 4.
            If clientPoint.Y < MiddleOfRow Then
                _rowTop = RowIndexUnderMouseToDrop
                Dim UpperIndex As Integer = RowIndexUnderMouseToDrop - 1
                _rowIndexOfItemUnderMouseToDrop = RowIndexUnderMouseToDrop
                If UpperIndex >= 0 Then
                    _rowBottom = UpperIndex
                    If Not dgvConnectiontypes.Rows(UpperIndex).Displayed Then
                        ' The grid scrolls by one row when the neighbour that gets the marker is
                        ' hidden, so dragging near an edge keeps scrolling.
                        dgvConnectiontypes.FirstDisplayedScrollingRowIndex -= 1
                    End If

                End If
            Else
                _rowBottom = RowIndexUnderMouseToDrop
                Dim LowerIndex As Integer = RowIndexUnderMouseToDrop + 1
                _rowIndexOfItemUnderMouseToDrop = RowIndexUnderMouseToDrop
                If LowerIndex <= dgvConnectiontypes.Rows.Count Then
                    _rowIndexOfItemUnderMouseToDrop = LowerIndex
                End If
                If LowerIndex < dgvConnectiontypes.Rows.Count Then
                    _rowTop = LowerIndex
                    If Not dgvConnectiontypes.Rows(LowerIndex).Displayed Then
                        dgvConnectiontypes.FirstDisplayedScrollingRowIndex += 1
                    End If
                End If
            End If
        Else
            _rowTop = -99
            _rowBottom = -99
            _rowIndexOfItemUnderMouseToDrop = -1
        End If

        ' Only rows whose marker changed, old or new, are repainted, each once.
        Dim rowsToInvalidate As New List(Of Integer)

        If _rowTop <> OldTopRow Then
            If _rowTop <> -99 AndAlso Not rowsToInvalidate.Contains(_rowTop) Then
                rowsToInvalidate.Add(_rowTop)
            End If
            If OldTopRow <> -99 AndAlso Not rowsToInvalidate.Contains(OldTopRow) Then
                rowsToInvalidate.Add(OldTopRow)
            End If
        End If

        If _rowBottom <> OldBottomRow Then
            If _rowBottom <> -99 AndAlso Not rowsToInvalidate.Contains(_rowBottom) Then
                rowsToInvalidate.Add(_rowBottom)
            End If
            If OldBottomRow <> -99 AndAlso Not rowsToInvalidate.Contains(OldBottomRow) Then
                rowsToInvalidate.Add(OldBottomRow)
            End If
        End If

        For Each rowIndex As Integer In rowsToInvalidate
            dgvConnectiontypes.InvalidateRow(rowIndex)
        Next
    End Sub

    Private Sub dgvConnectiontypes_DragLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgvConnectiontypes.DragLeave
        ' Leaving the grid removes the markers but keeps the drop target index.
        Dim rowsToInvalidate As New List(Of Integer)

        If _rowTop <> -99 Then
            rowsToInvalidate.Add(_rowTop)
        End If
        If _rowBottom <> -99 Then
            rowsToInvalidate.Add(_rowBottom)
        End If

        _rowTop = -99
        _rowBottom = -99

        For Each rowIndex As Integer In rowsToInvalidate
            dgvConnectiontypes.InvalidateRow(rowIndex)
        Next
    End Sub


    Private Sub dgvConnectiontypes_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles dgvConnectiontypes.DragDrop
        Dim rowsToInvalidate As New List(Of Integer)

        ' The markers are cleared before the move so no line stays on the rearranged rows.
        If _rowTop <> -99 Then
            rowsToInvalidate.Add(_rowTop)
        End If
        If _rowBottom <> -99 Then
            rowsToInvalidate.Add(_rowBottom)
        End If

        _rowTop = -99
        _rowBottom = -99

        For Each rowIndex As Integer In rowsToInvalidate
            dgvConnectiontypes.InvalidateRow(rowIndex)
        Next

        If _rowIndexOfItemUnderMouseToDrop <> -1 Then
            If e.Effect = DragDropEffects.Move Then
                ' Any pending cell edit is discarded before the list is rearranged.
                dgvConnectiontypes.CancelEdit()
                Dim RowIndexToMove As Integer = CInt(e.Data.GetData(GetType(Integer)))
                Dim RowToMove As Connectiontype = _connectiontypes(RowIndexToMove)

                ' The dummy holds the source slot so the drop index, computed on the old layout,
                ' stays right either way. E.g. A,B,C,D moving B to 3: A,X,B,C,D, then A,X,C,D,
                ' then A,X,C,B,D, then A,C,B,D. Moving D to 1: A,B,C,X,D, then A,B,C,X, then
                ' A,D,B,C,X, then A,D,B,C.
                Dim DummyRow As New Connectiontype() With {.Name = "Dummy"}
                _connectiontypes.Insert(RowIndexToMove, DummyRow)
                _connectiontypes.Remove(RowToMove)
                _connectiontypes.Insert(_rowIndexOfItemUnderMouseToDrop, RowToMove)
                _connectiontypes.Remove(DummyRow)
                ' Order is renumbered to match the new positions.
                For Each connectiontype As Connectiontype In _connectiontypes
                    connectiontype.Order = _connectiontypes.IndexOf(connectiontype)
                Next

                ' The list was changed directly rather than through the BindingSource, and List(Of
                ' T) sends no change notifications, so the grid is redrawn by hand.
                dgvConnectiontypes.Refresh()
                ' The moved item becomes current, in the first displayed column.
                dgvConnectiontypes.CurrentCell = dgvConnectiontypes.Rows(_connectiontypes.IndexOf(RowToMove)).Cells(dgvConnectiontypes.FirstDisplayedCell.ColumnIndex)
                ' The unbound checkboxes still show the old rows' ticks and are refilled from
                ' JobGuids.
                CheckCheckboxes()

                ' This Changed is raised without checking _changeAktive.
                RaiseEvent Changed(Me, New EventArgs)
            End If
            ' Reset so a later drop without a fresh DragOver does nothing.
            _rowIndexOfItemUnderMouseToDrop = -1
        End If
    End Sub

#End Region

End Class
