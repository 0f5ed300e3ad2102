' Edits an OutputGroup in two places: its plain properties in a property grid, and its Assignments
' list in a grid whose output-format column is a combo box filled from the group's
' AllOutputFormats. Setting SelectedObject binds both grids. An edit in either grid raises
' Changed, and a property-grid edit raises PropertyValueChanged just before it. Callers can use
' EndEdit to commit a cell that is still being edited before they read the assignments.
Imports QuateTor.Print.My.Resources.Language

Partial Public Class OutputGroupConfiguration

    Public Event Changed(ByVal s As Object, ByVal e As EventArgs)
    Public Event PropertyValueChanged(ByVal s As Object, ByVal e As PropertyValueChangedEventArgs)

    Public Sub New()
        InitializeComponent()

        colInputFormat.HeaderText = OutputGroupConfiguration_dgvAssignments_colInputFormat
        colOutputFormat.HeaderText = OutputGroupConfiguration_dgvAssignments_colOutputFormat
    End Sub

    Public Sub EndEdit()
        Me.dgvAssignments.EndEdit()
    End Sub

#Region "Properties"

    Public Property SelectedObject() As OutputGroup
        Get
            Return SolrotiaPropertyGrid1.SelectedObject
        End Get
        Set(ByVal value As OutputGroup)
            SolrotiaPropertyGrid1.SelectedObject = value
            ' AutoGenerateColumns is turned off before binding, so the designer's columns stay the
            ' only columns, including the combo column that is looked up by name below.
            dgvAssignments.AutoGenerateColumns = False

            If (value Is Nothing) Then
                dgvAssignments.DataSource = Nothing
                Return
            End If

            ' Ausgabeformate
            Dim outputFormatColumn As DataGridViewComboBoxColumn
            outputFormatColumn = CType(Me.dgvAssignments.Columns.Item("colOutputFormat"), DataGridViewComboBoxColumn)

            Dim formatList As System.Collections.Generic.List(Of OutputFormat) = New List(Of OutputFormat)
            ' This first entry has only Guid set and sits ahead of the group's formats as an extra
            ' choice in the combo box.
            formatList.Add(New OutputFormat With {.Guid = ""})
            formatList.AddRange(value.AllOutputFormats)

            outputFormatColumn.DataSource = formatList
            outputFormatColumn.DisplayMember = "Name"
            ' Each cell value is the item's Instance, typed as OutputFormat, so an assignment
            ' stores a format object rather than its display name.
            outputFormatColumn.ValueMember = "Instance"
            outputFormatColumn.ValueType = GetType(OutputFormat)

            dgvAssignments.DataSource = value.Assignments
            dgvAssignments.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
        End Set
    End Property

#End Region


#Region "DgvAssignments"

    Private Sub dgvAssignments_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgvAssignments.DataError

    End Sub

#End Region

#Region "ParameterGrid1"

    Private Sub SolrotiaPropertyGrid1_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles SolrotiaPropertyGrid1.PropertyValueChanged
        RaiseEvent PropertyValueChanged(Me, e)
        RaiseEvent Changed(Me, New EventArgs)
    End Sub

#End Region


    Private Sub dgvAssignments_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dgvAssignments.CurrentCellDirtyStateChanged
        ' This fires on the first uncommitted change to a cell, before the new value reaches the
        ' bound assignment.
        RaiseEvent Changed(Me, New EventArgs)
    End Sub
End Class
