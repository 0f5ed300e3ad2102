' Drives the job's action tree (atJob) and the property grid beside it. Each tree node is bound to
' an ActionItem through its DataKey, and the handlers keep the node's cells and styles in step
' with that item's flags. Node creation paints cells from the item and takes disabled and
' read-only state from its ancestors through ParentActionInformation; check, click and edit
' handlers write back to the item and set JobSaveEnabled. While ActiveJob.Runner.IsBusy, most
' edits, keys and drags are refused. The shared _stopSelectionChanged flag suppresses the
' property-grid rebuild during drops and refreshes, and RefreshJob raises the rebuild once at its
' end.
Imports System.ComponentModel
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports SOLROTIA.FrameWork.Common
Imports QuateTor.Interfaces
Imports QuateTor.Lib
Imports Telerik.WinControls.UI

Partial Public Class JobForm
    Inherits Form

#Region "Constants"
#End Region

#Region "Fields"

#End Region

#Region "Events"

#End Region

#Region "fields"

#End Region

#Region "Windows Form Designer generated code"

#End Region
#Region "Control Events"
    ''' <summary>
    ''' Runs for every node built from data and casts DataKey straight to ActionItem, so each data
    ''' node is expected to carry an ActionItem.
    ''' </summary>
    Private Sub AtJob_DataNodeCreated(sender As Object, e As DataNodeEventArgs) Handles atJob.DataNodeCreated
        Dim ai As ActionItem = CType(e.Node.DataKey, ActionItem)
        Dim currentCell As Cell
        ' Flag columns clear their text so only the checkbox shows; Editable is False so values
        ' change through the check events, not by text editing.
        currentCell = e.Node.Cells.GetByColumnName("colJobEnabled")
        currentCell.Text = ""
        currentCell.Editable = False
        currentCell.CheckBoxVisible = True
        currentCell.Checked = ai.[Enabled]
        currentCell.CheckBoxAlignment = eCellPartAlignment.NearCenter

        currentCell = e.Node.Cells.GetByColumnName("colJobIgnoreError")
        currentCell.Text = ""
        currentCell.Editable = False
        currentCell.CheckBoxVisible = True
        currentCell.Checked = ai.IgnoreError
        currentCell.CheckBoxAlignment = eCellPartAlignment.NearCenter

        currentCell = e.Node.Cells.GetByColumnName("colJobUseTimeout")
        currentCell.Text = ""
        currentCell.Editable = False
        currentCell.CheckBoxVisible = True
        currentCell.Checked = ai.UseTimeout
        currentCell.CheckBoxAlignment = eCellPartAlignment.NearCenter

        currentCell = e.Node.Cells.GetByColumnName("colJobDescription")
        ' The tooltip is cut to CDescriptionToolstipMaxLen characters plus a new line with "...";
        ' text at or under the limit is shown whole.
        currentCell.Tooltip = If(currentCell.Text.Length > CDescriptionToolstipMaxLen, currentCell.Text.Substring(0, CDescriptionToolstipMaxLen) & Environment.NewLine & "...", currentCell.Text)

        ' Succeed is shown as a checkbox, but the cell is disabled, so the user cannot toggle it
        ' from this tree.
        currentCell = e.Node.Cells.GetByColumnName("colJobSucceed")
        currentCell.Text = ""
        currentCell.Editable = False
        currentCell.CheckBoxVisible = True
        currentCell.Checked = ai.Succeed
        currentCell.CheckBoxAlignment = eCellPartAlignment.NearCenter
        currentCell.Enabled = False

        currentCell = e.Node.Cells.GetByColumnName("colJobReadOnlyForUser")
        currentCell.Text = ""
        currentCell.Editable = False
        currentCell.CheckBoxVisible = True
        currentCell.Checked = ai.ReadOnlyForUser
        currentCell.CheckBoxAlignment = eCellPartAlignment.NearCenter

        ' Halt hides its checkbox and shows its state as image 1, or no image (-1) when clear;
        ' AtJob_NodeClick toggles it.
        currentCell = e.Node.Cells.GetByColumnName("colJobHalt")
        currentCell.Text = ""
        currentCell.Editable = False
        currentCell.CheckBoxVisible = False
        currentCell.Checked = ai.Halt
        currentCell.CheckBoxAlignment = eCellPartAlignment.NearCenter
        If currentCell.Checked Then
            currentCell.Images.ImageIndex = 1
        Else
            currentCell.Images.ImageIndex = -1
        End If

        currentCell = e.Node.Cells.GetByColumnName("colJobRowNr")
        currentCell.Editable = False
        currentCell.CheckBoxVisible = False
        currentCell.StyleNormal = _styleRightAligned

        ' Later style assignments override earlier ones: normal, then disabled (own flag or any
        ' disabled ancestor), then red for errors or a DummyAction, then orange for an unlicensed
        ' action. A disabled, unlicensed item therefore ends orange.
        Dim parentInfo As ActionInformation = ParentActionInformation(ai)

        e.Node.Style = _styleNormal
        If Not ai.[Enabled] OrElse parentInfo.Disabled Then
            e.Node.Style = _styleDisabled
        End If
        If ai.HasErrors OrElse TypeOf ai.ActionInstance Is DummyAction Then
            e.Node.Style = NodeStyles.Red
            ' EnsureVisible brings error nodes into view even inside collapsed branches.
            e.Node.EnsureVisible()
        End If
        If Not ai.Action.License.Ok Then
            e.Node.Style = NodeStyles.Orange
        End If

        If ai.Action.AssemblyName.Name.Equals("QuateTor.Actions.Common", StringComparison.OrdinalIgnoreCase) AndAlso ai.Action.ActionType.Name.Equals("Folder", StringComparison.OrdinalIgnoreCase) Then
            'muss für Folder gemacht werden sonst Icon vom Ordner in Designer sichtbar
            e.Node.ImageKey = "Actions.Common.Folder"
        End If
        ' Dragging follows the item's own read-only flag, but a read-only ancestor disables every
        ' cell and dragging regardless of the item.
        e.Node.DragDropEnabled = Not ai.ReadOnlyForUser
        If parentInfo.ReadOnlyForUser Then
            For Each currentCell In e.Node.Cells
                currentCell.Enabled = False
                e.Node.DragDropEnabled = False
            Next
        End If
        ' Restores the expanded state that AtJob_AfterCollapse and AtJob_AfterExpand store on the
        ' item.
        e.Node.Expanded = ai.Expanded

        e.Node.Tooltip = ai.ActionTitle & "  (" & CropCategory(ai.Action.Category) & ")" & IIf(ai.Action.License.Ok, "", vbCrLf & My.Resources.Language.JobForm_Action_NoLicense)
    End Sub

    ''' <summary>
    ''' Walks up the Parent ID chain, looking up each ID linearly in ActiveJob.ActionItems. Disabled
    ''' or ReadOnlyForUser is set once any ancestor has it, and neither is cleared again. The item's
    ''' own flags are not considered. The walk stops at an empty parent ID or one that matches no
    ''' item.
    ''' </summary>
    Private Function ParentActionInformation(ai As ActionItem) As ActionInformation
        'hier gibt es die ganzen Übergaberegeln, wegen der Ausnahmen
        Dim parentId As String
        Dim result As New ActionInformation
        parentId = ai.Parent
        While Not String.IsNullOrEmpty(parentId)
            Dim parentActionItem As ActionItem
            parentActionItem = Me.ActiveJob.ActionItems.Where(Function(x) x.ID = parentId).FirstOrDefault
            If Not parentActionItem Is Nothing Then
                If Not parentActionItem.Enabled Then
                    result.Disabled = True
                End If
                If parentActionItem.ReadOnlyForUser Then
                    result.ReadOnlyForUser = True
                End If
                parentId = parentActionItem.Parent
            Else
                parentId = ""
            End If
        End While
        Return result
    End Function

    ''' <summary>
    ''' Sets the nodes expanded flag
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>Nodes Enumerator is stoped if nodes are operated with</remarks>
    Private Sub AtJob_AfterCollapse(sender As Object, e As AdvTreeNodeEventArgs) Handles atJob.AfterCollapse
        ' Only keyboard or mouse collapses are stored, so collapses made by code leave
        ' ActionItem.Expanded unchanged.
        Select Case e.Action
            Case eTreeAction.Keyboard, eTreeAction.Mouse
                Dim actionItem As ActionItem = TryCast(e.Node.DataKey, ActionItem)
                If actionItem IsNot Nothing Then actionItem.Expanded = False
                Exit Select
        End Select
    End Sub

    ''' <summary>
    ''' Sets the nodes expanded flag
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>Nodes Enumerator is stoped if nodes are operated with</remarks>
    Private Sub AtJob_AfterExpand(sender As Object, e As AdvTreeNodeEventArgs) Handles atJob.AfterExpand
        ' Same rule as collapse: only user-driven expands set ActionItem.Expanded.
        Select Case e.Action
            Case eTreeAction.Keyboard, eTreeAction.Mouse
                Dim actionItem As ActionItem = TryCast(e.Node.DataKey, ActionItem)
                If actionItem IsNot Nothing Then actionItem.Expanded = True
                Exit Select
        End Select
    End Sub

    ''' <summary>
    ''' While the runner is busy, every key is marked handled. When idle, F2 is blocked unless
    ''' exactly one node is selected. Ctrl with numpad plus or minus expands or collapses the whole
    ''' tree in either state.
    ''' </summary>
    Private Sub AtJob_KeyDown(sender As Object, e As KeyEventArgs) Handles atJob.KeyDown
        If ActiveJob.Runner.IsBusy Then
            e.Handled = True
        Else
            If atJob.SelectedNodes.Count <> 1 AndAlso e.KeyCode = Keys.F2 Then
                e.Handled = True
            End If
        End If
        If e.Control Then
            Select Case e.KeyCode
                Case Keys.Add
                    atJob.ExpandAll()
                    e.Handled = True
                    Exit Select
                Case Keys.Subtract
                    atJob.CollapseAll()
                    e.Handled = True
                    Exit Select
            End Select
        End If
    End Sub

    Private Sub AtJob_KeyUp(sender As Object, e As KeyEventArgs) Handles atJob.KeyUp
        If Not ActiveJob.Runner.IsBusy Then
            Select Case e.KeyCode
                Case Keys.Delete
                    ' EditMenu(True) is evaluated first; EditDelete runs only if it returns False
                    ' and the delete menu entry is enabled.
                    If Not EditMenu(True) AndAlso cmsDelete.[Enabled] Then EditDelete()
                    Exit Select
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Editing is cancelled while running and for DummyAction nodes. A description cell is always
    ''' cancelled as an inline edit and is edited in a modal EditorWindow instead.
    ''' </summary>
    Private Sub AtJob_BeforeCellEdit(sender As Object, e As CellEditEventArgs) Handles atJob.BeforeCellEdit
        If ActiveJob.Runner.IsBusy Then
            e.Cancel = True
        Else
            If TypeOf CType(e.Cell.Parent.DataKey, ActionItem).ActionInstance Is DummyAction Then
                e.Cancel = True
            Else
                ' The column is found from the cell's index in its node's Cells, which relies on
                ' cell order matching column order.
                If atJob.Columns(e.Cell.Parent.Cells.IndexOf(e.Cell)) Is colJobDescription Then
                    Dim editor As New EditorWindow(SyntaxEditorAttribute.SyntaxType.Text, SyntaxEditorAttribute.IoType.Input, $"{e.Cell.Parent.Cells(0).Text}", e.Cell.Text, New List(Of String), String.Empty, String.Empty, String.Empty, String.Empty, False)
                    Dim ownerForm As Form = Nothing
                    ' The dialog owner is the first open JobForm, not necessarily this instance,
                    ' and stays Nothing if none is open.
                    For Each ff As Form In Application.OpenForms
                        If TypeOf ff Is JobForm Then
                            ownerForm = ff
                            Exit For
                        End If
                    Next
                    If editor.ShowDialog(ownerForm) = DialogResult.OK Then
                        ' The item, cell text, tooltip and dirty flag change only when the dialog
                        ' returns OK and the text actually differs.
                        If e.Cell.Text <> editor.EditedText Then
                            CType(e.Cell.Parent.DataKey, ActionItem).Description = editor.EditedText
                            e.Cell.Text = editor.EditedText
                            e.Cell.Tooltip = If(editor.EditedText.Length > CDescriptionToolstipMaxLen, editor.EditedText.Substring(0, CDescriptionToolstipMaxLen) & Environment.NewLine & "...", editor.EditedText)
                            JobSaveEnabled = True
                        End If
                    End If
                    e.Cancel = True
                End If
            End If
        End If

    End Sub

    Private Sub AtJob_AfterCellEdit(sender As Object, e As CellEditEventArgs) Handles atJob.AfterCellEdit
        ' Marks the job dirty only when the new text differs from the cell's text.
        If e.NewText <> e.Cell.Text Then JobSaveEnabled = True
    End Sub

    Private Sub AtJob_SelectionChanged(sender As Object, e As EventArgs) Handles atJob.SelectionChanged
        ' Skipped while _stopSelectionChanged is set. Otherwise the grid shows a CustomClass
        ' wrapping the selected node's ActionInstance together with ActiveJob; with several nodes
        ' selected, only SelectedNode is shown.
        If Not _stopSelectionChanged Then
            EditMenu(False)
            If atJob.SelectedNode Is Nothing Then
                PropertyGrid1.Site = Nothing
                PropertyGrid1.SelectedObject = Nothing
                PropertyGrid1.Enabled = PropertyGridEnabled

            Else
                Dim ai As ActionItem = CType(atJob.SelectedNode.DataKey, ActionItem)
                Dim propertyClass As New CustomPropertyGrid.CustomClass()
                propertyClass.Fill(ai.ActionInstance, ActiveJob)
                PropertyGrid1.Site = propertyClass.GetSite
                PropertyGrid1.SelectedObject = propertyClass
                ' The grid stays disabled while the runner is busy; otherwise PropertyGridEnabled
                ' decides.
                If ActiveJob.Runner.IsBusy Then
                    PropertyGrid1.Enabled = False
                Else
                    PropertyGrid1.Enabled = PropertyGridEnabled
                End If


            End If
        End If
    End Sub

    Private Sub AtJob_Click(sender As Object, e As EventArgs) Handles atJob.Click
        ' A click over empty tree space clears the selection.
        If atJob.MouseOverNode Is Nothing Then
            atJob.SelectedNodes.Clear()
        End If
    End Sub

    Private Sub AtJob_BeforeCheck(sender As Object, e As AdvTreeCellBeforeCheckEventArgs) Handles atJob.BeforeCheck
        ' While running, only the Halt and Enabled checkboxes may change. When idle, every
        ' checkbox may change except on DummyAction nodes.
        If ActiveJob.Runner.IsBusy Then
            Select Case atJob.Columns(e.Cell.Parent.Cells.IndexOf(e.Cell)).Name
                Case "colJobHalt", "colJobEnabled"
                    Exit Select
                Case Else
                    e.Cancel = True
                    Exit Select
            End Select
        Else
            If TypeOf CType(e.Cell.Parent.DataKey, ActionItem).ActionInstance Is DummyAction Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub AtJob_AfterCheck(sender As Object, e As AdvTreeCellEventArgs) Handles atJob.AfterCheck
        Select Case e.Action
            ' Only changes not made by code are written back. This way CheckNodesJob and other
            ' code that sets Checked neither changes items nor marks the job dirty.
            Case Is <> eTreeAction.Code
                Dim ai As ActionItem = CType(e.Cell.Parent.DataKey, ActionItem)
                Select Case atJob.Columns(e.Cell.Parent.Cells.IndexOf(e.Cell)).Name
                    Case "colJobEnabled"
                        ai.[Enabled] = e.Cell.Checked
                        Dim checkedNode As Node = e.Cell.Parent
                        ' Disabling greys the node. Enabling restores the normal style only when
                        ' the node has no parent, or its parent is not greyed, so a child of a
                        ' disabled parent stays grey.
                        If Not ai.[Enabled] Then
                            If checkedNode.Style Is Nothing OrElse checkedNode.Style IsNot _styleDisabled Then
                                checkedNode.Style = _styleDisabled
                            End If
                        Else
                            If checkedNode.Style Is _styleDisabled Then
                                If checkedNode.Parent Is Nothing OrElse checkedNode.Parent.Style IsNot _styleDisabled Then checkedNode.Style = _styleNormal
                            End If
                        End If
                        ' Passes the node and its new enabled state on to CheckNodesJob.
                        CheckNodesJob(checkedNode, True, e.Cell.Checked)
                        Exit Select
                    Case "colJobIgnoreError"
                        ai.IgnoreError = e.Cell.Checked
                        Exit Select
                    Case "colJobUseTimeout"
                        ai.UseTimeout = e.Cell.Checked
                        Exit Select
                    Case "colJobSucceed"
                        ai.Succeed = e.Cell.Checked
                        Exit Select
                    Case "colJobReadOnlyForUser"
                        ai.ReadOnlyForUser = e.Cell.Checked
                        ' The property grid is locked at once when the item becomes read-only.
                        ' CheckNodesJob gets the inverted read-only flag and whether the node is
                        ' currently greyed.
                        If ai.ReadOnlyForUser Then
                            PropertyGrid1.Enabled = False
                        Else
                            PropertyGrid1.Enabled = PropertyGridEnabled
                        End If
                        Dim checkedNode As Node = e.Cell.Parent
                        checkedNode.DragDropEnabled = Not ai.ReadOnlyForUser
                        CheckNodesJob(checkedNode, Not ai.ReadOnlyForUser, Not (checkedNode.Style Is _styleDisabled))
                        Exit Select
                End Select
                ' Any user check marks the job dirty, including columns not matched above.
                JobSaveEnabled = True
        End Select
    End Sub

    Private Sub AtJob_NodeClick(sender As Object, e As TreeNodeMouseEventArgs) Handles atJob.NodeClick
        ' Because the Halt checkbox is hidden, a click on its cell toggles the flag and its image
        ' directly. No busy check is made here, so Halt can be toggled during a run.
        Dim clickedCell As Cell = atJob.GetCellAt(e.X, e.Y)
        If clickedCell IsNot Nothing Then
            Select Case atJob.Columns(clickedCell.Parent.Cells.IndexOf(clickedCell)).Name
                Case "colJobHalt"
                    clickedCell.Checked = Not clickedCell.Checked
                    CType(clickedCell.Parent.DataKey, ActionItem).Halt = clickedCell.Checked
                    If clickedCell.Checked Then
                        clickedCell.Images.ImageIndex = 1
                    Else
                        clickedCell.Images.ImageIndex = -1
                    End If
                    JobSaveEnabled = True
                Case Else
                    Exit Select
            End Select
        End If
    End Sub

    Private Sub AtJob_BeforeNodeDragStart(sender As Object, e As AdvTreeNodeCancelEventArgs) Handles atJob.BeforeNodeDragStart
        ' Drags are refused while running and for DummyAction items; DataKey is type-tested first
        ' because it may not be an ActionItem.
        If ActiveJob.Runner.IsBusy Then
            e.Cancel = True
        Else
            If TypeOf e.Node.DataKey Is ActionItem AndAlso TypeOf CType(e.Node.DataKey, ActionItem).ActionInstance Is DummyAction Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub AtJob_BeforeNodeDrop(sender As Object, ByVal e As TreeDragDropEventArgs) Handles atJob.BeforeNodeDrop
        ' The tree's own move is always cancelled. The change is made on ActiveJob.ActionItems
        ' through JobActionAdd or JobActionMove, using position as an index into that flat list: 0
        ' is the front and -1 is the end.
        e.Cancel = True
        Dim position As Integer
        Dim parentId As String = ""
        Dim selectedItem As ActionItem = Nothing
        ' Root-level drop: -1 maps to 0, and an InsertPosition at or past the last root index maps
        ' to -1. Otherwise position is the index of the item after the node at InsertPosition.
        ' With 5 root nodes, InsertPosition 2 gives the index of node 3's item, while 4 or more
        ' appends.
        If e.NewParentNode Is Nothing Then
            Select Case e.InsertPosition
                Case -1
                    position = 0
                    Exit Select
                Case Is >= atJob.Nodes.Count - 1
                    position = -1
                    Exit Select
                Case Else
                    position = ActiveJob.ActionItems.IndexOf(CType(atJob.Nodes(e.InsertPosition).NextNode.DataKey, ActionItem))
                    Exit Select
            End Select
        Else
            ' Drop under a parent: -1 places the item right after the parent in the flat list.
            ' Past the last child, the item goes before the parent's next sibling, or at the end
            ' if there is none. Otherwise it goes before the item of the child following
            ' InsertPosition.
            parentId = CType(e.NewParentNode.DataKey, ActionItem).ID
            Select Case e.InsertPosition
                Case -1
                    position = ActiveJob.ActionItems.IndexOf(CType(e.NewParentNode.DataKey, ActionItem)) + 1
                    Exit Select
                Case Is >= e.NewParentNode.Nodes.Count - 1
                    If e.NewParentNode.NextNode Is Nothing Then
                        position = -1
                    Else
                        position = ActiveJob.ActionItems.IndexOf(CType(e.NewParentNode.NextNode.DataKey, ActionItem))
                    End If
                    Exit Select
                Case Else
                    position = ActiveJob.ActionItems.IndexOf(CType(e.NewParentNode.Nodes(e.InsertPosition).NextNode.DataKey, ActionItem))
                    Exit Select
            End Select
        End If

        Dim actionItms As New List(Of ActionItem)
        Select Case True
            ' A dragged Action, rather than an ActionItem, becomes a new item. JobActionAdd
            ' returns its index, and a negative result means nothing was added and nothing gets
            ' selected.
            Case TypeOf e.Node.DataKey Is Action
                Try
                    _stopSelectionChanged = True
                    Dim nr As Integer = JobActionAdd(CType(e.Node.DataKey, Action), parentId, position, "")
                    If nr >= 0 Then
                        selectedItem = ActiveJob.ActionItems(nr)
                    End If
                Catch ex As Exception
                Finally
                    _stopSelectionChanged = False
                End Try
                Exit Select
            Case TypeOf e.Node.DataKey Is ActionItem


                ' The item to reselect afterwards is the tree's SelectedNode, which may differ
                ' from the dragged nodes.
                selectedItem = CType(atJob.SelectedNode.DataKey, ActionItem)

                Dim nodes As List(Of Node) = New List(Of Node)
                Dim ns As NodeCollection
                If e.OldParentNode Is Nothing Then
                    ns = atJob.Nodes()
                Else
                    ns = e.OldParentNode.Nodes()
                End If
                ' insertAtBegin is True when dropping at the front, or at or above the topmost
                ' dragged item. Example: dragged items at indices 4 and 7 and position 2 give
                ' lowest 4 and True; position 9 gives False.
                Dim insertAtBegin As Boolean = False

                If position = -1 Then
                    insertAtBegin = False
                ElseIf position = 0 Then
                    insertAtBegin = True
                Else
                    Dim lowest As Integer = ActiveJob.ActionItems.Count
                    For Each dragNode As Node In e.Nodes
                        If ActiveJob.ActionItems.IndexOf(CType(dragNode.DataKey, ActionItem)) < lowest Then
                            lowest = ActiveJob.ActionItems.IndexOf(CType(dragNode.DataKey, ActionItem))
                        End If
                    Next
                    If position <= lowest Then
                        insertAtBegin = True
                    End If
                End If


                ' Dragged nodes are collected from the old parent's collection in tree order, or
                ' in reverse when insertAtBegin. Dragged nodes that are not direct children of
                ' that parent are not moved.
                For Each treeNode As Node In ns
                    If e.Nodes.Contains(treeNode) Then
                        If insertAtBegin Then
                            nodes.Insert(0, treeNode)
                        Else
                            nodes.Add(treeNode)
                        End If
                    End If
                Next
                Try
                    _stopSelectionChanged = True
                    For Each movedNode As Node In nodes
                        JobActionMove(CType(movedNode.DataKey, ActionItem), parentId, position)
                        actionItms.Add(CType(movedNode.DataKey, ActionItem))
                    Next
                Catch ex As Exception
                Finally
                    _stopSelectionChanged = False
                End Try
                Exit Select
        End Select

        ' After the drop, the selection is rebuilt by searching the tree for each moved item,
        ' skipping selectedItem. selectedItem's node is then added last; for a newly added Action,
        ' it is the only one selected.
        ParameterTree1.Refresh()
        If selectedItem IsNot Nothing Then
            atJob.SelectedNodes.Clear()
            If actionItms IsNot Nothing Then
                For Each ai As ActionItem In actionItms
                    Dim foundNode As Node = FindNodeInTree(CObj(atJob), ai)
                    If foundNode IsNot Nothing Then
                        If actionItms Is Nothing OrElse foundNode.DataKey IsNot selectedItem Then
                            atJob.SelectedNodes.Add(foundNode, eTreeAction.Code)
                        End If
                    End If
                Next
            End If
            If selectedItem IsNot Nothing Then
                Dim n As Node = FindNodeInTree(CObj(atJob), selectedItem)
                If n IsNot Nothing Then atJob.SelectedNodes.Add(n, eTreeAction.Code)
            End If
        End If

    End Sub

    Private Sub AtJob_NodeDragFeedback(sender As Object, e As TreeDragFeedbackEventArgs) Handles atJob.NodeDragFeedback
        ' Root-level drops are always allowed. A drop under a node is refused when its item
        ' disallows sub-actions or the node's dragging is disabled.
        If e.ParentNode IsNot Nothing Then
            If Not CType(e.ParentNode.DataKey, ActionItem).AllowSubAction Then
                e.AllowDrop = False
            Else
                If Not e.ParentNode.DragDropEnabled Then
                    e.AllowDrop = False
                End If
            End If
        End If
    End Sub

    Private Sub PropertyGrid1_PropertyValueChanged(s As Object,
        e As PropertyValueChangedEventArgs) _
        Handles PropertyGrid1.PropertyValueChanged
        ' Every property value change marks the job dirty.
        JobSaveEnabled = True
    End Sub

    Private Sub PropertyGrid1_SelectedGridItemChanged(sender As Object,
        e As SelectedGridItemChangedEventArgs) _
        Handles PropertyGrid1.SelectedGridItemChanged
        ' After a new object is shown in a categorized view, the first selection change collapses
        ' the top-level categories whose label ends with the extended-options text. The flag is
        ' then reset, so this happens once per object.
        If _propertyGridSelectedObjectChanged Then
            _propertyGridSelectedObjectChanged = False
            Dim root As GridItem = GetRootGridItem()
            If root IsNot Nothing Then
                For Each item As GridItem In root.GridItems
                    If item.Label.EndsWith(My.Resources.Language.JobForm_PropertyGrid_ExtendedOptions) Then
                        item.Expanded = False
                    End If
                Next
            End If
        End If


        ' The editor button is enabled only when CanUseSyntaxEditor accepts the selected
        ' property's descriptor. TryCast yields Nothing for other descriptor types.
        Dim editorEnabled As Boolean = False
        If e.NewSelection IsNot Nothing Then
            editorEnabled = CanUseSyntaxEditor(TryCast(e.NewSelection.PropertyDescriptor, CustomPropertyGrid.CustomPropertyDescriptor))
        End If
        cmdEditor.Enabled = editorEnabled
    End Sub


    Private Sub PropertyGrid1_SelectedObjectsChanged(sender As Object, e As EventArgs) _
        Handles PropertyGrid1.SelectedObjectsChanged
        If PropertyGrid1.SelectedObject Is Nothing Then
            cmdEditor.Enabled = False
        Else
            ' The collapse request is raised only for categorized sorts, since category entries
            ' exist only then.
            Select Case PropertyGrid1.PropertySort
                Case PropertySort.Categorized, PropertySort.CategorizedAlphabetical
                    _propertyGridSelectedObjectChanged = True
            End Select
        End If

    End Sub


#End Region
#Region "Methodes"
    Private Function GetRootGridItem() As GridItem
        ' Climbs from the selected grid item to the Root item; the result is Nothing when nothing
        ' is selected.
        Dim root As GridItem = PropertyGrid1.SelectedGridItem
        If root IsNot Nothing Then
            Do While root.GridItemType <> GridItemType.Root
                root = root.Parent
            Loop
        End If
        Return root
    End Function

    Private Overloads Function FindNodeInTree(nodeOrTree As Object, aktivesActionItemInJob As ActionItem) As Node
        ' The late-bound Object parameter accepts both the tree and a Node, since both expose
        ' Nodes. The search is depth-first with each node checked before its children, matching
        ' DataKey by reference, and returns the first hit or Nothing.
        If nodeOrTree.Nodes IsNot Nothing Then
            For Each childNode As Node In nodeOrTree.Nodes()
                If childNode.DataKey Is aktivesActionItemInJob Then
                    Return childNode
                End If
                Dim n As Node = FindNodeInTree(childNode, aktivesActionItemInJob)
                If n IsNot Nothing Then
                    Return n
                End If
            Next
        End If
        Return Nothing
    End Function

#End Region

#Region "Properties"


#End Region

#Region "Private Methods"
    Private Sub TimerRunNext_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerRunNext.Tick
        ' The timer is disabled first so each Enable yields a single RunNext call; DoEvents lets
        ' pending UI messages run before the next step.
        TimerRunNext.Enabled = False
        Application.DoEvents()
        JobRunner.RunNext()

    End Sub


    Private Sub RaiseRunStateEvent()
        ' Calls from another thread are sent to the UI thread with a synchronous Invoke. The event
        ' then carries the current values of the _runState fields.
        If atJob.InvokeRequired Then
            Dim d As New RaiseRunStateEventCallback(AddressOf RaiseRunStateEvent)
            Invoke(d)
        Else
            RaiseEvent RunState(Me,
                New RunStateEventArgs(_runStateStopEnabled, _runStateProgressVisible, _runStateProgress,
                    _runStatePauseEnabled, _runStateSingleStepEnabled))
        End If
    End Sub

#End Region
#Region "Public Methodes"
    Public Sub SendMessage(ByVal msg As String)
        RaiseEvent Message(Me, New MessageEventArgs(msg))
    End Sub

    Public Sub EditCopy()
        ' Each public edit command reuses Edit_Click, passing the matching context-menu item as
        ' sender.
        Edit_Click(cmsCopy, New EventArgs())
    End Sub

    Public Sub EditCut()
        Edit_Click(cmsCut, New EventArgs())
    End Sub

    Public Sub EditDelete()
        Edit_Click(cmsDelete, New EventArgs())
    End Sub

    Public Sub EditPaste()
        Edit_Click(cmsPaste, New EventArgs())
    End Sub

    Public Sub EditPasteFromFile()
        Edit_Click(cmsPasteFromFile, New EventArgs())
    End Sub

    Public Sub RefreshJob()
        ' Does nothing without a job, during a refresh already in progress, or while the runner is
        ' busy. Selected items are saved by reference before RefreshItems and reselected by
        ' searching the rebuilt nodes.
        If ActiveJob IsNot Nothing AndAlso Not _refreshing AndAlso Not ActiveJob.Runner.IsBusy Then
            Try
                Me.Cursor = Cursors.WaitCursor
                _refreshing = True
                _stopSelectionChanged = True
                Dim aktivesActionitems As New List(Of ActionItem)
                For Each n As Node In atJob.SelectedNodes
                    Dim ai As ActionItem = TryCast(n.DataKey, ActionItem)
                    If ai IsNot Nothing Then
                        aktivesActionitems.Add(ai)
                    End If
                Next

                atJob.RefreshItems()
                ' CheckNodesJob is applied from the tree root after the rebuild, with both flags
                ' True.
                CheckNodesJob(atJob, True, True)
                If aktivesActionitems.Count > 0 Then
                    atJob.SelectedNodes.Clear()
                    For Each ai As ActionItem In aktivesActionitems
                        Dim foundNode As Node = FindNodeInTree(atJob, ai)
                        If foundNode IsNot Nothing Then atJob.SelectedNodes.Add(foundNode)
                    Next
                End If
            Catch ex As Exception
            Finally
                Me.Cursor = Cursors.Default
                _refreshing = False
                ' The property grid is updated once here rather than for every reselected node,
                ' because the flag was held during the rebuild. The cursor and the _refreshing
                ' guard are reset even if the refresh throws.
                If _stopSelectionChanged Then
                    _stopSelectionChanged = False
                    AtJob_SelectionChanged(atJob, New EventArgs)
                End If

                EditMenu(False)
            End Try
        End If

    End Sub
#End Region

End Class
