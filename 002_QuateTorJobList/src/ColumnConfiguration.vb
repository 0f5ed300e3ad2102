''' <summary>
''' The columns of the job list (JobList.Columns): visibility and sorting per column, the order of the
''' rows is the order of the columns (Alt+Up / Alt+Down move the current row).
''' </summary>
Public Class ColumnConfiguration
    Inherits UserControl

    ''' <summary>
    ''' The caller's own list, not a copy: SelectedObject sorts it in place and Alt+Up/Down reorder
    ''' it and rewrite each item's Order, so the caller sees every change without reading anything
    ''' back.
    ''' </summary>
    Private _columns As List(Of Column)
    ''' <summary>
    ''' Sits between the grid and _columns, so a move can refresh the rows with ResetBindings
    ''' without setting the grid's DataSource again.
    ''' </summary>
    Private ReadOnly _binding As New BindingSource
    Private WithEvents dgvColumns As New DataGridView With {.Dock = DockStyle.Fill, .AutoGenerateColumns = False, .AllowUserToAddRows = False,
                                                            .AllowUserToDeleteRows = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .RowHeadersWidth = 24}

    ''' <summary>
    ''' Raised after every committed cell value and after every Alt+Up/Down move.
    ''' </summary>
    Public Event Changed(ByVal s As Object, ByVal e As EventArgs)

    Public Sub New()
        ' Rows of shown text and enum value for the sort-type combo column; ComboBoxValueCell
        ' shows DisplayMember and stores ValueMember, so SortType gets a SortTypeEnum and not the
        ' text.
        Dim sortTypes As New DataTable
        sortTypes.Columns.Add("DisplayMember", GetType(String))
        sortTypes.Columns.Add("ValueMember", GetType(Column.SortTypeEnum))
        sortTypes.Rows.Add(My.Resources.Language.ColumnConfiguration_SortType_Ascending, Column.SortTypeEnum.Asc)
        sortTypes.Rows.Add(My.Resources.Language.ColumnConfiguration_SortType_Descending, Column.SortTypeEnum.Desc)
        dgvColumns.Columns.AddRange(
            New DataGridViewTextBoxColumn With {.DataPropertyName = "Name", .HeaderText = My.Resources.Language.ColumnConfiguration_dgvColumns_colName, .ReadOnly = True},
            New DataGridViewCheckBoxColumn With {.DataPropertyName = "Visible", .HeaderText = My.Resources.Language.ColumnConfiguration_dgvColumns_colVisible},
            New DataGridViewTextBoxColumn With {.DataPropertyName = "SortOrder", .HeaderText = My.Resources.Language.ColumnConfiguration_dgvColumns_colSortOrder},
            New DataGridViewComboBoxColumn With {.CellTemplate = New ComboBoxValueCell, .DataPropertyName = "SortType", .HeaderText = My.Resources.Language.ColumnConfiguration_dgvColumns_colSortType,
                                                 .DataSource = sortTypes, .DisplayMember = "DisplayMember", .ValueMember = "ValueMember", .ValueType = GetType(Column.SortTypeEnum)})
        ' The grid is added before the label: docking runs from the last added control, so the
        ' label takes the top 20 pixels and the grid fills the rest.
        Controls.Add(dgvColumns)
        Controls.Add(New Label With {.Text = My.Resources.Language.ColumnConfiguration_lblCaption, .Dock = DockStyle.Top, .Height = 20, .Font = New Font(Font, FontStyle.Bold)})
    End Sub

    Public Property SelectedObject As List(Of Column)
        Get
            Return _columns
        End Get
        Set(value As List(Of Column))
            _columns = value
            ' Sorting by Order puts the rows in column order. List.Sort is not stable, so items
            ' with equal Order have no fixed order among themselves.
            If value IsNot Nothing Then value.Sort(Function(x, y) x.Order.CompareTo(y.Order))
            ' With Nothing the BindingSource gets the Column type, so the grid keeps the bound
            ' columns but shows no rows.
            _binding.DataSource = If(value, CObj(GetType(Column)))
            dgvColumns.DataSource = _binding
        End Set
    End Property

    ''' <summary>
    ''' Commits the cell being edited. An exception thrown while committing is returned as False,
    ''' the same as a refused commit.
    ''' </summary>
    Public Function EndEdit() As Boolean
        Try
            Return dgvColumns.EndEdit()
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub dgvColumns_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvColumns.CellValueChanged
        RaiseEvent Changed(Me, EventArgs.Empty)
    End Sub

    Private Sub dgvColumns_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dgvColumns.CurrentCellDirtyStateChanged
        ' A check box cell changes only when it is committed, so it is committed on each click;
        ' CellValueChanged, and with it Changed, then fires at once and not when the cell is left.
        If dgvColumns.IsCurrentCellDirty AndAlso TypeOf dgvColumns.CurrentCell Is DataGridViewCheckBoxCell Then dgvColumns.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub

    ''' <summary>
    ''' Handling DataError, even with an empty body, keeps the grid from showing its own error
    ''' dialog for a value it cannot take.
    ''' </summary>
    Private Sub dgvColumns_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgvColumns.DataError
    End Sub

    ''' <summary>Alt+Up / Alt+Down move the current column one place; Order follows the rows.</summary>
    Private Sub dgvColumns_KeyDown(sender As Object, e As KeyEventArgs) Handles dgvColumns.KeyDown
        ' Only Alt+Up or Alt+Down on a current row of a bound list goes further; every other key
        ' keeps the grid's own handling.
        If _columns Is Nothing OrElse dgvColumns.CurrentRow Is Nothing OrElse Not e.Alt OrElse (e.KeyCode <> Keys.Up AndAlso e.KeyCode <> Keys.Down) Then Return
        Dim i As Integer = dgvColumns.CurrentRow.Index, j As Integer = If(e.KeyCode = Keys.Up, i - 1, i + 1)
        ' Handled is set before the bounds test, so Alt+Up on the first row is still taken from
        ' the grid and does nothing.
        e.Handled = True
        ' Example with 4 rows: Alt+Down on row 3 gives j = 4, which is out of range, so the row
        ' stays.
        If j < 0 OrElse j >= _columns.Count Then Return
        Dim c = _columns(i)
        _columns.RemoveAt(i)
        _columns.Insert(j, c)
        ' Renumbering makes Order equal the list index again. Example: moving the third of four
        ' columns up gives the order A, C, B, D, and Order becomes 0, 1, 2, 3, so the next
        ' SelectedObject sort keeps that order.
        For k As Integer = 0 To _columns.Count - 1
            _columns(k).Order = k
        Next
        ' False because only the items changed, not the bound properties.
        _binding.ResetBindings(False)
        ' The moved row becomes current again, so a repeated Alt+Up keeps moving the same column.
        dgvColumns.CurrentCell = dgvColumns.Rows(j).Cells(0)
        RaiseEvent Changed(Me, EventArgs.Empty)
    End Sub

End Class
