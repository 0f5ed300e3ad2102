Imports System.ComponentModel

''' <summary>
''' Where Mono's DataGridViewComboBoxCell differs from .NET's in what the assignment grids rely on:
''' with a DataSource, Mono's cell ignores DisplayMember and ValueMember when it shows and commits a
''' value. It shows the value's ToString and commits the chosen entry's text as the value, which the
''' bound property of a format type refuses; and its drop-down opens on the list's first entry
''' instead of the cell's value. This cell maps between the cell value (the ValueMember of a list
''' entry) and the shown text (its DisplayMember) through the list, and opens the drop-down on the
''' cell's entry, as .NET does. Under Mono a form makes its combo columns use it with
''' <see cref="Use"/> as the designer adds them.
''' </summary>
Friend Class ListComboBoxCell
    Inherits DataGridViewComboBoxCell

    Public Shared Sub Use(column As DataGridViewColumn)
        If Type.GetType("Mono.Runtime") IsNot Nothing AndAlso TypeOf column Is DataGridViewComboBoxColumn Then
            column.CellTemplate = New ListComboBoxCell
        End If
    End Sub

    Private Shared Function Member(item As Object, name As String) As Object
        If item Is Nothing OrElse String.IsNullOrEmpty(name) Then Return item
        Return TypeDescriptor.GetProperties(item).Find(name, True).GetValue(item)
    End Function

    ''' <summary>The list entry whose ValueMember is value, or whose shown text is text.</summary>
    Private Function Entry(value As Object, text As Object) As Object
        If DataSource Is Nothing Then Return Nothing
        For Each item In DirectCast(DataSource, IEnumerable)
            If If(text Is Nothing, Equals(Member(item, ValueMember), value), Equals(CStr(Member(item, DisplayMember)), text)) Then Return item
        Next
        Return Nothing
    End Function

    Protected Overrides Function GetFormattedValue(value As Object, rowIndex As Integer, ByRef cellStyle As DataGridViewCellStyle, valueTypeConverter As TypeConverter, formattedValueTypeConverter As TypeConverter, context As DataGridViewDataErrorContexts) As Object
        Dim item = Entry(value, Nothing)
        If item IsNot Nothing Then Return CStr(Member(item, DisplayMember))
        Return MyBase.GetFormattedValue(value, rowIndex, cellStyle, valueTypeConverter, formattedValueTypeConverter, context)
    End Function

    Public Overrides Function ParseFormattedValue(formattedValue As Object, cellStyle As DataGridViewCellStyle, formattedValueTypeConverter As TypeConverter, valueTypeConverter As TypeConverter) As Object
        Dim item = Entry(Nothing, If(formattedValue, ""))
        If item IsNot Nothing Then Return Member(item, ValueMember)
        Return MyBase.ParseFormattedValue(formattedValue, cellStyle, formattedValueTypeConverter, valueTypeConverter)
    End Function

    Public Overrides Sub InitializeEditingControl(rowIndex As Integer, initialFormattedValue As Object, dataGridViewCellStyle As DataGridViewCellStyle)
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        Dim combo = TryCast(DataGridView.EditingControl, ComboBox)
        Dim item = Entry(Nothing, If(initialFormattedValue, ""))
        If combo IsNot Nothing AndAlso item IsNot Nothing Then combo.SelectedItem = item
    End Sub

End Class
