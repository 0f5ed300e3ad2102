' Selects the first item of the Selector that the BindingNavigator uses as its Source, then copies
' the resulting index back to the navigator. Nothing happens when the source is not a Selector.
' Enablement follows the navigator's CanGoToPrevious, and RaiseCanExecuteChangedEvent lets the
' owner trigger a re-query.
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports ViewBox.Controls

Namespace Commands
Public Class GoToFirstCommand
  Implements ICommand

  Private ReadOnly _bindingNavigator As BindingNavigator
  Public Sub New(bindingNavigator As BindingNavigator)
    _bindingNavigator = bindingNavigator
  End Sub

  Public Sub Execute(parameter As Object) Implements ICommand.Execute
    Dim vSelector As Selector = TryCast(_bindingNavigator.Source, Selector)
    If vSelector IsNot Nothing Then
      vSelector.SelectedIndex = 0
      ' The navigator takes the index from the selector after the change, so the two stay in step.
      _bindingNavigator.SelectedIndex = vSelector.SelectedIndex
    End If
  End Sub

  Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

  Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
    Return _bindingNavigator.CanGoToPrevious
  End Function

  Public Sub RaiseCanExecuteChangedEvent(sender As Object, e As EventArgs)
    RaiseEvent CanExecuteChanged(sender, e)
  End Sub
End Class
End Namespace
