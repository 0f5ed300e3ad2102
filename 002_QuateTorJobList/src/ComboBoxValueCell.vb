''' <summary>
''' A combo box cell over a DataTable of DisplayMember/ValueMember rows that shows the text of its value
''' and keeps the value of the text chosen, as the combo box cell of .NET does; Mono's shows and keeps
''' the value as text. Its list is the column's, as .NET's column hands a new DataSource on to its cells;
''' Mono's keeps it in the template alone, so a cell edited later would offer the list it was made with.
''' </summary>
Friend Class ComboBoxValueCell
    Inherits DataGridViewComboBoxCell

    Private Function Lookup(value As Object, fromMember As String, toMember As String) As Object
        Dim table = TryCast(DataSource, DataTable)
        Dim row = table?.Rows.Cast(Of DataRow).FirstOrDefault(Function(r) Object.Equals(r(fromMember).ToString, If(value, "").ToString))
        Return If(row Is Nothing, value, row(toMember))
    End Function

    Public Overrides Sub InitializeEditingControl(rowIndex As Integer, initialFormattedValue As Object, dataGridViewCellStyle As DataGridViewCellStyle)
        Dim column = TryCast(OwningColumn, DataGridViewComboBoxColumn)
        If column IsNot Nothing AndAlso column.DataSource IsNot DataSource Then DataSource = column.DataSource
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
    End Sub

    Public Overrides Function ParseFormattedValue(formattedValue As Object, cellStyle As DataGridViewCellStyle, formattedValueTypeConverter As ComponentModel.TypeConverter, valueTypeConverter As ComponentModel.TypeConverter) As Object
        Return Lookup(formattedValue, DisplayMember, ValueMember)
    End Function

    Protected Overrides Function GetFormattedValue(value As Object, rowIndex As Integer, ByRef cellStyle As DataGridViewCellStyle, valueTypeConverter As ComponentModel.TypeConverter, formattedValueTypeConverter As ComponentModel.TypeConverter, context As DataGridViewDataErrorContexts) As Object
        Return If(Lookup(value, ValueMember, DisplayMember), "").ToString
    End Function

End Class
