Imports System.Windows.Input

Namespace Commands
''' <summary>
''' Runs an action (a job) for the rows selected in the class area and the link area, as the calling
''' area sees them, and carries out what the job returns: refresh the areas or close the ViewBox.
''' </summary>
Public Class ActionCommand
  Implements ICommand, SOLROTIA.FrameWork.EventHub.ISubscriber(Of EventHub.GlobalEventHubs.SelectedRows)

  Private ReadOnly _action As Action
  Private ReadOnly _area As ActionInformation.CallingEnum
  ''' <summary>
  ''' Filled by Receive only while Execute is subscribed, and reset at the start of each run so rows
  ''' from an earlier run never carry over.
  ''' </summary>
  Private _selectedRowsClassArea As EventHub.GlobalEventHubs.SelectedRows = Nothing
  Private _selectedRowsLinkArea As EventHub.GlobalEventHubs.SelectedRows = Nothing

  Public Sub New(action As Action, area As ActionInformation.CallingEnum)
    _action = action
    _area = area
  End Sub

  Public Sub Execute(parameter As Object) Implements ICommand.Execute
    _selectedRowsClassArea = Nothing
    _selectedRowsLinkArea = Nothing
    ' The areas answer GetSelectedRows by publishing SelectedRows, which Receive stores; the
    ' fields are read right after Unsubscribe, so the answers must arrive during Publish.
    EventHub.GlobalEventHubs.EventHub.Subscribe(Of EventHub.GlobalEventHubs.SelectedRows)(Me)
    EventHub.GlobalEventHubs.EventHub.Publish(New EventHub.GlobalEventHubs.GetSelectedRows())
    EventHub.GlobalEventHubs.EventHub.Unsubscribe(Of EventHub.GlobalEventHubs.SelectedRows)(Me)

    ' Class area rows are passed whichever area calls; link area rows only when this command
    ' belongs to the link area.
    Dim actionInfo As New ActionInformation With {.Calling = _area}
    If _selectedRowsClassArea IsNot Nothing Then
      actionInfo.ClassAreaGuid = _selectedRowsClassArea.ClassGuid
      actionInfo.ClassAreaSolrotiaGuids.AddRange(_selectedRowsClassArea.SolrotiaGuids)
    End If
    If _area = ActionInformation.CallingEnum.LinkArea AndAlso _selectedRowsLinkArea IsNot Nothing Then
      actionInfo.LinkAreaGuid = _selectedRowsLinkArea.ClassGuid
      actionInfo.Connection = _selectedRowsLinkArea.Connection
      actionInfo.ConnectedGuids.AddRange(_selectedRowsLinkArea.SolrotiaGuids)
    End If

    ' The result is a set of flags: CloseViewBox is checked first and ends the run, otherwise each
    ' refresh flag is handled on its own, so RefreshClassArea Or RefreshLinkArea publishes both
    ' refresh events.
    Dim result = _action.Execute(actionInfo)
    If (result And ActionExecuteEnum.CloseViewBox) <> 0 Then
      System.Windows.Application.Current.Shutdown()
      ' Returning here keeps any refresh event from being published after shutdown is requested.
      Return
    End If
    If (result And ActionExecuteEnum.RefreshClassArea) <> 0 Then EventHub.GlobalEventHubs.EventHub.Publish(New EventHub.GlobalEventHubs.RefreshClassArea(True))
    If (result And ActionExecuteEnum.RefreshLinkArea) <> 0 Then EventHub.GlobalEventHubs.EventHub.Publish(New EventHub.GlobalEventHubs.RefreshLinkArea(True))
  End Sub

  Public Sub Receive(subject As EventHub.GlobalEventHubs.SelectedRows) Implements SOLROTIA.FrameWork.EventHub.ISubscriber(Of EventHub.GlobalEventHubs.SelectedRows).Receive
    ' SelectedRows for any other area value are ignored; a later message for the same area
    ' overwrites the earlier one.
    Select Case subject.Area
      Case ActionInformation.CallingEnum.ClassArea
        _selectedRowsClassArea = subject
      Case ActionInformation.CallingEnum.LinkArea
        _selectedRowsLinkArea = subject
    End Select
  End Sub

  ''' <summary>
  ''' Never raised; since _action is read-only, the answer of CanExecute cannot change anyway.
  ''' </summary>
  Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

  Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
    Return _action IsNot Nothing
  End Function
End Class
End Namespace
