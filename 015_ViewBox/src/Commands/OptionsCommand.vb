' Opens the options window as a modal dialog owned by the application's main window. The command
' is always executable, and ShowDialog blocks until the window closes.
Imports System.Windows.Input

Namespace Commands
Public Class OptionsCommand
  Implements ICommand

  Public Sub Execute(parameter As Object) Implements ICommand.Execute
    Dim Dlg As New OptionsWindow With {.Owner = System.Windows.Application.Current.MainWindow}
    Dlg.ShowDialog()
  End Sub

  Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

  Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
    Return True
  End Function
End Class
End Namespace
