''' <summary>
''' Under Mono the alternative-input-format column shows and commits its formats through
''' ListComboBoxCell (see there), as .NET's combo cell does with DisplayMember and ValueMember.
''' </summary>
Partial Class GroupConfiguration

    Private Sub dgvAssignments_ColumnAdded(sender As Object, e As DataGridViewColumnEventArgs) Handles dgvAssignments.ColumnAdded
        ListComboBoxCell.Use(e.Column)
    End Sub

End Class
