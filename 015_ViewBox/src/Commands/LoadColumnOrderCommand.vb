' Passes the DataGrid given as the command parameter, together with a name fixed at construction,
' to GridUtil.Load. The command is enabled only when the parameter is a DataGrid.
Imports System.Windows.Controls
Imports System.Windows.Input
Imports ViewBox.Controls

Namespace Commands
Public Class LoadColumnOrderCommand
  Implements ICommand

  ''' <summary>
  ''' The name is held as Object and converted back with CStr when Execute runs.
  ''' </summary>
  Private ReadOnly _saveName As Object
  Public Sub New(saveName As String)
    _saveName = saveName
  End Sub

  Public Sub Execute(parameter As Object) Implements ICommand.Execute
    Dim DataGrid As DataGrid = TryCast(parameter, DataGrid)
    If DataGrid IsNot Nothing Then
      ' The null check mirrors CanExecute, so a non-grid parameter does nothing.
      GridUtil.Load(DataGrid, CStr(_saveName))
    End If
  End Sub

  Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

  Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
    Return TypeOf parameter Is DataGrid
  End Function
End Class
End Namespace
