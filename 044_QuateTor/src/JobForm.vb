' Edits and runs a job as a tree of action steps. Available actions from the configuration are
' shown in atActions, and a double-click or drag moves them into atJob, which is bound to the
' ActionItems of ActiveJob. The constructor builds named node styles and localised texts, Load
' binds both trees and creates the run timer, and closing can ask to save. Most editing entry
' points return early or cancel while ActiveJob.Runner.IsBusy. CheckNodesJob walks the job tree
' recursively so that styles, cell enablement and drag permission follow the ancestors' Enabled
' and ReadOnlyForUser flags.
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports SOLROTIA.FrameWork
Imports QuateTor.Lib

Partial Public Class JobForm
    Inherits System.Windows.Forms.Form

    Private _lastPathJob As String = ""
    Private _solrotia As Boolean = False
    Private _propertyGridSelectedObjectChanged As Boolean = False


    Private _runStateStopEnabled As Boolean = False
    Private _runStatePauseEnabled As Boolean = False
    Private _runStateSingleStepEnabled As Boolean = False
    Private _runStateProgress As Integer = 0
    Private _runStateProgressVisible As Boolean = False

    Private _stopSelectionChanged As Boolean = False
    ''' <summary>
    ''' Built in the constructor from _styleNormal with the blue node-style background, but unlike
    ''' the other styles it is not added to atJob.Styles.
    ''' </summary>
    Private ReadOnly _styleMarque As New ElementStyle

    ''' <summary>
    ''' Created empty at the end of the constructor; Load binds atJob.DataSource to its ActionItems
    ''' list.
    ''' </summary>
    Private WithEvents ActiveJob As Job
    Private WithEvents TimerRunNext As Timer

    Public Property License As SOLROTIA.FrameWork.Common.License
    Public Property JobRunTracking As Boolean = False
    Public Property JobRunGlobalTimeout As Integer = 600
    Public Property JobOrigin As JobOriginEnum = JobOriginEnum.File

    Public WithEvents JobRunner As JobRunner

    Public ReadOnly Property Job As Job
        Get
            Return ActiveJob
        End Get
    End Property

    Public Sub LogClear()
        NlogViewer.Clear()
    End Sub

    Private Property ActionList As ActionList

    Private ReadOnly Property PropertyGridEnabled As Boolean
        Get
            ' The busy check and the null-selection check come before the DataKey cast, so no cast
            ' is tried without a selected node.
            If ActiveJob.Runner.IsBusy Then
                Return False
            End If
            If atJob.SelectedNode Is Nothing Then
                Return False
            End If
            ' Every job node is assumed to carry an ActionItem as DataKey. Read-only or disabled
            ' steps can only be edited when _solrotia is set.
            If CType(atJob.SelectedNode.DataKey, ActionItem).ReadOnlyForUser OrElse atJob.SelectedNode.Cells(0).Enabled = False Then
                Return _solrotia
            End If
            Return True
        End Get
    End Property

    Public Sub New()


        QuateTorConfiguration.UpdateInteropPath("")
        ActionList = QuateTorConfiguration.ActionList


        InitializeComponent()

        ' The style of entry 0 is renamed "Flat" and registered again; Load assigns column styles
        ' by the names "Flat" and "Right", so these names must stay in step.
        _styleNormal = atJob.Styles(0)
        _styleNormal.Name = "Flat"
        atJob.Styles.Add(_styleNormal)

        ' Each derived style starts as a copy of _styleNormal and differs only in the properties
        ' set right after it.
        _styleDisabled = _styleNormal.Copy
        _styleDisabled.Name = "Disabled"
        _styleDisabled.TextColor = Color.LightSlateGray
        atJob.Styles.Add(_styleDisabled)

        _styleMarque.ApplyStyle(_styleNormal)
        _styleMarque.BackColor = DevComponents.AdvTree.NodeStyles.Blue.BackColor
        _styleMarque.BackColor2 = DevComponents.AdvTree.NodeStyles.Blue.BackColor2
        _styleMarque.BackColorGradientAngle = DevComponents.AdvTree.NodeStyles.Blue.BackColorGradientAngle
        _styleMarque.BackColorGradientType = DevComponents.AdvTree.NodeStyles.Blue.BackColorGradientType

        _styleBack = _styleNormal.Copy
        _styleBack.Name = "Back"
        _styleBack.BackColor = Color.White
        _styleBack.BackColor2 = Color.White
        atJob.Styles.Add(_styleBack)

        _styleRightAligned = _styleNormal.Copy
        _styleRightAligned.Name = "Right"
        _styleRightAligned.MarginRight = 5
        _styleRightAligned.TextAlignment = eStyleTextAlignment.Far
        atJob.Styles.Add(_styleRightAligned)

        ToolTipText.SetToolTip(txtFilterActions, My.Resources.Language.JobForm_txtFilterActionsT)
        ToolTipText.SetToolTip(picSearch, My.Resources.Language.JobForm_txtFilterActionsT)
        ToolTipText.SetToolTip(cmdClear, My.Resources.Language.JobForm_cmdClearT)
        ToolTipText.SetToolTip(atActions, My.Resources.Language.JobForm_atActionsT)
        ToolTipText.SetToolTip(txtActionDescription, My.Resources.Language.JobForm_txtActionDescriptionT)
        ToolTipText.SetToolTip(ElementHostNlogViewer, My.Resources.Language.JobForm_rtxtLogT)
        ToolTipText.SetToolTip(PropertyGrid1, My.Resources.Language.JobForm_PropertyGrid1T)
        ToolTipText.SetToolTip(cmdEditor, My.Resources.Language.JobForm_cmdEditorT)

        colActionsAction.Text = My.Resources.Language.JobForm_colActionsAction
        colActionsSubActions.Text = My.Resources.Language.JobForm_colActionsSubactions
        colJobAction.Text = My.Resources.Language.JobForm_colJobAction
        colJobHalt.Tooltip = My.Resources.Language.JobForm_colJobHaltT
        colJobEnabled.Text = My.Resources.Language.JobForm_colJobEnabled
        colJobIgnoreError.Text = My.Resources.Language.JobForm_colJobIgnoreError
        colJobUseTimeout.Text = My.Resources.Language.JobForm_colJobUseTimeout

        colJobDescription.Text = My.Resources.Language.JobForm_colJobDescription
        colJobSucceed.Text = My.Resources.Language.JobForm_colJobSucceed
        colJobMessage.Text = My.Resources.Language.JobForm_colJobMessage
        colJobReadOnlyForUser.Text = My.Resources.Language.JobForm_colJobReadOnlyForUser

        cmsCopy.Text = My.Resources.Language.JobForm_Menu_Copy
        cmsCut.Text = My.Resources.Language.JobForm_Menu_Cut
        cmsDelete.Text = My.Resources.Language.JobForm_Menu_Delete
        cmsPaste.Text = My.Resources.Language.JobForm_Menu_Paste
        cmsPasteFromFile.Text = My.Resources.Language.JobForm_Menu_PasteFromFile

        Me.Text = My.Resources.Language.JobForm_Title

        ' Created after InitializeComponent so that Load can bind atJob to its ActionItems.
        ActiveJob = New Job
    End Sub

    Private Sub JobForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' AndAlso short-circuits, so the save prompt runs only for file-origin jobs with pending
        ' changes; a Save.Cancel answer keeps the form open.
        If JobSaveEnabled AndAlso JobOrigin = JobOriginEnum.File AndAlso JobSave(False, True) = Save.Cancel Then
            e.Cancel = True
        End If
    End Sub

    Private Sub JobForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
    End Sub

    Private Sub JobForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        atJob.ColumnStyleNormal = _styleNormal
        atJob.NodeStyle = _styleNormal

        ' Loads the catalog with an empty filter before it is bound to atActions.
        _filteredActionList = GetFilteredActionList("")

        atActions.DataSource = _filteredActionList
        atActions.CollapseAll()
        atActions.Columns.Item("colActionsAction").AutoSize()

        atJob.DataSource = ActiveJob.ActionItems

        colJobDescription.Visible = True
        ParameterTree1.Refresh()

        ' A disabled 100 ms timer; because the field is WithEvents, its Tick handler can be
        ' attached elsewhere in the class.
        TimerRunNext = New Timer With {.Enabled = False, .Interval = 100}

        ' Cleared after the data sources are bound, so the newly loaded job starts with no pending
        ' save.
        JobSaveEnabled = False

        ' The column named "RowNr" gets the right-aligned style "Right" and every other column
        ' gets "Flat".
        For Each act As DevComponents.AdvTree.ColumnHeader In atJob.Columns
            With act
                If .ColumnName.Equals("RowNr") Then
                    .StyleNormal = "Right"
                Else
                    .StyleNormal = "Flat"
                End If
            End With
        Next


    End Sub

    Private Sub AtActions_DataNodeCreated(sender As Object, e As DataNodeEventArgs) Handles atActions.DataNodeCreated
        Dim action = CType(e.Node.DataKey, Action)
        ' Catalog nodes whose ActionType is String cannot be dragged and get no tooltip, checkbox
        ' or licence marking.
        If action.ActionType Is GetType(String) Then
            e.Node.DragDropEnabled = False
            Return
        End If
        ' The tooltip shows the assembly version and the assembly name joined to the type name
        ' with a dot.
        e.Node.Tooltip = String.Format(My.Resources.Language.JobForm_Action_Version, action.AssemblyName.Version.ToString, action.AssemblyName.Name & "." & action.ActionType.Name)
        If action.AllowSubAction Then
            ' The sub-action checkbox is only an indicator: it is visible but neither editable nor
            ' enabled.
            With e.Node.Cells.GetByColumnName("colActionsSubActions")
                .CheckBoxVisible = True
                .CheckBoxAlignment = eCellPartAlignment.MiddleCenter
                .Editable = False
                .Enabled = False
            End With
        End If
        ' Unlicensed actions stay draggable; they are only marked orange and get an extra tooltip
        ' line.
        If action.License.Ok = False Then
            e.Node.Tooltip += vbCrLf & My.Resources.Language.JobForm_Action_NoLicense
            e.Node.Style = DevComponents.AdvTree.NodeStyles.Orange
        End If
    End Sub

    Private Sub AtActions_BeforeNodeDrop(sender As Object, e As TreeDragDropEventArgs) Handles atActions.BeforeNodeDrop
        ' The catalog is a drag source only, so every drop onto it is cancelled.
        e.Cancel = True
    End Sub

    Private Sub AtActions_NodeDragFeedback(sender As Object, e As TreeDragFeedbackEventArgs) Handles atActions.NodeDragFeedback
        e.AllowDrop = False
    End Sub

    Private Sub AtActions_BeforeNodeDragStart(sender As Object, e As AdvTreeNodeCancelEventArgs) Handles atActions.BeforeNodeDragStart
        ' Nothing can be dragged from the catalog into the job while it is running.
        If ActiveJob.Runner.IsBusy Then e.Cancel = True
    End Sub

    Private Sub AtActions_NodeDoubleClick(sender As Object, e As TreeNodeMouseEventArgs) Handles atActions.NodeDoubleClick
        If ActiveJob.Runner.IsBusy Then Return
        If TypeOf e.Node.DataKey Is Action Then
            ' JobActionAdd is given -1 here and returns the index of the new item in ActionItems;
            ' -1 is treated as no item added.
            Dim idx = JobActionAdd(CType(e.Node.DataKey, Action), "", -1, "")
            If idx > -1 Then
                Dim newNode = FindNodeInTree(atJob, ActiveJob.ActionItems.Item(idx))
                If newNode IsNot Nothing Then
                    ' The multi-selection is cleared first so that only the new step stays
                    ' selected.
                    atJob.SelectedNodes.Clear()
                    atJob.SelectedNode = newNode
                End If
            End If
        End If
    End Sub

    Private Sub AtActions_SelectionChanged(sender As Object, e As EventArgs) Handles atActions.SelectionChanged
        If atActions.SelectedNode Is Nothing Then
            txtActionDescription.Text = ""
            Return
        End If
        txtActionDescription.Text = ""
        Dim actionTitle = CType(atActions.SelectedNode.DataKey, Action).Title
        Dim actionDescription = CType(atActions.SelectedNode.DataKey, Action).Description
        ' The title forms the first line; the next lines make only that part bold and raise it by
        ' 5 pixels, then collapse the selection so no text stays highlighted.
        txtActionDescription.Text = actionTitle & vbNewLine & actionDescription
        txtActionDescription.SelectionStart = 0
        txtActionDescription.SelectionLength = actionTitle.Length
        txtActionDescription.SelectionFont = New Font(txtActionDescription.Font, FontStyle.Bold)
        txtActionDescription.SelectionCharOffset = 5
        txtActionDescription.SelectionLength = 0
    End Sub

    Private Sub AtActions_KeyDown(sender As Object, e As KeyEventArgs) Handles atActions.KeyDown
        If e.Control Then
            Select Case e.KeyCode
                ' Ctrl with the keypad plus or minus expands or collapses the whole catalog, and
                ' Handled stops the tree from handling the key again.
                Case Keys.Add
                    atActions.ExpandAll()
                    e.Handled = True
                Case Keys.Subtract
                    atActions.CollapseAll()
                    e.Handled = True
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Sets or resets the disable-state of the nodes in the joblist according 
    ''' to the enable-state of the parent nodes.
    ''' </summary>
    Private Sub CheckNodesJob(nodeOrTree As Object, Optional cellEnabled As Boolean = True, Optional actionEnabled As Boolean = True)
        ' does nodeOrTree have Nodes? Then it is a node or the tree itself!
        If nodeOrTree.Nodes IsNot Nothing Then
            ' nodeOrTree is late-bound, so the same code walks the tree itself and any Node, since
            ' both expose Nodes.
            For Each nd As Node In nodeOrTree.Nodes
                ' A node with no DataKey is skipped together with its whole subtree.
                If nd.DataKey IsNot Nothing Then
                    Dim dataOfNode = CType(nd.DataKey, ActionItem)
                    nd.Cells.GetByColumnName("colJobSucceed").Checked = dataOfNode.Succeed
                    ' set backcolor to gray when node and/or its parent is disabled.
                    If actionEnabled And dataOfNode.Enabled = True Then
                        ' Only the normal and disabled styles are swapped, so a node carrying any
                        ' other style keeps it.
                        If nd.Style Is _styleDisabled Then
                            nd.Style = _styleNormal
                        End If
                    Else
                        If nd.Style Is _styleNormal Then
                            nd.Style = _styleDisabled
                        End If
                    End If
                    ' Drag permission starts from ReadOnlyForUser and is then forced off when
                    ' cells are disabled, so steps inside a read-only parent can't be dragged.
                    nd.DragDropEnabled = Not dataOfNode.ReadOnlyForUser
                    For Each cel As Cell In nd.Cells
                        cel.Enabled = cellEnabled
                        If cellEnabled = False Then
                            nd.DragDropEnabled = False
                        End If
                    Next
                    Dim childCellEnabled = cellEnabled
                    If dataOfNode.ReadOnlyForUser Then
                        ' Once a read-only step is met, cellEnabled stays False for all its
                        ' descendants.
                        childCellEnabled = False
                    End If
                    ' check for subnodes
                    CheckNodesJob(nd, childCellEnabled, actionEnabled And dataOfNode.Enabled)
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Splits a backslash-separated path and joins the parts with " / ". A part starting with
    ''' "&lt;" that contains "&gt;" loses everything up to and including the first "&gt;". For
    ''' example, "&lt;1&gt;Files\&lt;2&gt;Copy" becomes "Files / Copy".
    ''' </summary>
    Private Function CropCategory(category As String) As String
        Dim result = ""
        For Each part In Split(category, "\")
            If result.Length > 0 Then
                result += " / "
            End If
            If part.StartsWith("<") AndAlso part.Contains(">") Then
                ' InStr and Mid are both 1-based, so adding 1 starts the text right after ">"; a
                ' part such as "<a>" gives an empty string.
                result += Mid(part, InStr(part, ">") + 1)
            Else
                result += part
            End If
        Next
        Return result
    End Function
End Class
