Imports System.Windows.Input
Imports ViewBox.ViewModels

Namespace Commands
''' <summary>
''' Checks the database of the settings dialog (its view model is the parameter); errors are shown by
''' the check.
''' </summary>
Public Class CheckDatabaseCommand
  Implements ICommand

  Public Sub Execute(parameter As Object) Implements ICommand.Execute
    TryCast(parameter, ViewBoxSettingsViewModel)?.CheckDb()
  End Sub

  Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

  Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
    Return TypeOf parameter Is ViewBoxSettingsViewModel
  End Function
End Class
End Namespace
