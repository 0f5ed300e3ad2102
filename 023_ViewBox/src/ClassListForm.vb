''' <summary>
''' A modal picker in which Selection binds the grid to ClassList.List, shows the dialog and returns
''' the highlighted row's [Class] on OK, otherwise Nothing; double-clicking a cell acts as OK.
''' </summary>
Public Class ClassListForm
    Private _cls As [Class] = Nothing

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        ' With no rows, _cls keeps its earlier value, which is Nothing on first use.
        If (dgvClasses.Rows.Count > 0) Then _cls = TryCast(dgvClasses.CurrentRow.DataBoundItem, [Class])
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub dgvClasses_CellContentDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvClasses.CellContentDoubleClick
        OK_Button.PerformClick()
    End Sub

    Public Function Selection() As [Class]
        ' Only columns defined on the grid itself are shown.
        dgvClasses.AutoGenerateColumns = False
        dgvClasses.DataSource = ClassList.List

        If (Me.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            Return _cls
        Else
            Return Nothing
        End If
    End Function


End Class
