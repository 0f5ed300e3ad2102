' A DataGrid column whose cells are borderless TextBoxes that edit the Value property of an object
' drawn from each row item. The column's own Binding supplies the path and converter that select
' that object, and the result becomes the TextBox DataContext. Display and editing elements are
' built identically.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data

Namespace Controls

    Public Class DataFilterGridTextColumn
        Inherits DataGridBoundColumn

        Protected Overrides Function GenerateElement(cell As DataGridCell, dataItem As Object) As FrameworkElement
            Dim element As New TextBox() With {.BorderThickness = New Thickness(0), .Margin = New Thickness(0)}
            ' This binding is relative to the DataContext set below. It resolves once that
            ' DataContext arrives, and every keystroke is written back to Value.
            element.SetBinding(TextBox.TextProperty, New Binding("Value") With {.Mode = BindingMode.TwoWay, .UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged})
            Dim columnBinding As Binding = TryCast(Me.Binding, Binding)
            ' The row item is the explicit Source, and the column's path and converter are reused,
            ' so each cell gets its own object.
            Dim dataContextBinding As New Binding() With {.Path = columnBinding.Path, .Source = dataItem, .Mode = BindingMode.TwoWay, .Converter = columnBinding.Converter, .ConverterParameter = columnBinding.ConverterParameter}
            element.SetBinding(TextBox.DataContextProperty, dataContextBinding)
            Return element
        End Function
        ''' <summary>
        ''' Mirrors GenerateElement.
        ''' </summary>
        Protected Overrides Function GenerateEditingElement(cell As DataGridCell, dataItem As Object) As FrameworkElement
            Dim element As New TextBox() With {.BorderThickness = New Thickness(0), .Margin = New Thickness(0)}
            element.SetBinding(TextBox.TextProperty, New Binding("Value") With {.Mode = BindingMode.TwoWay, .UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged})
            Dim columnBinding As Binding = TryCast(Me.Binding, Binding)
            Dim dataContextBinding As New Binding() With {.Path = columnBinding.Path, .Source = dataItem, .Mode = BindingMode.TwoWay, .Converter = columnBinding.Converter, .ConverterParameter = columnBinding.ConverterParameter}
            element.SetBinding(TextBox.DataContextProperty, dataContextBinding)
            Return element
        End Function

    End Class
End Namespace
