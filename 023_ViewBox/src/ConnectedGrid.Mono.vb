''' <summary>
''' Where Mono's DataGridView differs from .NET's in what the grid's code relies on:
''' - LoadData builds the columns while the binding source holds no table and binds the table
'''   afterwards; Mono binds a column to its DataPropertyName only when the grid's DataSource is
'''   set, so the rows showed empty cells. When the binding source gets its table and columns are
'''   left unbound, the grid's DataSource is set again here.
''' - Mono keeps FirstDisplayedCell empty until it is set, and after LoadData binds new rows it still
'''   holds a cell of the old rows (column index -1), while LoadData reads it to place the current
'''   cell on the rows it selects again. After each binding and on each change of the selection
'''   (LoadData clears and selects rows before it reads it) it is set here to the first cell shown,
'''   as .NET reports it.
''' </summary>
Partial Class ConnectedGrid

    Private _rebinding As Boolean

    Private Sub dgvConnected_DataSourceChanged(sender As Object, e As EventArgs) Handles dgvConnected.DataSourceChanged
        If Type.GetType("Mono.Runtime") Is Nothing Then Return
        RemoveHandler _bs.DataSourceChanged, AddressOf BindingSource_DataSourceChanged
        AddHandler _bs.DataSourceChanged, AddressOf BindingSource_DataSourceChanged
    End Sub

    Private Sub BindingSource_DataSourceChanged(sender As Object, e As EventArgs)
        If _rebinding OrElse _bs.DataSource Is Nothing Then Return
        If dgvConnected.Columns.Cast(Of DataGridViewColumn).Any(Function(c) c.DataPropertyName.Length > 0 AndAlso Not c.IsDataBound) Then
            _rebinding = True
            Try
                dgvConnected.DataSource = Nothing
                dgvConnected.DataSource = _bs
            Finally
                _rebinding = False
            End Try
        End If
    End Sub

    Private Sub dgvConnected_FirstDisplayedCell(sender As Object, e As EventArgs) Handles dgvConnected.DataBindingComplete, dgvConnected.SelectionChanged
        FilterGrid.KeepFirstDisplayedCell(dgvConnected)
    End Sub

End Class
