''' <summary>
''' Where Mono's DataGridView differs from .NET's in what the grid's code relies on: Mono keeps
''' FirstDisplayedCell empty until it is set, and after RefreshData binds new rows it still holds a
''' cell of the old rows (column index -1), while Initialize and RefreshData read it to place the
''' current cell in the first column shown. After the first binding and on each change of the
''' selection (RefreshData clears and selects rows before it reads it) it is set here to the first
''' cell shown, as .NET reports it.
''' </summary>
Partial Class FilterGrid

    Private Sub dgvData_FirstDisplayedCell(sender As Object, e As EventArgs) Handles dgvData.DataBindingComplete, dgvData.SelectionChanged
        KeepFirstDisplayedCell(dgvData)
    End Sub

    ''' <summary>Sets the grid's FirstDisplayedCell to the first cell shown where Mono holds none or one of old rows.</summary>
    Friend Shared Sub KeepFirstDisplayedCell(grid As DataGridView)
        Dim cell = grid.FirstDisplayedCell
        Dim first = grid.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).FirstOrDefault
        If grid.RowCount > 0 AndAlso first IsNot Nothing AndAlso (cell Is Nothing OrElse cell.RowIndex < 0 OrElse cell.ColumnIndex < 0) Then
            grid.FirstDisplayedCell = grid.Rows(0).Cells(first.Index)
        End If
    End Sub

End Class
