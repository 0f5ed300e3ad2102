' Publishes a refresh request for one area on the global event hub. The area is fixed at
' construction, and the command is always executable.
Imports System.Windows.Input
Imports ViewBox.EventHub.GlobalEventHubs

Namespace Commands
Public Class RefreshAreaCommand
  Implements ICommand
  Private ReadOnly _area As ActionInformation.CallingEnum

  Public Sub New(area As ActionInformation.CallingEnum)
    _area = area
  End Sub

  Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

  Public Sub Execute(parameter As Object) Implements ICommand.Execute
    ' ClassArea publishes RefreshClassArea. Any other area value publishes RefreshLinkArea. Both
    ' are created with False.
    If _area = ActionInformation.CallingEnum.ClassArea Then
      EventHub.GlobalEventHubs.EventHub.Publish(New RefreshClassArea(False))
    Else
      EventHub.GlobalEventHubs.EventHub.Publish(New RefreshLinkArea(False))
    End If
  End Sub

  Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
    Return True
  End Function
End Class
End Namespace
