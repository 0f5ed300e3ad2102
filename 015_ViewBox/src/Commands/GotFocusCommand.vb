Imports System.Windows.Input
Imports ViewBox.ViewModels

Namespace Commands
''' <summary>
''' Each execution overwrites the shared view model's NavigationSource, so only the most recent
''' parameter is kept.
''' </summary>
Public Class GotFocusCommand
  Implements ICommand

  ''' <summary>
  ''' Execute writes into this view model instance that the command receives at construction.
  ''' </summary>
  Private ReadOnly _viewModel As MainWindowViewModel
  Public Sub New(viewModel As MainWindowViewModel)
    _viewModel = viewModel
  End Sub

  ''' <summary>
  ''' Any value, including Nothing, is stored as the view model's NavigationSource.
  ''' </summary>
  Public Sub Execute(parameter As Object) Implements ICommand.Execute
    _viewModel.NavigationSource = parameter
  End Sub

  ''' <summary>
  ''' This class never raises the event, and CanExecute always returns True, so bound controls stay
  ''' enabled.
  ''' </summary>
  Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

  Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
    Return True
  End Function

End Class
End Namespace
