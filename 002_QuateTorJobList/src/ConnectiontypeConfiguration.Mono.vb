''' <summary>
''' Where Mono's data-bound DataGridView differs from .NET's in the grid's new row:
''' - Entering the new row, Mono's grid swaps it for a row of the BindingSource's AddNew, which adds two
'''   items and ends in an ArgumentOutOfRangeException on Enter. Its unbound grid keeps the typed row;
'''   the grid here keeps it when bound as well, and the connection type is added to the list when an edit
'''   of the new row begins, as .NET's AddNew adds it then.
''' - Mono moves the binding position with the current cell, clamped to the last item, which takes the
'''   current cell off the new row; it is put back there.
''' </summary>
Partial Class ConnectiontypeConfiguration

    Private Shared ReadOnly _mono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing

    Private Class NewRowGrid
        Inherits DataGridView

        Protected Overrides Sub OnUserAddedRow(e As DataGridViewRowEventArgs)
            If Not _mono OrElse DataSource Is Nothing Then
                MyBase.OnUserAddedRow(e)
            ElseIf CurrentCellAddress.Y <> NewRowIndex Then
                CurrentCell = Rows(NewRowIndex).Cells(CurrentCellAddress.X)
            End If
        End Sub
    End Class

    Private Sub dgvConnectiontypes_NewRowBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles dgvConnectiontypes.CellBeginEdit
        If _mono AndAlso e.RowIndex = dgvConnectiontypes.NewRowIndex AndAlso e.RowIndex = _connectiontypes.Count Then _connectiontypes.Add(New Connectiontype)
    End Sub

End Class
