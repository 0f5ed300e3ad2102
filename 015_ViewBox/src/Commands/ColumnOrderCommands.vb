Imports System.Windows.Controls
Imports System.Windows.Input
Imports ViewBox.Controls

Namespace Commands
''' <summary>
''' Saves, deletes or resets the column order of a grid under a key (GridUtil), as LoadColumnOrderCommand
''' loads it.
''' </summary>
Public MustInherit Class ColumnOrderCommand
  Implements ICommand

  ''' <summary>
  ''' The key the grid's column order is stored under, fixed for each command instance.
  ''' </summary>
  Private ReadOnly _saveName As String

  Protected Sub New(saveName As String)
    _saveName = saveName
  End Sub

  ''' <summary>
  ''' Subclasses only choose which GridUtil operation runs; Execute has already checked the
  ''' parameter is a DataGrid.
  ''' </summary>
  Protected MustOverride Sub Run(grid As DataGrid, saveName As String)

  Public Sub Execute(parameter As Object) Implements ICommand.Execute
    Dim grid As DataGrid = TryCast(parameter, DataGrid)
    ' A parameter that is not a DataGrid is ignored without error, matching CanExecute.
    If grid IsNot Nothing Then Run(grid, _saveName)
  End Sub

  ''' <summary>
  ''' Never raised; CanExecute depends only on the type of the parameter.
  ''' </summary>
  Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

  Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
    Return TypeOf parameter Is DataGrid
  End Function
End Class

Public Class SaveColumnOrderCommand
  Inherits ColumnOrderCommand
  Public Sub New(saveName As String)
    MyBase.New(saveName)
  End Sub
  Protected Overrides Sub Run(grid As DataGrid, saveName As String)
    GridUtil.Save(grid, saveName)
  End Sub
End Class

Public Class DeleteColumnOrderCommand
  Inherits ColumnOrderCommand
  Public Sub New(saveName As String)
    MyBase.New(saveName)
  End Sub
  Protected Overrides Sub Run(grid As DataGrid, saveName As String)
    GridUtil.Delete(grid, saveName)
  End Sub
End Class

Public Class StandardColumnOrderCommand
  Inherits ColumnOrderCommand
  Public Sub New(saveName As String)
    MyBase.New(saveName)
  End Sub
  Protected Overrides Sub Run(grid As DataGrid, saveName As String)
    ' Standard gets the key as well as the grid, so the reset is tied to that key.
    GridUtil.Standard(grid, saveName)
  End Sub
End Class
End Namespace
