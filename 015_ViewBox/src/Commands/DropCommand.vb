' Handles a drop onto the link area by linking the rows selected in the class area to the rows
' carried in the drag payload. CanExecute and Execute both first ask the global event hub for the
' current selections. Replies come back through Receive into the two selection fields. Execute
' then deserializes the DragDropClass payload and removes self-links when both areas show the same
' class. It asks for confirmation if a link already exists, then passes an ActionInformation to
' the link area model's ConnectionAddAction and reloads that area.
Imports System.Windows
Imports System.Windows.Input
Imports ViewBox.DragDropBase

Namespace Commands
''' <summary>
''' Drop Row in Link Area
''' </summary>
Public Class DropCommand
  Implements ICommand, SOLROTIA.FrameWork.EventHub.ISubscriber(Of EventHub.GlobalEventHubs.SelectedRows)

  ''' <summary>
  ''' Last class-area selection delivered to Receive. It is never reset, so it keeps the previous
  ''' reply until a new one arrives.
  ''' </summary>
  Private _selectedRowsClassArea As EventHub.GlobalEventHubs.SelectedRows = Nothing
  ''' <summary>
  ''' Last link-area selection. Its ConnectedClassVM supplies the model and the data that Execute
  ''' works on.
  ''' </summary>
  Private _selectedRowsLinkArea As EventHub.GlobalEventHubs.SelectedRows = Nothing
  Public Sub Execute(parameter As Object) Implements ICommand.Execute
    Dim myDrpEventArgs As DragEventArgs = TryCast(parameter, DragEventArgs)
    If myDrpEventArgs Is Nothing OrElse myDrpEventArgs.Data Is Nothing Then Return
    Dim dragData As DragDropClass
    ' The payload is stored as a byte array under the full type name of DragDropClass. A missing
    ' format or a failed deserialization ends the drop without any message.
    If myDrpEventArgs.Data.GetDataPresent(GetType(DragDropClass).ToString) Then
      dragData = DragDropClass.DragDropSer(TryCast(myDrpEventArgs.Data.GetData(GetType(DragDropClass).ToString), Byte()))
      If dragData Is Nothing Then Exit Sub
    Else
      Exit Sub
    End If
    ' Refreshes both selections, because they may have changed since CanExecute ran.
    GetSlectionInformation()
    Dim mvm = _selectedRowsLinkArea.ConnectedClassVM
    ' Without an add action on the link area model there is nothing to run.
    If mvm.Model.ConnectionAddAction Is Nothing Then Exit Sub
    ' When both areas show the same class, class-area rows that are also being dragged are
    ' removed, comparing case-insensitively, so no row is linked to itself. This edits the list
    ' inside the received selection object. If every selected row was removed, nothing is left to
    ' link.
    If _selectedRowsClassArea.ClassGuid = _selectedRowsLinkArea.ClassGuid Then
      _selectedRowsClassArea.SolrotiaGuids.RemoveAll(Function(dpsguid) dragData.SolrotiaGuids.Contains(dpsguid, StringComparer.OrdinalIgnoreCase))
      If _selectedRowsClassArea.SolrotiaGuids.Count = 0 Then Exit Sub
    End If

    ' With one class-area row, existing links are checked against the data the link area has
    ' already loaded. With several rows, each row's links are loaded through Model.GetData.
    If _selectedRowsClassArea.SolrotiaGuids.Count = 1 Then
      'Prüfen ob verknpüfung schon vorhanden ist
      Using dv As New DataView(mvm.LinkAreaData)
        ' Builds an IN filter on the column named by Datasource.Index. Dragged guids a and b give
        ' "<column> IN ('a','b')", and any matching row means a link already exists.
        dv.RowFilter = $"{mvm.Model.Class.Datasource.Index} IN ('{String.Join("','", dragData.SolrotiaGuids)}')"
        If dv.Count > 0 Then
          ' No is the default button. No cancels the drop, and Yes continues to the add action.
          If MsgBox(My.Resources.Language.Msg_ConnectionExists, MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Resources.Language.Global_Title) = MsgBoxResult.No Then
            Return
          End If
        End If
      End Using
    Else
      'Prüfen ob verknpüfung schon vorhanden ist
      For Each linkassigngguid In _selectedRowsClassArea.SolrotiaGuids
        Dim dt As DataTable = mvm.Model.GetData(linkassigngguid)
        If dt.Rows.Count > 0 Then
          Using dv As New DataView(dt)
            dv.RowFilter = $"{mvm.Model.Class.Datasource.Index} IN ('{String.Join("','", dragData.SolrotiaGuids)}')"
            If dv.Count > 0 Then
              ' Yes stops checking the remaining rows and goes on to add the links. No cancels the
              ' whole drop.
              If MsgBox(My.Resources.Language.Msg_ConnectionExists, MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Resources.Language.Global_Title) = MsgBoxResult.Yes Then
                Exit For
              End If
              Return
            End If
          End Using
        End If
      Next
    End If

    ' Class-area guids are the sources and the dragged guids are the targets. Calling marks the
    ' link area as the origin.
    Dim actionInfo = New ActionInformation With {.ClassAreaGuid = _selectedRowsClassArea.ClassGuid, .LinkAreaGuid = _selectedRowsLinkArea.ClassGuid, .Calling = ActionInformation.CallingEnum.LinkArea}
    actionInfo.Connection = _selectedRowsLinkArea.Connection
    actionInfo.ClassAreaSolrotiaGuids.AddRange(_selectedRowsClassArea.SolrotiaGuids)
    actionInfo.ConnectedGuids.AddRange(dragData.SolrotiaGuids)
    mvm.Model.ConnectionAddAction.Execute(actionInfo)
    ' Reloads the link area so the new links appear.
    mvm.ReloadData(False)
  End Sub

  ''' <summary>
  ''' The subscription lasts only around the Publish of a GetSelectedRows request, so only replies
  ''' delivered during that call update the fields through Receive.
  ''' </summary>
  Private Sub GetSlectionInformation()
    EventHub.GlobalEventHubs.EventHub.Subscribe(Of EventHub.GlobalEventHubs.SelectedRows)(Me)
    EventHub.GlobalEventHubs.EventHub.Publish(New EventHub.GlobalEventHubs.GetSelectedRows())
    EventHub.GlobalEventHubs.EventHub.Unsubscribe(Of EventHub.GlobalEventHubs.SelectedRows)(Me)
  End Sub

  Public Sub Receive(subject As EventHub.GlobalEventHubs.SelectedRows) Implements SOLROTIA.FrameWork.EventHub.ISubscriber(Of EventHub.GlobalEventHubs.SelectedRows).Receive
    ' Replies are sorted by Area, and any other area value is ignored.
    Select Case subject.Area
      Case ActionInformation.CallingEnum.ClassArea
        _selectedRowsClassArea = subject
      Case ActionInformation.CallingEnum.LinkArea
        _selectedRowsLinkArea = subject
    End Select
  End Sub

  Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

  Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
    'Selections Ermitteln
    GetSlectionInformation()
    ' Returns True only when the class area has a class and at least one selected row, the link
    ' area has a class, and the payload deserializes with the same class as the link area.
    If _selectedRowsClassArea Is Nothing OrElse String.IsNullOrEmpty(_selectedRowsClassArea.ClassGuid) OrElse Not _selectedRowsClassArea.SolrotiaGuids.Any Then Return False
    If _selectedRowsLinkArea Is Nothing OrElse String.IsNullOrEmpty(_selectedRowsLinkArea.ClassGuid) Then Return False
    Dim myDrpEventArgs As DragEventArgs = TryCast(parameter, DragEventArgs)
    If myDrpEventArgs Is Nothing Then Return False
    If myDrpEventArgs.Data Is Nothing Then Return False
    If myDrpEventArgs.Data.GetDataPresent(GetType(DragDropClass).ToString) Then
      Dim dragData As DragDropClass = DragDropClass.DragDropSer(TryCast(myDrpEventArgs.Data.GetData(GetType(DragDropClass).ToString), Byte()))
      If dragData IsNot Nothing AndAlso _selectedRowsLinkArea.ClassGuid = dragData.ClassGuid Then
        'nur wenn die Klasse in der Linkarea angezeigt wird können wir einen linhk anlegen
        Return True
      End If
    End If
    Return False
  End Function
End Class
End Namespace
