' A DataGrid column whose cells are borderless, editable CommandComboBox controls tied to a
' per-row object. The column's own Binding picks that object out of the row item and makes it the
' combo box's DataContext. The combo box then binds its Text to the object's Value, its items to
' SelectionList and its Command to UpdateSelectionListCommand. Display and editing cells are built
' the same way, so a cell behaves the same in or out of edit mode.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data

Namespace Controls

    Public Class DataFilterGridComboBoxColumn
        Inherits DataGridBoundColumn

        Protected Overrides Function GenerateElement(cell As DataGridCell, dataItem As Object) As FrameworkElement

            Dim element As New CommandComboBox() With {.BorderThickness = New Thickness(0), .IsEditable = True, .Margin = New Thickness(0)}
            ' With the PropertyChanged trigger, each typed character reaches Value at once instead
            ' of waiting for the box to lose focus.
            element.SetBinding(CommandComboBox.TextProperty, New Binding("Value") With {.Mode = BindingMode.TwoWay, .UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged})
            element.SetBinding(CommandComboBox.ItemsSourceProperty, New Binding("SelectionList") With {.UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged})
            element.SetBinding(CommandComboBox.CommandProperty, New Binding("UpdateSelectionListCommand"))
            ' The column's Binding must be a plain Binding, because its Path, Converter and
            ' ConverterParameter are copied into a new per-cell binding below.
            Dim columnBinding As Binding = TryCast(Me.Binding, Binding)
            ' Setting Source to dataItem makes the path resolve against the row item itself
            ' instead of an inherited DataContext. The three relative bindings above then resolve
            ' against whatever object this path yields.
            Dim dataContextBinding As New Binding() With {.Path = columnBinding.Path, .Source = dataItem, .Mode = BindingMode.TwoWay, .Converter = columnBinding.Converter, .ConverterParameter = columnBinding.ConverterParameter}
            element.SetBinding(CommandComboBox.DataContextProperty, dataContextBinding)
            Return element
        End Function
        ''' <summary>
        ''' Built exactly like GenerateElement, so entering edit mode swaps in an identical combo
        ''' box bound to the same object.
        ''' </summary>
        Protected Overrides Function GenerateEditingElement(cell As DataGridCell, dataItem As Object) As FrameworkElement
            Dim element As New CommandComboBox() With {.BorderThickness = New Thickness(0), .IsEditable = True, .Margin = New Thickness(0)}
            element.SetBinding(CommandComboBox.TextProperty, New Binding("Value") With {.Mode = BindingMode.TwoWay, .UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged})
            element.SetBinding(CommandComboBox.ItemsSourceProperty, New Binding("SelectionList") With {.UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged})
            element.SetBinding(CommandComboBox.CommandProperty, New Binding("UpdateSelectionListCommand"))
            Dim columnBinding As Binding = TryCast(Me.Binding, Binding)
            Dim dataContextBinding As New Binding() With {.Path = columnBinding.Path, .Source = dataItem, .Mode = BindingMode.TwoWay, .Converter = columnBinding.Converter, .ConverterParameter = columnBinding.ConverterParameter}
            element.SetBinding(CommandComboBox.DataContextProperty, dataContextBinding)
            Return element
        End Function

    End Class
End Namespace
