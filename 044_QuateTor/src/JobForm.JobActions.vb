' Edits, runs and searches the action tree of the active job inside the job form. Adding, pasting,
' moving and deleting all change ActiveJob.ActionItems, a flat list in which each item points to
' its parent by ID. Each of these changes marks the job unsaved through a trailing asterisk in the
' window title. Handlers for the job's run events update the run-state fields, highlight the
' running action in atJob and copy static variables into the settings, marshalling tree work onto
' the form's thread. The action palette is filtered by title or description, and the property grid
' can open a syntax editor by button or by Ctrl+E.
Option Explicit On

Imports System.ComponentModel
Imports DevComponents.AdvTree
Imports System.Reflection
Imports DevComponents.DotNetBar.Rendering
Imports System.IO
Imports QuateTor.Interfaces
Imports QuateTor.Converter
Imports QuateTor.Lib
Imports DevComponents.DotNetBar
Imports System.Threading
Imports DevComponents
Imports SOLROTIA.FrameWork.Common

Partial Public Class JobForm
    Inherits System.Windows.Forms.Form

#Region "Job actions"
    ''' <summary>
    ''' Adds one action to the flat item list and returns its index. It returns -1 and adds nothing
    ''' when the action's ActionType is String, which marks a category. An empty parent makes the
    ''' item top-level. Index -1 appends the item, and any other value inserts it at that position.
    ''' For two specific action GUIDs it also adds fixed child items by calling itself recursively.
    ''' </summary>
    Private Function JobActionAdd(action As Action, Optional parent As String = "", Optional index As Integer = -1, Optional title As String = "") As Integer
        Dim result As Integer = -1
        'Add a new action to job action tree
        If action.ActionType IsNot GetType(String) Then
            Dim actionItem As New ActionItem(action) With {.Parent = parent}
            'set default title
            If Not String.IsNullOrEmpty(title) Then actionItem.Title = title
            'Add to list
            If index = -1 Then
                Me.ActiveJob.ActionItems.Add(actionItem)
            Else
                Me.ActiveJob.ActionItems.Insert(index, actionItem)
            End If
            ' The index is read back rather than taken from the parameter, so it is correct for
            ' both append and insert, and it is the base for the child positions below.
            result = Me.ActiveJob.ActionItems.IndexOf(actionItem)
            Select Case actionItem.Action.Guid
                Case "{D6E776B5-B162-47D4-8ECD-CAC609EB3DC0}"
                    ' wenn true/false Funktion
                    'Add childactions (true/false)
                    For Each act As Action In Me.ActionList.Actions
                        If act.Guid.Equals("{07A683C1-B731-46D2-8CA8-80947FCADED6}") Then
                            ' Children sit right after their parent. If the parent is inserted at
                            ' 3, the first child goes to 4 and the second to 5. When appending,
                            ' both children simply follow at the end. Each child takes the new
                            ' item's ID as its parent.
                            Dim index1 As Integer = Me.JobActionAdd(act, actionItem.ID, CType(IIf(index = -1, -1, result + 1), Integer), My.Resources.Language.Global_True)
                            ' ActionInstance is reached late-bound through CObj, so Wert is
                            ' resolved at run time and receives the same language string as the
                            ' child's title.
                            If index1 > -1 Then CObj(Me.ActiveJob.ActionItems(index1).ActionInstance).Wert = My.Resources.Language.Global_True
                            Dim index2 As Integer = Me.JobActionAdd(act, actionItem.ID, CType(IIf(index = -1, -1, result + 2), Integer), My.Resources.Language.Global_False)
                            If index2 > -1 Then CObj(Me.ActiveJob.ActionItems(index2).ActionInstance).Wert = My.Resources.Language.Global_False
                            ' Exit For stops at the first matching action, so the children are
                            ' added once even if the action list held that GUID twice.
                            Exit For
                        End If
                    Next
                Case "{8E604B47-F479-47EF-80BE-92BBE0EDA7D9}"
                    For Each act As Action In Me.ActionList.Actions
                        If act.Guid.Equals("{C73B22D2-BCC7-4BEC-B0E9-B629CE5DC7BE}") Then
                            ' Only one child is added here, placed directly after its parent when
                            ' inserting, or at the end when appending.
                            Me.JobActionAdd(act, actionItem.ID, CType(IIf(index = -1, -1, result + 1), Integer))
                            Exit For
                        End If
                    Next
            End Select

            Me.JobSaveEnabled = True
        End If
        Return result
    End Function

    ''' <summary>
    ''' Pastes a list of items and gives each one a fresh ID while keeping the parent links inside
    ''' the list. The items are inserted below the selected row. The first item's parent becomes the
    ''' selected item, or the top level when nothing is selected.
    ''' </summary>
    Private Sub JobListAdd(list As List(Of ActionItem))
        Dim selectedObject As ActionItem = Nothing
        If Me.atJob.SelectedNode IsNot Nothing Then selectedObject = DirectCast(Me.atJob.SelectedNode.DataKey, ActionItem)
        If list IsNot Nothing AndAlso list.Count > 0 Then
            ' ht maps each old ID or parent reference, used as the key, to a new GUID string.
            ' Every reference to the same old ID therefore gets the same new value, whatever the
            ' order of the items.
            Dim ht As New Collection
            Dim parentID As String
            For Each action As ActionItem In list
                If action Is list.First Then
                    If selectedObject IsNot Nothing Then
                        parentID = selectedObject.ID
                    Else
                        parentID = ""
                    End If
                    ' Registering the first item's old parent means later items that share that
                    ' parent also land under the selected item.
                    ht.Add(parentID, action.Parent, Nothing, Nothing)
                Else
                    If ht.Contains(action.Parent) Then
                        parentID = CStr(ht.Item(action.Parent))
                    Else
                        ' A parent not seen yet gets a new GUID now. If that parent's own item
                        ' comes later in the list, the ID lookup below finds this entry and reuses
                        ' it, so the link holds.
                        parentID = Guid.NewGuid.ToString
                        ht.Add(parentID, action.Parent, Nothing, Nothing)
                    End If
                End If
                Dim id As String
                ' Example: A has ID 1 and parent 0, and B has ID 2 and parent 1. A's parent 0 maps
                ' to the selected ID, and A's ID 1 gets g1. B's parent 1 is then found as g1, and
                ' B's own ID gets g2.
                If ht.Contains(action.ID) Then
                    id = CStr(ht.Item(action.ID))
                Else
                    id = Guid.NewGuid.ToString
                    ht.Add(id, action.ID, Nothing, Nothing)
                End If
                action.ID = id
                action.Parent = parentID
            Next

            Dim index As Integer = -1
            If selectedObject IsNot Nothing Then
                index = Me.ActiveJob.ActionItems.IndexOf(selectedObject)
                ' If the selected item is last, inserting after it equals appending, so -1 is
                ' used.
                If index + 1 = Me.ActiveJob.ActionItems.Count Then index = -1
            End If
            Dim firstAddedItem As ActionItem = Nothing
            Try
                ' The flag stays True for the whole change and is reset in Finally, even if an
                ' insert throws.
                Me._stopSelectionChanged = True
                If list.Count > 1 Then
                    RaiseEvent Message(Me, New MessageEventArgs(String.Format(My.Resources.Language.JobForm_InsertActions, list.Count.ToString)))
                    ' For several items, the tree's DataSource is detached and row numbering is
                    ' paused so that neither is rebuilt per item; BuildRowNr runs once afterwards.
                    Me.atJob.DataSource = Nothing
                End If
                If list.Count > 0 Then
                    If list.Count > 1 Then Me.ActiveJob.AutobuildRowNr = False
                    For Each actionItem As ActionItem In list
                        If index = -1 Then
                            Me.ActiveJob.ActionItems.Add(actionItem)
                            If firstAddedItem Is Nothing Then
                                firstAddedItem = Me.ActiveJob.ActionItems.Last
                            End If
                        Else
                            ' Incrementing before each insert keeps the original order directly
                            ' after the selected row. With the selection at 2, three items land at
                            ' 3, 4 and 5.
                            index += 1
                            Me.ActiveJob.ActionItems.Insert(index, actionItem)
                            If firstAddedItem Is Nothing Then
                                firstAddedItem = Me.ActiveJob.ActionItems(index)
                            End If
                        End If
                    Next
                    If list.Count > 1 Then
                        Me.ActiveJob.AutobuildRowNr = True
                        Me.ActiveJob.BuildRowNr()
                    End If
                End If
            Catch ex As Exception
            Finally
                Me._stopSelectionChanged = False
                If list.Count > 1 Then
                    ' Reattaching here makes the tree show the list again, and the empty message
                    ' clears the status text set above.
                    Me.atJob.DataSource = Me.ActiveJob.ActionItems
                    RaiseEvent Message(Me, New MessageEventArgs(""))
                End If
            End Try
            Me.JobSaveEnabled = True

            ' The first inserted item is looked up in the tree and selected, so the user sees
            ' where the paste went.
            Dim n As Node = Me.FindNodeInTree(Me.atJob, firstAddedItem)
            If n IsNot Nothing Then
                Me.atJob.SelectNode(n, eTreeAction.Code)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves an existing item and returns its new index. A non-Nothing parent re-parents the item
    ''' first: an empty string moves it to the top level, while Nothing keeps its parent. Index 0
    ''' moves it to the front and -1 or Count to the end. Any other index must be a valid position,
    ''' because the item currently there is looked up.
    ''' </summary>
    Private Function JobActionMove(actionItem As ActionItem, Optional parent As String = Nothing, Optional index As Integer = -1) As Integer
        If parent IsNot Nothing Then actionItem.Parent = parent
        Dim oldIndex = Me.ActiveJob.ActionItems.IndexOf(actionItem)
        'behandeln, wenn Index ausserhalb der Liste liegt => ans Ende der Liste 
        Select Case index
            Case 0
                If Not oldIndex = index Then
                    Me.ActiveJob.ActionItems.Remove(actionItem)
                    Me.ActiveJob.ActionItems.Insert(0, actionItem)
                End If
            Case Me.ActiveJob.ActionItems.Count, -1
                ' An item that is already last is left in place; otherwise it is removed and
                ' appended.
                If oldIndex < Me.ActiveJob.ActionItems.Count - 1 Then
                    Me.ActiveJob.ActionItems.Remove(actionItem)
                    Me.ActiveJob.ActionItems.Add(actionItem)
                End If
            ' When the target equals the current position, the item is removed and reinserted at
            ' the same place, so the order stays the same.
            Case oldIndex
                Dim action = Me.ActiveJob.ActionItems(index)
                Me.ActiveJob.ActionItems.Remove(actionItem)
                Me.ActiveJob.ActionItems.Insert(oldIndex, actionItem)
            Case Else
                Dim action = Me.ActiveJob.ActionItems(index)
                Me.ActiveJob.ActionItems.Remove(actionItem)
                ' The item ends up directly before the item that held the target index. With
                ' A,B,C,D, moving A to 2 remembers C; removing A leaves B,C,D with C at 1, giving
                ' B,A,C,D. Moving D to 1 gives A,D,B,C.
                Me.ActiveJob.ActionItems.Insert(Me.ActiveJob.ActionItems.IndexOf(action), actionItem)
        End Select
        Me.JobSaveEnabled = True
        Return Me.ActiveJob.ActionItems.IndexOf(actionItem)
    End Function

    ''' <summary>
    ''' Deletes an item with all its descendants and returns True when it did. Without withQuery it
    ''' deletes at once. With withQuery it asks the user, and the question mentions subactions only
    ''' when at least one direct child exists.
    ''' </summary>
    Private Function JobActionDelete(actionItem As ActionItem, Optional withQuery As Boolean = False) As Boolean
        Dim msgResult As MsgBoxResult = MsgBoxResult.Yes
        Dim hasChilds As Boolean = False
        For Each item As ActionItem In ActiveJob.ActionItems
            If item.Parent = actionItem.ID Then
                hasChilds = True
                Exit For
            End If
        Next
        If withQuery Then
            msgResult = MsgBox(String.Format(My.Resources.Language.JobForm_JobActionDelete_Delete, actionItem.Title, CStr(IIf(hasChilds, My.Resources.Language.JobForm_JobActionDelete_Subaction, ""))), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, My.Resources.Language.Global_Title)
        End If
        If msgResult = MsgBoxResult.Yes Then
            JobActionDeleteRecursive(actionItem)
            Me.JobSaveEnabled = True
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Removes descendants depth-first before the item itself. Children are first collected into a
    ''' separate Collection, because removing from ActionItems while enumerating it would break the
    ''' enumeration.
    ''' </summary>
    Private Sub JobActionDeleteRecursive(actionItem As ActionItem)
        Dim list As New Collection
        For Each item As ActionItem In Me.ActiveJob.ActionItems
            If item.Parent = actionItem.ID Then
                list.Add(item)
            End If
        Next
        For Each item As ActionItem In list
            JobActionDeleteRecursive(item)
        Next
        Me.ActiveJob.ActionItems.Remove(actionItem)
    End Sub

#End Region

#Region "MainForm"

    Private Class ActionInformation
        Public Property Disabled As Boolean = False
        Public Property ReadOnlyForUser As Boolean = False
    End Class

    ''' <summary>
    ''' The unsaved state lives only in the window title: it reads True exactly when the title ends
    ''' with "*". An empty title reads False, and the setter never stacks asterisks.
    ''' </summary>
    Public Property JobSaveEnabled As Boolean
        Get
            If Me.Text.Length = 0 Then
                Return False
            End If
            Return CStr(Me.Text.Last) = "*"
        End Get
        Set(value As Boolean)
            If value Then
                If Not Text.EndsWith("*") Then
                    Me.Text = Me.Text + "*"
                End If
            Else
                If Me.Text.EndsWith("*") Then
                    Me.Text = Me.Text.Remove(Me.Text.Length - 1)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' A non-empty find starts a new Search. An empty find continues the previous search with only
    ''' the case sensitivity updated, which gives "find next". Nothing happens if no search was ever
    ''' started.
    ''' </summary>
    Public Sub JobSearch(Optional find As String = "", Optional casesensitive As Boolean = False)
        'get next search data if find is null
        If Not String.IsNullOrEmpty(find) Then
            _jobSearch = New Search(Me.ActiveJob, find, casesensitive)
        ElseIf _jobSearch IsNot Nothing Then
            _jobSearch.Casesensitive = casesensitive
        End If
        If (_jobSearch IsNot Nothing) Then
            _jobSearch.Find()
            'Focus
            If _jobSearch.Found IsNot Nothing AndAlso _jobSearch.Found.ActionItem IsNot Nothing Then
                Dim n As Node = Me.FindNodeInTree(Me.atJob, _jobSearch.Found.ActionItem)
                If n IsNot Nothing Then
                    ' Hits in the title or description only need the node focused and selected.
                    If _jobSearch.Found.ActionTitle Then
                        Me.atJob.Focus()
                        Me.atJob.SelectedNode = n
                        Exit Sub
                    ElseIf _jobSearch.Found.ActionDescription Then
                        Me.atJob.Focus()
                        Me.atJob.SelectedNode = n
                        Exit Sub
                    ElseIf _jobSearch.Found.ActionProperty IsNot Nothing Then
                        Me.atJob.Focus()
                        Me.atJob.SelectedNode = n
                        Me.PropertyGrid1.Focus()
                        Dim gridItem As GridItem = GetRootGridItem()
                        If gridItem IsNot Nothing Then
                            For Each g As GridItem In gridItem.GridItems
                                For Each g1 As GridItem In g.GridItems
                                    If g1.PropertyDescriptor.Name = _jobSearch.Found.ActionProperty.Name Then
                                        g1.Select()
                                        If (Not String.IsNullOrEmpty(_jobSearch.Found.ActionPropertyValue)) Then
                                            ' When the hit was in the property's value, TAB moves
                                            ' the focus from the selected row into its value
                                            ' field.
                                            SendKeys.Send("{TAB}")
                                        End If
                                        Exit Sub
                                    End If
                                Next
                            Next
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub ActiveJob_BeforeActionStart(sender As Object, e As ActionEventArgs) Handles ActiveJob.BeforeActionStart
        ' With tracking on, the running action is highlighted before it starts.
        If Me.JobRunTracking Then ActionSetActive(e.ActionItem, True)
        ' An item with Halt pauses the run before it executes, unless the runner is already
        ' paused.
        If e.ActionItem.Halt AndAlso Not Me.ActiveJob.Runner.Pause Then
            Me.ActiveJob.Pause()
        End If
    End Sub

    Private Sub ActiveJob_AfterActionDone(sender As Object, e As ActionEventArgs) Handles ActiveJob.AfterActionDone
        If Me.JobRunTracking Then ActionSetActive(e.ActionItem, False)
    End Sub

    Private Sub ActiveJob_JobPaused(sender As Object, e As ActionEventArgs) Handles ActiveJob.JobPaused
        Me._runStateSingleStepEnabled = True
        RaiseRunStateEvent()
        ' Without tracking there is no highlight yet, so the paused item is marked here. With
        ' tracking, BeforeActionStart already marked it.
        If Not Me.JobRunTracking Then ActionSetActive(e.ActionItem, True)
        RefreshVariables()
    End Sub

    Private Sub ActiveJob_JobResumed(sender As Object, e As ActionEventArgs) Handles ActiveJob.JobResumed
        Me._runStateSingleStepEnabled = False
        RaiseRunStateEvent()
        ' Mirrors the pause handler: single-step is disabled and the manual highlight is cleared.
        If Not Me.JobRunTracking Then ActionSetActive(e.ActionItem, False)
    End Sub

    Private Sub ActiveJob_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles ActiveJob.ProgressChanged
        ' Progress is clamped to 0..100: -5 becomes 0, 40 stays 40 and 130 becomes 100.
        If e.ProgressPercentage <= 0 Then
            Me._runStateProgress = 0
        ElseIf e.ProgressPercentage <= 100 Then
            Me._runStateProgress = e.ProgressPercentage
        Else
            Me._runStateProgress = 100
        End If
        'Save static variables
        Dim list = QuateTorSettings.VariableGetList()
        ' On every progress report, static variables are copied into the settings as strings, with
        ' Nothing stored as an empty string.
        Dim staticNames = From v In list Where v.Static Select v.Key
        For Each n As String In staticNames
            Dim value As Object = ActiveJob.RunContext.Variable.Get(n)
            If value IsNot Nothing Then
                QuateTorSettings.Variable(n) = value.ToString
            Else
                QuateTorSettings.Variable(n) = ""
            End If
        Next
        RaiseRunStateEvent()
    End Sub

    Private Sub ActiveJob_Completed(sender As Object, e As CompletedEventArgs) Handles ActiveJob.Completed
        Me._runStateStopEnabled = False
        Me._runStateProgressVisible = False
        Me._runStatePauseEnabled = False
        Me._runStateSingleStepEnabled = False
        RaiseRunStateEvent()
        ' The property grid is re-enabled unless the selected item is ReadOnlyForUser.
        If Me.atJob.SelectedNode Is Nothing OrElse Not DirectCast(Me.atJob.SelectedNode.DataKey, ActionItem).ReadOnlyForUser Then
            Me.PropertyGrid1.Enabled = Me.PropertyGridEnabled
        End If
        Me.atJob.RefreshItems()
        RefreshVariables()
        Me.ParameterTree1.Refresh()
        ' Variables are disposed only after the tree and the parameter view have been refreshed
        ' with them.
        Me.ActiveJob.DisposeVariables()
        Dim nextJobPossible = False
        ' An error or a normal end allows the next job when a JobRunner exists. Cancellation only
        ' tells the runner it stopped and never enables TimerRunNext.
        If e.Error IsNot Nothing Then
            RaiseEvent Message(Me, New MessageEventArgs((My.Resources.Language.JobForm_myJob_Error & e.Error.Message)))
            If Me.JobRunner IsNot Nothing Then nextJobPossible = True
        ElseIf e.Cancelled Then
            RaiseEvent Message(Me, New MessageEventArgs(My.Resources.Language.JobForm_myJob_Aborted))
            Me.JobRunner?.RunStopped()
        Else
            RaiseEvent Message(Me, New MessageEventArgs(My.Resources.Language.JobForm_myJob_Completed))
            If Me.JobRunner IsNot Nothing Then nextJobPossible = True
        End If
        EditMenu(False)
        RaiseEvent JobEnd(Me, New EventArgs)
        Me.TopMost = False
        If nextJobPossible Then
            Me.TimerRunNext.Enabled = True
        End If
    End Sub

    Private Sub ActiveJob_JobList(sender As Object, e As JobListEventArgs) Handles ActiveJob.JobList
        'run next job with same static variable
        For Each var In QuateTorSettings.VariableGetList
            ' Each settings variable is copied into e.VariablesUser, overwriting a key that is
            ' already present.
            If Not e.VariablesUser.ContainsKey(var.Key) Then
                e.VariablesUser.Add(var.Key, var.Value)
            Else
                e.VariablesUser(var.Key) = var.Value
            End If
        Next
    End Sub

    Private Sub RefreshVariables()
        ' Job events may arrive off the UI thread, so the method re-enters itself through Invoke,
        ' which waits until the UI thread has run it.
        If ParameterTree1.InvokeRequired Then
            Dim d As New RefreshVariablesCallback(AddressOf RefreshVariables)
            Invoke(d, New Object() {})
        Else
            ParameterTree1.DataSource = ActiveJob.RunContext.Variable
            ParameterTree1.Refresh()
        End If
    End Sub

    Private Sub ActionSetActive(action As ActionItem, active As Boolean)
        ' Marshalled to the UI thread the same way as RefreshVariables.
        If Me.atJob.InvokeRequired Then
            Dim d As New ActionSetActiveCallback(AddressOf ActionSetActive)
            Invoke(d, New Object() {action, active})
        Else
            Dim n As Node = Me.FindNodeInTree(Me.atJob, action)
            If n IsNot Nothing Then
                If active Then
                    ' Clearing a highlighted parent leaves only the innermost running item marked;
                    ' EnsureVisible brings the node into view.
                    If n.Parent IsNot Nothing AndAlso n.Parent.Style Is _styleMarque Then
                        n.Parent.Style = _styleNormal
                    End If
                    'Aktive MarkierungNode
                    n.Style = _styleMarque
                    n.EnsureVisible()
                Else
                    n.Style = _styleNormal
                End If
            End If
        End If

    End Sub

