' Moves the navigator's Selector source one item forward, so index 2 becomes 3, then copies the
' new index back to the navigator. A source that is not a Selector is ignored. Enablement follows
' CanGoToNext, and RaiseCanExecuteChangedEvent lets the owner force a re-query.
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports ViewBox.Controls

Namespace Commands
Public Class GoToNextCommand
  Implements ICommand

  Private ReadOnly _bindingNavigator As BindingNavigator
  Public Sub New(bindingNavigator As BindingNavigator)
    _bindingNavigator = bindingNavigator
  End Sub

  Public Sub Execute(parameter As Object) Implements ICommand.Execute
    Dim vSelector As Selector = TryCast(_bindingNavigator.Source, Selector)
    If vSelector IsNot Nothing Then
      vSelector.SelectedIndex += 1
      _bindingNavigator.SelectedIndex = vSelector.SelectedIndex
    End If
  End Sub

  Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

  Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
    Return _bindingNavigator.CanGoToNext
  End Function


  Public Sub RaiseCanExecuteChangedEvent(sender As Object, e As EventArgs)
    RaiseEvent CanExecuteChanged(sender, e)
  End Sub
End Class
End Namespace
