''' <summary>
''' Where Mono's PropertyGrid differs from .NET's in what the editor's code relies on:
''' - Mono raises PropertyValueChanged with the property's new value as OldValue, while .NET gives
'''   the value before the change. The editor's handlers write OldValue back to refuse a name that
'''   already exists. Here the selected item's value is kept when it is selected and after each
'''   change, and under Mono the event goes on with that value as OldValue, as .NET reports it.
''' </summary>
Partial Class SolrotiaPropertyGrid

    Private _valueItem As GridItem
    Private _valueBefore As Object

    Private Sub KeepValueBefore()
        _valueItem = SelectedGridItem
        _valueBefore = If(_valueItem Is Nothing, Nothing, _valueItem.Value)
    End Sub

    Private Sub SolrotiaPropertyGrid_SelectedGridItemChanged(sender As Object, e As SelectedGridItemChangedEventArgs) Handles Me.SelectedGridItemChanged
        KeepValueBefore()
    End Sub

    Protected Overrides Sub OnPropertyValueChanged(e As PropertyValueChangedEventArgs)
        If Type.GetType("Mono.Runtime") IsNot Nothing AndAlso e.ChangedItem Is _valueItem Then
            e = New PropertyValueChangedEventArgs(e.ChangedItem, _valueBefore)
        End If
        MyBase.OnPropertyValueChanged(e)
        KeepValueBefore()
    End Sub

End Class