#End Region

#Region "Actions"
    Private Sub TxtFilterActions_TextChanged(sender As Object, e As EventArgs) Handles txtFilterActions.TextChanged
        ' The palette is rebuilt on each keystroke, and the column is auto-sized only when
        ' something is listed.
        _filteredActionList = GetFilteredActionList(txtFilterActions.Text)
        atActions.DataSource = _filteredActionList
        atActions.ExpandAll()
        If _filteredActionList.Count > 0 Then
            atActions.Columns("colActionsAction").AutoSize()
        End If
    End Sub

    ''' <summary>
    ''' Visible categories, whose ActionType is String, are kept first. Visible actions are kept
    ''' when the filter is empty or occurs in the title or description; InStr with
    ''' CompareMethod.Text ignores case and returns a position above 0 on a match. Categories left
    ''' without any action are then pruned.
    ''' </summary>
    Private Function GetFilteredActionList(filter As String) As List(Of Action)
        Dim filteredActionList As New List(Of Action)
        For Each act As Action In Me.ActionList.Actions
            If act.VisibleInActiontree AndAlso act.ActionType Is GetType(String) Then
                'categories
                filteredActionList.Add(act)
            ElseIf act.VisibleInActiontree Then
                'Actions
                If String.IsNullOrEmpty(filter) OrElse InStr(act.Title, filter, CompareMethod.Text) > 0 OrElse InStr(act.Description, filter, CompareMethod.Text) > 0 Then
                    filteredActionList.Add(act)
                End If
            End If
        Next

        'remove empty categories
        Dim removeList = filteredActionList.Where(Function(f) Not (f.ActionType IsNot GetType(String) OrElse Me.CategoryHasAction(filteredActionList, f))).ToList
        For Each act As Action In removeList
            filteredActionList.Remove(act)
        Next
        Return filteredActionList
    End Function

    Private Sub CmdClear_Click(sender As Object, e As EventArgs) Handles cmdClear.Click
        Me.txtFilterActions.Text = ""
        Me.txtFilterActions.Focus()
    End Sub

    ''' <summary>
    ''' Searches depth-first and returns True as soon as a direct child is an action, or a child
    ''' category that itself has one below it.
    ''' </summary>
    Private Function CategoryHasAction(list As List(Of Action), act As Action) As Boolean
        For Each child As Action In list
            If child.Parent = act.ID Then
                ' child has parent act
                If child.ActionType IsNot GetType(String) Then
                    'child is action
                    Return True
                Else
                    'child is category
                    If CategoryHasAction(list, child) Then
                        Return True
                    End If
                End If
            End If
        Next
        Return False
    End Function

    Private Sub PicSearch_Click(sender As Object, e As EventArgs) Handles picSearch.Click
        Me.txtFilterActions.Focus()
    End Sub

    Private Sub CmsOpenJob_Click(sender As Object, e As EventArgs) Handles cmsOpenJob.Click
        If Me.atJob.SelectedNodes.Count > 0 Then
            Dim node As Node = Me.atJob.SelectedNode
            Dim item As ActionItem = TryCast(node.DataKey, ActionItem)
            If item IsNot Nothing Then
                Dim action As JobInJob = TryCast(item.ActionInstance, JobInJob)
                If action IsNot Nothing AndAlso Not String.IsNullOrEmpty(action.GetFilePathResolved) Then
                    Dim jobPath As String = action.GetFilePathResolved()
                    ' GetPathRoot returns "" for "sub\a.job" and "\" for "\sub\a.job". Both count
                    ' as relative and are resolved against the folder of ActiveJob.JobFile after
                    ' leading backslashes are trimmed. Paths with a drive or share root are used
                    ' unchanged.
                    If Path.GetPathRoot(jobPath).Length <= 1 Then
                        jobPath = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(ActiveJob.JobFile), jobPath.TrimStart("\"c)))
                    End If
                    If File.Exists(jobPath) Then
                        Try
                            ' Process.Start opens the job file with the shell's default handler,
                            ' and the call is only made for an existing file.
                            System.Diagnostics.Process.Start(jobPath)
                        Catch ex As Exception
                        End Try
                    End If
                End If
            End If
        End If
    End Sub

#End Region

#Region "PropertyGrid"
    Private Sub CmdEditor_Click(sender As Object, e As EventArgs) Handles cmdEditor.Click
        Dim gridItem As GridItem = Me.PropertyGrid1.SelectedGridItem
        If gridItem IsNot Nothing Then
            ' Only CustomPropertyDescriptor properties qualify; for any other descriptor TryCast
            ' yields Nothing and CanUseSyntaxEditor returns False.
            Dim customProperty = TryCast(gridItem.PropertyDescriptor, CustomPropertyGrid.CustomPropertyDescriptor)
            If CanUseSyntaxEditor(customProperty) Then
                Dim converter As New SyntaxEditorConverter()
                Dim customPropertyValue = customProperty.GetProperty
                Dim selectedClass As CustomPropertyGrid.CustomClass = DirectCast(Me.PropertyGrid1.SelectedObject, CustomPropertyGrid.CustomClass)
                Dim result = converter.EditValueCustomPropertyGrid(selectedClass, customPropertyValue.Name, gridItem.Value)
                ' A Nothing result leaves the property untouched; otherwise the value is written
                ' and the grid redrawn.
                If result IsNot Nothing Then
                    customPropertyValue.Value = result
                    Me.PropertyGrid1.Refresh()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when a syntax-editor-type attribute was found and no
    ''' StringVariableTypeConverter is in effect. Attributes are checked in order:
    ''' SyntaxEditorAttribute clears the variable flag, but a TypeConverterAttribute seen after it
    ''' sets the flag again. Type names are matched by substring.
    ''' </summary>
    Private Function CanUseSyntaxEditor(descriptor As CustomPropertyGrid.CustomPropertyDescriptor) As Boolean
        If descriptor Is Nothing Then
            Return False
        End If
        Dim isVariable As Boolean = False
        Dim isSyntaxEditor As Boolean = False
        For Each att As Attribute In descriptor.Attributes
            'Ist Typeconverter StringVariableTypeConverter
            If att.GetType Is GetType(TypeConverterAttribute) Then
                If DirectCast(att, TypeConverterAttribute).ConverterTypeName.Contains("StringVariableTypeConverter") Then isVariable = True
            End If
            'Direkt SyntaxEditorAttribute
            If att.GetType Is GetType(SyntaxEditorAttribute) Then
                isVariable = False
                isSyntaxEditor = True
            End If
            'EditorAttributes
            If att.GetType Is GetType(EditorAttribute) Then
                Dim enditorAttribute = DirectCast(att, EditorAttribute)
                If enditorAttribute.EditorTypeName.Contains("VariableListTypeConverter") Then isSyntaxEditor = True
                If enditorAttribute.EditorTypeName.Contains("SyntaxEditorConverter") Then isSyntaxEditor = True
                If enditorAttribute.EditorTypeName.Contains("SyntaxEditorConverter") Then isSyntaxEditor = True
                If enditorAttribute.EditorTypeName.Contains("MultilineStringEditor") Then isSyntaxEditor = True
            End If
        Next
        Return isSyntaxEditor And Not isVariable
    End Function

    Private Sub JobForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Ctrl+E works only while cmdEditor is enabled. The key is suppressed so the focused
        ' control never gets it, and the click is deferred through a 1 ms timer until key handling
        ' has finished.
        If e.KeyCode = Keys.E AndAlso e.Control AndAlso cmdEditor.Enabled Then
            e.Handled = True
            e.SuppressKeyPress = True
            Me.SyntaxEditorTimer = New System.Windows.Forms.Timer() With {.Interval = 1}
            Me.SyntaxEditorTimer.Start()
        End If
    End Sub

    ''' <summary>
    ''' A one-shot timer. Handles needs a WithEvents field, so the new Timer assigned in KeyDown is
    ''' hooked automatically. Setting the field to Nothing unhooks it before the click runs.
    ''' </summary>
    Private Sub SyntaxEditorTimer_Tick(sender As Object, e As EventArgs) Handles SyntaxEditorTimer.Tick
        Me.SyntaxEditorTimer.Enabled = False
        Me.SyntaxEditorTimer = Nothing
        Me.cmdEditor.PerformClick()
    End Sub

    Private Sub LogView_GotoRow(sender As Object, e As NlogViewerWpf.RowDoubleclickedEventArgs)
        ' A log row carries the row number of its step. Rows without a matching
        ' action are ignored.
        Dim item As ActionItem = Me.ActiveJob.ActionItems.Where(Function(i) i.RowNr = e.Row).FirstOrDefault
        ' If several items share the row number, the first one in the list is used.
        If item IsNot Nothing Then
            Dim node As DevComponents.AdvTree.Node = Me.FindNodeInTree(Me.atJob, item)
            If node IsNot Nothing Then
                Me.atJob.Focus()
                Me.atJob.SelectedNode = node
            End If
        End If
    End Sub

#End Region

    Private Partial Class Search
        ''' <summary>
        ''' Holds the search text wrapped in "*" on both sides.
        ''' </summary>
        Private ReadOnly _text As String = ""
        Private ReadOnly _job As Job = Nothing
        Private _found As FoundElement = Nothing

        ''' <summary>
        ''' Wraps the text only where the asterisk is missing: "abc" and "*abc" both become "*abc*".
        ''' </summary>
        Public Sub New(ByVal job As Job, ByVal searchtext As String, ByVal casesensitive As Boolean)
            _job = job
            _text = searchtext
            If Not _text.StartsWith("*") Then _text = "*" & _text
            If Not _text.EndsWith("*") Then _text &= "*"
            Me.Casesensitive = casesensitive
        End Sub

        Public Property Casesensitive As Boolean = False

        ''' <summary>
        ''' Removes one character from each end, so "*abc*" reads back as "abc".
        ''' </summary>
        Public ReadOnly Property Searchtext As String
            Get
                Return _text.Substring(1, _text.Length - 2)
            End Get
        End Property

    End Class

End Class
