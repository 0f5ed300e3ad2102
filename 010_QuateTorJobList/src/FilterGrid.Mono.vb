''' <summary>
''' Mono's DataGridView keeps FirstDisplayedCell empty until it is set, while the grid's code reads it
''' to place the current cell in the first column shown. After each binding it is set here to the
''' first cell shown, as .NET reports it.
''' </summary>
Partial Class FilterGrid

    Private Sub dgvData_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvData.DataBindingComplete
        Dim cell = dgvData.FirstDisplayedCell
        Dim first = dgvData.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).FirstOrDefault
        If dgvData.RowCount > 0 AndAlso first IsNot Nothing AndAlso (cell Is Nothing OrElse cell.RowIndex < 0 OrElse cell.ColumnIndex < 0) Then
            dgvData.FirstDisplayedCell = dgvData.Rows(0).Cells(first.Index)
        End If
    End Sub

End Class
