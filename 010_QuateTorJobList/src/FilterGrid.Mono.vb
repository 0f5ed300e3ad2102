''' <summary>
''' Where Mono's DataGridView differs from .NET's in what the grid's code relies on:
''' - Mono keeps FirstDisplayedCell empty until it is set, while the grid's code reads it to place the
'''   current cell in the first column shown. After each binding it is set here to the first cell
'''   shown, as .NET reports it.
''' - Mono raises no CurrentCellDirtyStateChanged while the user types into the filter cell, and its
'''   EndEdit (in RefreshData) leaves edit mode also in EditOnEnter mode. Here each change of the
'''   filter text is committed, as dgvFilter_CurrentCellDirtyStateChanged does on .NET, and the cell
'''   goes on in edit mode with the caret at the end.
''' </summary>
Partial Class FilterGrid

    Private _typing As Boolean

    Private Sub dgvData_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvData.DataBindingComplete
        Dim cell = dgvData.FirstDisplayedCell
        Dim first = dgvData.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).FirstOrDefault
        If dgvData.RowCount > 0 AndAlso first IsNot Nothing AndAlso (cell Is Nothing OrElse cell.RowIndex < 0 OrElse cell.ColumnIndex < 0) Then
            dgvData.FirstDisplayedCell = dgvData.Rows(0).Cells(first.Index)
        End If
    End Sub

    Private Sub dgvFilter_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles dgvFilter.EditingControlShowing
        If Type.GetType("Mono.Runtime") Is Nothing Then Return
        RemoveHandler e.Control.TextChanged, AddressOf FilterText_TextChanged
        AddHandler e.Control.TextChanged, AddressOf FilterText_TextChanged
    End Sub

    Private Sub FilterText_TextChanged(sender As Object, e As EventArgs)
        Dim box = DirectCast(sender, TextBox)
        If _typing OrElse box IsNot dgvFilter.EditingControl OrElse box.Text = If(dgvFilter.CurrentCell.Value, "").ToString Then Return
        _typing = True
        Try
            dgvFilter.CommitEdit(DataGridViewDataErrorContexts.Commit)
            If Not dgvFilter.IsCurrentCellInEditMode Then dgvFilter.BeginEdit(False)
            box = TryCast(dgvFilter.EditingControl, TextBox)
            If box IsNot Nothing Then box.Focus() : box.SelectionStart = box.TextLength
        Finally
            _typing = False
        End Try
    End Sub

End Class
