' An attached Boolean? property that a view model can bind to a window. When its value changes,
' the callback copies it into Window.DialogResult, which closes a window opened with ShowDialog.
' The callback fires only on an actual change, so setting the same value twice has no effect.
Imports System.Windows

Namespace XamlUtilities
Public Class DialogResultBehavior
    Public Shared ReadOnly DialogResultProperty As DependencyProperty =
      DependencyProperty.RegisterAttached("DialogResult", GetType(Boolean?),
      GetType(DialogResultBehavior), New PropertyMetadata(New PropertyChangedCallback(AddressOf DialogResultPropertyChanged)))

    Private Shared Sub DialogResultPropertyChanged(ByVal dependencyObject As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        ' Targets other than a Window are ignored.
        Dim childWindow = TryCast(dependencyObject, Window)
        If childWindow IsNot Nothing Then
            childWindow.DialogResult = CType(e.NewValue, Boolean?)
        End If
    End Sub

    Public Shared Function GetDialogResult(ByVal childWindow As Window) As Boolean?
        Return CType(childWindow.GetValue(DialogResultProperty), Boolean?)
    End Function

    Public Shared Sub SetDialogResult(ByVal childWindow As Window, ByVal value As Boolean?)
        childWindow.SetValue(DialogResultProperty, value)
    End Sub
End Class
End Namespace
