' Edits a list of action items in a grid with one checkbox column per group from GroupList.List,
' where each checkbox shows and toggles whether an item belongs to that group. SetActions binds
' the caller's list through a shared BindingSource, rebuilds the group columns, rebinds and fills
' the checkboxes. The _changeActiv flag is cleared whenever code writes cells itself, so only user
' edits change group membership or raise Changed. Rows can be reordered by dragging from the row
' header or name column: DragOver sets the marker rows that RowPostPaint draws and picks the
' insert index that DragDrop uses. A context menu adds actions picked from a copied node tree,
' deletes the selected rows, or raises GotoAction for a single row.
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports ViewBox.Interface

Partial Public Class ActionsConfiguration

    ''' <summary>
    ''' Raised for user edits: a cell turning dirty while _changeActiv is set, a group checkbox
    ''' changing membership, a reorder by drop, a deletion or an addition.
    ''' </summary>
    Public Event Changed(sender As Object, e As EventArgs)
    ''' <summary>
    ''' Event data for GotoAction, carrying the action item of the one selected row.
    ''' </summary>
    Public Class GotoEventArgs
        Inherits EventArgs

        Private ReadOnly _actionItem As ActionItem = Nothing

        Public Sub New(actionItem As ActionItem)
            Me._actionItem = actionItem
        End Sub

        Public ReadOnly Property ActionItem As ActionItem
            Get
                Return Me._actionItem
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Raised by the Goto menu entry only when exactly one row is selected.
    ''' </summary>
    Public Event GotoAction(sender As Object, e As GotoEventArgs)

  ''' <summary>
  ''' Parent node whose children are offered as actions to add; it is set in SetActions and is never
  ''' modified, because only copies of its children are shown.
  ''' </summary>
  Private _nodeActions As Node
  ''' <summary>
  ''' Set before the rebind that follows an add or delete, so that CellFormatting skips image
  ''' lookups in between; GridRebind clears it again.
  ''' </summary>
  Private _noCellFormating As Boolean = False
  ''' <summary>
  ''' Gates Changed and the write-back of checkbox values into item groups; it is false while code
  ''' fills cells so that programmatic values are not taken as user edits.
  ''' </summary>
  Private _changeActiv As Boolean = True
  ''' <summary>
  ''' Sits between the caller's list and the grid; inserts, removes and adds made through it change
  ''' that list itself.
  ''' </summary>
  Private _bs As New BindingSource

  Public Sub New()

    ' Dieser Aufruf ist für den Designer erforderlich.
    Me.InitializeComponent()

    ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    Me.lblCaption.Text = My.Resources.Language.ActionsConfiguration_lblCaption
    Me.cmsDelete.Text = My.Resources.Language.Menu_Delete
    Me.cmsNew.Text = My.Resources.Language.Menu_New
    Me.cmsGoto.Text = My.Resources.Language.Menu_Goto
    Me.colIcon.HeaderText = My.Resources.Language.ActionsConfiguration_dgvActions_colIcon
    Me.colName.HeaderText = My.Resources.Language.ActionsConfiguration_dgvActions_colName
    Me.colDescription.HeaderText = My.Resources.Language.ActionsConfiguration_dgvActions_colDescription

  End Sub

  ''' <summary>
  ''' Clear runs first and leaves _changeActiv false, so the column rebuild and checkbox fill below
  ''' raise nothing; the flag is set to true only at the end.
  ''' </summary>
  Public Sub SetActions(actions As List(Of ActionItem), nodeActions As Node)
    Clear()

    Me._changeActiv = False
    Me._nodeActions = nodeActions
    Me._bs.DataSource = actions

    ' falls man keine Tagcolumns von grps löschen würde, könnten die gruppen mehrmals anzeigt werden
    Dim listRemove As New List(Of DataGridViewColumn)
    For Each col As DataGridViewColumn In dgvActions.Columns
      If TypeOf col.Tag Is Group Then
        listRemove.Add(col)
      End If
    Next
    For Each col As DataGridViewColumn In listRemove
      dgvActions.Columns.Remove(col)
    Next

    ' The column Tag holds the group so that later handlers can map a column back to its group;
    ' columns whose Tag is not a Group are left alone.
    For Each grp In GroupList.List
      Dim colGroup As New DataGridViewCheckBoxColumn()
      colGroup.HeaderText = grp.Name
      colGroup.Tag = grp
      colGroup.Name = grp.Name
      colGroup.TrueValue = True
      colGroup.FalseValue = False
      dgvActions.Columns.Add(colGroup)
    Next
    GridRebind()

    CheckCheckboxes()
    Me._changeActiv = True
  End Sub

  ''' <summary>
  ''' After a bare Clear the flag stays false, so no Changed events are raised until SetActions runs
  ''' again.
  ''' </summary>
  Public Sub Clear()
    Me._changeActiv = False
    Me._bs.DataSource = Nothing
    Me.dgvActions.DataSource = Nothing
  End Sub

  ''' <summary>
  ''' Moving focus to the control and back makes a pending cell editor commit; the result is the
  ''' grid's own EndEdit.
  ''' </summary>
  Public Function EndEdit() As Boolean
    Dim c As Control = Me.ActiveControl
    Me.Focus()
    If c IsNot Nothing Then
      c.Focus()
    End If
    Return Me.dgvActions.EndEdit()
  End Function

  ''' <summary>
  ''' Supplies the image column from the bound item's Action.Picture, or a blank 32x32 bitmap when
  ''' there is none; a row without an ActionItem throws on .Action and is swallowed by the catch.
  ''' </summary>
  Private Sub dgvActions_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgvActions.CellFormatting
    If Not Me._noCellFormating AndAlso e.DesiredType Is GetType(Image) AndAlso Me.dgvActions.Rows.Count > 0 Then
      Try
        Dim act = TryCast(dgvActions.Rows(e.RowIndex).DataBoundItem, ActionItem).Action
        e.Value = act.Picture
        If e.Value Is Nothing Then
          e.Value = New Bitmap(32, 32)
        End If
      Catch ex As Exception
        'ignore invalid culumns
      End Try
    End If
  End Sub

  Private Sub dgvActions_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgvActions.DataError
  End Sub

  ''' <summary>
  ''' Sets each group checkbox from whether that row's item contains the group; the flag is saved
  ''' and restored so that these writes pass through CellValueChanged unrecorded and a caller keeps
  ''' its own flag state.
  ''' </summary>
  Private Sub CheckCheckboxes()
    Dim ChangeActivBack = Me._changeActiv
    Me._changeActiv = False

    For Each dgvRow As DataGridViewRow In dgvActions.Rows
      For Each col As DataGridViewColumn In dgvActions.Columns
        If TypeOf col Is DataGridViewCheckBoxColumn Then
          Dim item = TryCast(dgvRow.DataBoundItem, ActionItem)
          If item IsNot Nothing Then
            Dim grp As Group = TryCast(dgvActions.Columns(col.Index).Tag, Group)
            If grp IsNot Nothing Then
              dgvRow.Cells(col.Index).Value = item.Groups.Contains(grp)
            End If
          End If
        End If
      Next
    Next

    Me._changeActiv = ChangeActivBack
  End Sub

  ''' <summary>
  ''' Fires as soon as a cell turns dirty, before the value is committed, so the host learns of a
  ''' pending edit early.
  ''' </summary>
  Private Sub dgvActions_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dgvActions.CurrentCellDirtyStateChanged
    If Me._changeActiv Then
      RaiseEvent Changed(Me, New EventArgs())
    End If
  End Sub

  Private Sub dgvActions_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles dgvActions.CellValidated
  End Sub

  ''' <summary>
  ''' Membership changes only when the checkbox disagrees with it, so a group is never added twice,
  ''' and Changed is raised only on a real add or remove.
  ''' </summary>
  Private Sub dgvActions_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvActions.CellValueChanged
    If TypeOf dgvActions.Columns(e.ColumnIndex) Is DataGridViewCheckBoxColumn AndAlso Me._changeActiv Then
      Dim checked As Boolean = CBool(dgvActions.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)
      Dim actionItem = TryCast(dgvActions.Rows(e.RowIndex).DataBoundItem, ActionItem)
      If actionItem IsNot Nothing Then
        Dim grp As Group = TryCast(dgvActions.Columns(e.ColumnIndex).Tag, Group)
        If grp IsNot Nothing Then
          If actionItem.Groups.Contains(grp) Then
            If Not checked Then
              actionItem.Groups.Remove(grp)
              If Me._changeActiv Then
                RaiseEvent Changed(Me, New EventArgs())
              End If
            End If
          Else
            If checked Then
              actionItem.Groups.Add(grp)
              If Me._changeActiv Then
                RaiseEvent Changed(Me, New EventArgs())
              End If
            End If
          End If
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' A value of -99 in _rowTop or _rowBottom matches no row, so no marker is drawn; otherwise a
  ''' 1-pixel line goes on the top edge of _rowTop, or a 2-pixel line on the last pixel row of
  ''' _rowBottom.
  ''' </summary>
  Private Sub dgvActions_RowPostPaint(sender As Object, e As DataGridViewRowPostPaintEventArgs) Handles dgvActions.RowPostPaint
    'show a line where the mouse is 
    'Template from https://www.codeproject.com/Tips/505980/Draggable-Rows-Inside-DataGridView

    Dim index As Integer = e.RowIndex

    If (index = Me._rowTop) Then
      Dim myBrush As Brush = Brushes.Black
      Dim myRect As New Rectangle(e.RowBounds.X, e.RowBounds.Y, e.RowBounds.Width, 1)
      e.Graphics.FillRectangle(myBrush, myRect)
    ElseIf (index = Me._rowBottom) Then
      Dim myBrush As Brush = Brushes.Black
      Dim myRect As New Rectangle(e.RowBounds.X, e.RowBounds.Y + e.RowBounds.Height - 1, e.RowBounds.Width, 2)
      e.Graphics.FillRectangle(myBrush, myRect)
    End If
  End Sub

  <DebuggerStepThrough()>
  Private Sub dgvActions_MouseMove(sender As Object, e As MouseEventArgs) Handles dgvActions.MouseMove
    ' A drag starts only once the left button leaves the drag-size rectangle around the press
    ' point; the payload is the pressed row index as Int32, which DragDrop reads back.
    If ((e.Button And MouseButtons.Left) = MouseButtons.Left) Then
      If (Me._mouseDownRectangle <> Rectangle.Empty AndAlso Not Me._mouseDownRectangle.Contains(e.X, e.Y)) Then
        dgvActions.DoDragDrop(Me._rowIndexFromMouseDown, DragDropEffects.Move)
      End If
    End If
  End Sub

  <DebuggerStepThrough()>
  Private Sub dgvActions_MouseDown(sender As Object, e As MouseEventArgs) Handles dgvActions.MouseDown
    ' Only a press on a row header or on the name column arms a drag, so clicks on checkbox cells
    ' never start one; a hit on no row (-1) leaves the rectangle empty.
    Me._mouseDownRectangle = Rectangle.Empty
    If dgvActions.HitTest(e.X, e.Y).Type = DataGridViewHitTestType.RowHeader Or dgvActions.HitTest(e.X, e.Y).ColumnIndex = dgvActions.Columns("colName").Index Then
      Me._rowIndexFromMouseDown = dgvActions.HitTest(e.X, e.Y).RowIndex
      If (Me._rowIndexFromMouseDown <> -1) Then
        Dim sizeDragRectangle As Size = SystemInformation.DragSize
        Me._mouseDownRectangle = New Rectangle(New Point(e.X - (sizeDragRectangle.Width \ 2), e.Y - (sizeDragRectangle.Height \ 2)), sizeDragRectangle)
      End If
    End If
  End Sub

  <DebuggerStepThrough()>
  Private Sub dgvActions_DragOver(sender As Object, e As DragEventArgs) Handles dgvActions.DragOver
    e.Effect = DragDropEffects.Move

    ' The drag event reports screen coordinates, so they are converted before the hit test.
    Dim clientPoint As Point = dgvActions.PointToClient(New Point(e.X, e.Y))

    Dim rowIndex As Integer = dgvActions.HitTest(clientPoint.X, clientPoint.Y).RowIndex
    Dim rowTopOld As Integer = Me._rowTop
    Dim rowBottomOld As Integer = Me._rowBottom

    Me._rowTop = -99
    Me._rowBottom = -99

    If (rowIndex <> -1) Then
      'Set a line either at the top or bottom of the row
      Dim yMiddleTop As Integer = dgvActions.GetRowDisplayRectangle(rowIndex, False).Top
      Dim yMiddleBottom As Integer = dgvActions.GetRowDisplayRectangle(rowIndex, False).Bottom
      ' For a row spanning y 40 to 62 the middle is 51; a pointer at 45 targets a drop before this
      ' row, and a pointer at 55 targets one after it.
      Dim yMiddle As Integer = CInt((yMiddleTop + yMiddleBottom) / 2)
      If (clientPoint.Y < yMiddle) Then
        'Set a line at the top (before) the row under the mouse
        Me._rowTop = rowIndex

        Dim rowIndexBottom As Integer = rowIndex - 1
        Me._rowIndexOfItemUnderMouseToDrop = rowIndex
        If (rowIndexBottom >= 0) Then
          Me._rowBottom = rowIndexBottom
          If (Not dgvActions.Rows(rowIndexBottom).Displayed) Then
            'Scroll to show the row one up
            dgvActions.FirstDisplayedScrollingRowIndex = dgvActions.FirstDisplayedScrollingRowIndex - 1
          End If
        End If
      Else
        'Set a line at the bottom (after) the row under the mouse
        Me._rowBottom = rowIndex

        Dim rowIndexTop As Integer = rowIndex + 1
        Me._rowIndexOfItemUnderMouseToDrop = rowIndex

        ' This always holds for a hit row, so the lower half targets rowIndex+1; on the last row
        ' that equals Rows.Count, and Insert then appends.
        If (rowIndexTop <= dgvActions.Rows.Count) Then
          'There is a row below
          Me._rowIndexOfItemUnderMouseToDrop = rowIndexTop
        End If
        If (rowIndexTop < dgvActions.Rows.Count) Then
          'There is a row below
          Me._rowTop = rowIndexTop
          ' When the neighbouring row is hidden, the grid scrolls by one row, so holding the drag
          ' near an edge keeps revealing rows.
          If (Not dgvActions.Rows(rowIndexTop).Displayed) Then
            'Scroll to show the row one down
            dgvActions.FirstDisplayedScrollingRowIndex = dgvActions.FirstDisplayedScrollingRowIndex + 1
          End If
        End If
      End If
    Else
      Me._rowTop = -99
      Me._rowBottom = -99
      Me._rowIndexOfItemUnderMouseToDrop = -1
    End If

    'Draw the line again
    Dim rowsToInvalidate As New List(Of Integer)

    If (Me._rowTop <> rowTopOld) Then
      If (Me._rowTop <> -99) Then
        If (Not rowsToInvalidate.Contains(Me._rowTop)) Then
          rowsToInvalidate.Add(Me._rowTop)
        End If
      End If
      If (rowTopOld <> -99) Then
        If (Not rowsToInvalidate.Contains(rowTopOld)) Then
          rowsToInvalidate.Add(rowTopOld)
        End If
      End If
    End If

    If (Me._rowBottom <> rowBottomOld) Then
      If (Me._rowBottom <> -99) Then
        If (Not rowsToInvalidate.Contains(Me._rowBottom)) Then
          rowsToInvalidate.Add(Me._rowBottom)
        End If
      End If
      If (rowBottomOld <> -99) Then
        If (Not rowsToInvalidate.Contains(rowBottomOld)) Then
          rowsToInvalidate.Add(rowBottomOld)
        End If
      End If
    End If

    For Each rowIndex In rowsToInvalidate
      dgvActions.InvalidateRow(rowIndex)
    Next
  End Sub

  ''' <summary>
  ''' Removes the markers when the drag leaves; the drop target is reset only when a drop happens.
  ''' </summary>
  Private Sub dgvActions_DragLeave(sender As Object, e As EventArgs) Handles dgvActions.DragLeave
    Dim rowsToInvalidate As New List(Of Integer)
    If (Me._rowTop <> -99) Then
      rowsToInvalidate.Add(Me._rowTop)
    End If
    If (Me._rowBottom <> -99) Then
      rowsToInvalidate.Add(Me._rowBottom)
    End If
    Me._rowTop = -99
    Me._rowBottom = -99
    For Each rowIndex In rowsToInvalidate
      dgvActions.InvalidateRow(rowIndex)
    Next
  End Sub

  Private Sub dgvActions_DragDrop(sender As Object, e As DragEventArgs) Handles dgvActions.DragDrop
    ' Remove the line
    Dim rowsToInvalidate As New List(Of Integer)
    If (Me._rowTop <> -99) Then
      rowsToInvalidate.Add(Me._rowTop)
    End If
    If (Me._rowBottom <> -99) Then
      rowsToInvalidate.Add(Me._rowBottom)
    End If
    Me._rowTop = -99
    Me._rowBottom = -99
    For Each rowIndex In rowsToInvalidate
      dgvActions.InvalidateRow(rowIndex)
    Next

    ' A dummy keeps the list length unchanged while the item is removed, so the target index still
    ' counts the original rows. Moving B (1) to target 4 in A B C D E F gives A X B C D E F, then
    ' A X C D E F, then A X C D B E F, and finally A C D B E F, with B before E; without the dummy
    ' B would land after E.
    If (Me._rowIndexOfItemUnderMouseToDrop <> -1) Then
      If (e.Effect = DragDropEffects.Move) AndAlso e.Data.GetDataPresent(GetType(Int32)) Then
        Dim rowIndexFromMouseDown As Integer = CInt(e.Data.GetData(GetType(Int32)))

        Dim item = CType(Me._bs(rowIndexFromMouseDown), ActionItem)

        Dim DummyItem = New ActionItem(New Action)
        DummyItem.Action.Name = "Dummy"
        _bs.Insert(rowIndexFromMouseDown, DummyItem)
        _bs.Remove(item)
        _bs.Insert(Me._rowIndexOfItemUnderMouseToDrop, item)
        _bs.Remove(DummyItem)

        dgvActions.Refresh()
        ' The current cell follows the item to its new row; the checkbox columns are unbound, so
        ' their values stay with row positions until CheckCheckboxes refills them.
        dgvActions.CurrentCell = dgvActions.Rows(_bs.IndexOf(item)).Cells(dgvActions.FirstDisplayedCell.ColumnIndex)

        CheckCheckboxes()

        RaiseEvent Changed(Me, New EventArgs())
      End If
      ' The target is reset after every drop attempt.
      Me._rowIndexOfItemUnderMouseToDrop = -1
    End If
  End Sub

  ''' <summary>
  ''' A right-click on a row selects only that row and enables Delete and Goto, unless several rows
  ''' are already selected; on headers or empty space (-1) only New is enabled.
  ''' </summary>
  Private Sub dgvActions_RowContextMenuStripNeeded(sender As Object, e As DataGridViewRowContextMenuStripNeededEventArgs) Handles dgvActions.RowContextMenuStripNeeded
    cmsDelete.Enabled = False
    cmsNew.Enabled = True
    cmsGoto.Enabled = False
    If dgvActions.SelectedRows.Count > 1 Then
      cmsDelete.Enabled = True
    Else
      If e.RowIndex >= 0 Then
        dgvActions.ClearSelection()
        dgvActions.Rows(e.RowIndex).Selected = True

        cmsDelete.Enabled = True
        cmsGoto.Enabled = True
      End If
    End If
  End Sub

  ''' <summary>
  ''' A left click on empty grid space clears the selection.
  ''' </summary>
  Private Sub dgvActions_MouseClick(sender As Object, e As MouseEventArgs) Handles dgvActions.MouseClick
    If e.Button = Windows.Forms.MouseButtons.Left AndAlso dgvActions.HitTest(e.X, e.Y).Type = DataGridViewHitTestType.None Then
      dgvActions.ClearSelection()
    End If
  End Sub

  ''' <summary>
  ''' When Delete is disabled the menu can only add, so any leftover selection is cleared.
  ''' </summary>
  Private Sub ContextMenuStripActions_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStripActions.Opening
    If Not cmsDelete.Enabled Then
      dgvActions.ClearSelection()
    End If
  End Sub

  ''' <summary>
  ''' Menu entries return to their default state for the next opening.
  ''' </summary>
  Private Sub ContextMenuStripActions_Closed(sender As Object, e As ToolStripDropDownClosedEventArgs) Handles ContextMenuStripActions.Closed
    cmsDelete.Enabled = False
    cmsNew.Enabled = True
    cmsGoto.Enabled = False
  End Sub

  ''' <summary>
  ''' Drag state: the rectangle is armed by MouseDown, then come the pressed row, the insert index
  ''' from DragOver (-1 for none) and the marker rows (-99 for none).
  ''' </summary>
  Private _mouseDownRectangle As Rectangle
  Private _rowIndexFromMouseDown As Integer
  Private _rowIndexOfItemUnderMouseToDrop As Integer = -1
  Private _rowTop As Integer = -99
  Private _rowBottom As Integer = -99


  Private Sub tsmContextNew_Click(sender As Object, e As EventArgs) Handles cmsNew.Click
    ShowActionSelection(Me._nodeActions)
  End Sub

  ''' <summary>
  ''' Confirmation is asked only when rows are selected, and any answer other than Yes cancels;
  ''' deleted items leave the caller's list through the binding source before the grid is rebound.
  ''' </summary>
  Private Sub cmsDelete_Click(sender As Object, e As EventArgs) Handles cmsDelete.Click
    If dgvActions.SelectedRows.Count > 0 Then
      If MsgBox(My.Resources.Language.Msg_DeleteAction, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, My.Resources.Language.Global_Title) <> MsgBoxResult.Yes Then
        Exit Sub
      End If
    End If

    Dim changed As Boolean = False
    For Each row As DataGridViewRow In dgvActions.SelectedRows
      Dim item = TryCast(row.DataBoundItem, ActionItem)
      Me._bs.Remove(item)
      changed = True
    Next
    If changed Then
      Me._noCellFormating = True
      RaiseEvent Changed(Me, New EventArgs())
      GridRebind()
    End If
  End Sub

  Private Sub tsmContextGoto_Click(sender As Object, e As EventArgs) Handles cmsGoto.Click
    If dgvActions.SelectedRows.Count = 1 Then
      Dim item = TryCast(dgvActions.SelectedRows(0).DataBoundItem, ActionItem)
      RaiseEvent GotoAction(Me, New GotoEventArgs(item))
    End If
  End Sub

  ''' <summary>
  ''' Copies the child nodes recursively: nodes tagged "Folder" become unselectable and get their
  ''' copied children through the copyNode branch, and only the top-level call shows the dialog.
  ''' Picked actions are added only if no item already holds the same Action instance.
  ''' </summary>
  Private Sub ShowActionSelection(nodeActions As Node, Optional copyNode As Node = Nothing)
    Dim nodes As New List(Of Node)

    For Each node As Node In nodeActions.Nodes
      '' node for Selection must be a copy of node in the module tree otherwice (if we give the root node) the tree is deleted from the module threee
      Dim newNode As New Node(node.Text)
      newNode.Image = node.Image
      newNode.Tag = node.Tag

      Dim tag = TryCast(newNode.Tag, String)
      If Not String.IsNullOrEmpty(tag) AndAlso tag = "Folder" Then
        newNode.Selectable = False
        ShowActionSelection(node, newNode)
      End If

      nodes.Add(newNode)
    Next

    If copyNode Is Nothing Then
      Using sf As New SelectionTreeForm
        sf.SetNodeForSelection(nodes, True, My.Resources.Language.NodeForSelection_AddAction, My.Resources.Language.NodeForSelection_NoUnusedAction)
        If sf.ShowDialog(Me) = DialogResult.OK Then
          Dim BindingChanged As Boolean = False
          Dim listActions As List(Of ActionItem) = TryCast(Me._bs.DataSource, List(Of ActionItem))
          For Each act As IViewBox In sf.SelectedItems
            Dim selectedAction = TryCast(act, Action)
            If listActions.Find(Function(ai) ai.Action Is selectedAction) Is Nothing Then
              BindingChanged = True
              Me._bs.Add(New ActionItem(selectedAction))
            End If
          Next
          If BindingChanged Then
            Me._noCellFormating = True
            RaiseEvent Changed(Me, New EventArgs())
            GridRebind()
          End If
        End If
      End Using
    Else
      copyNode.Nodes.AddRange(nodes.ToArray)
    End If
  End Sub


  ''' <summary>
  ''' The grid is detached and reattached with AutoGenerateColumns off, so only the designer columns
  ''' and group columns appear; image formatting is re-enabled before binding, and the unbound
  ''' checkboxes are refilled afterwards.
  ''' </summary>
  Private Sub GridRebind()
    Me.dgvActions.SuspendLayout()
    Me.dgvActions.DataSource = Nothing
    Me.dgvActions.AutoGenerateColumns = False

    Me._noCellFormating = False
    Me.dgvActions.DataSource = Me._bs
    Me.dgvActions.ResumeLayout()

    CheckCheckboxes()
  End Sub
End Class
