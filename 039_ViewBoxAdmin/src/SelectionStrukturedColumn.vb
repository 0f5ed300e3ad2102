' Dialog that lets the user pick columns from two trees, one for class columns and one for
' connection aliases, each on its own tab. A caller runs SetNodeForSelection, which copies the
' given nodes into the trees and can preselect one, then shows the form and reads SelectedItems
' afterwards. OK fills SelectedItems from the active tab, Cancel empties it, and a message label
' stands in for the trees when both are empty.
Imports SOLROTIA.FrameWork.Common
Imports ViewBox.Lib
Imports DevComponents.DotNetBar
Imports DevComponents.AdvTree
Imports DevComponents

Public Class SelectionStrukturedColumn

#Region "Declarations"

    ''' <summary>
    ''' Holds the chosen columns. It is filled by the preselection in SetNodeForSelection and
    ''' rebuilt from the active tab on OK. An entry is Nothing when a selected node's Tag is not a
    ''' Column.
    ''' </summary>
    Public ReadOnly SelectedItems As New List(Of Column)

#End Region

#Region "Methods"

    Public Sub SetNodeForSelection(nodesClass As List(Of Node), nodesConnectionAlias As List(Of Node), multiselect As Boolean, caption As String, emptyTreeText As String, Optional selectedItem As Node = Nothing)

        Clear()

        For Each sourceNode In nodesClass
            Dim col = TryCast(sourceNode.Tag, Column)
            ' Each source node is copied rather than moved, keeping its image and Tag. A node
            ' whose Tag is not a Column gets no text cells.
            Dim newNode As New Node() With {.Image = sourceNode.Image, .Tag = sourceNode.Tag}

            If col IsNot Nothing Then
                Dim cell As New Cell(col.Caption)
                newNode.Cells.Add(cell)
                cell = New Cell(col.AliasName)
                newNode.Cells.Add(cell)
            End If
            atSelectionClassColumns.Nodes.Add(newNode)
            ' The preselection matches the source node by reference, so an equal but distinct node
            ' is not selected.
            If (selectedItem IsNot Nothing) AndAlso (selectedItem Is sourceNode) Then
                SelectedItems.Add(col)
                atSelectionClassColumns.SelectedNode = newNode
            End If
        Next
        atSelectionClassColumns.ExpandAll()
        atSelectionClassColumns.MultiSelect = multiselect
        atSelectionClassColumns.GridRowLines = False
        atSelectionClassColumns.GridColumnLines = False

        ' Without alias nodes, the connections tab is removed and only the class columns tab
        ' remains.
        If (nodesConnectionAlias Is Nothing) Then
            TabControl1.TabPages.Remove(TabPageConnections)
        Else
            For Each sourceNode In nodesConnectionAlias
                Dim col = TryCast(sourceNode.Tag, Column)
                Dim newNode As New Node() With {.Image = sourceNode.Image, .Tag = sourceNode.Tag}

                If col IsNot Nothing Then
                    ' Alias nodes show only the alias, while class nodes show both caption and
                    ' alias.
                    Dim cell As New Cell(col.AliasName)
                    newNode.Cells.Add(cell)
                End If

                atSelectionConnectionsAlias.Nodes.Add(newNode)
                If (selectedItem IsNot Nothing) AndAlso (selectedItem Is sourceNode) Then
                    SelectedItems.Add(col)
                    atSelectionConnectionsAlias.SelectedNode = newNode
                End If
            Next

            atSelectionConnectionsAlias.ExpandAll()
            atSelectionConnectionsAlias.MultiSelect = multiselect
            atSelectionConnectionsAlias.GridRowLines = False
            atSelectionConnectionsAlias.GridColumnLines = False
        End If

        Me.Text = caption
        lblMessage.Text = emptyTreeText
        MessageCheck()
    End Sub

    Public Sub Clear()
        atSelectionClassColumns.Nodes.Clear()
        atSelectionConnectionsAlias.Nodes.Clear()
    End Sub

    Private Sub MessageCheck()
        ' The message is hidden if either tree has nodes and appears only when both are empty.
        If atSelectionClassColumns.Nodes.Count > 0 OrElse atSelectionConnectionsAlias.Nodes.Count > 0 Then
            lblMessage.Visible = False
            lblMessage.Anchor = AnchorStyles.None
            Return
        End If

        If lblMessage.Visible = False Then
            ' The label is laid over the class columns tree with the same colour, position, size
            ' and anchor, so it resizes with the tree.
            lblMessage.BackColor = Me.atSelectionClassColumns.BackColor
            lblMessage.Visible = True
            lblMessage.Location = Me.atSelectionClassColumns.Location
            lblMessage.Size = Me.atSelectionClassColumns.Size
            lblMessage.Anchor = Me.atSelectionClassColumns.Anchor
        End If
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        SelectedItems.Clear()
        Dim index As Integer = TabControl1.SelectedIndex

        ' Index 0 is the class columns tab and index 1 the connections tab. Only the active tab's
        ' selection is returned.
        Select Case index
            Case 0
                For Each selNode As Node In atSelectionClassColumns.SelectedNodes
                    SelectedItems.Add(TryCast(selNode.Tag, Column))
                Next
            Case 1
                For Each selNode As Node In atSelectionConnectionsAlias.SelectedNodes
                    SelectedItems.Add(TryCast(selNode.Tag, Column))
                Next
        End Select

        DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        SelectedItems.Clear()
    End Sub

    Private Sub SelectionStrukturedColumn_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        colName.Text = My.Resources.Language.ColumnConfiguration_dgvColumns_colName
        colAlias.Text = My.Resources.Language.ColumnConfiguration_dgvColumns_colAlias
        ' The connections tree reuses the same alias heading as the class tree.
        ColConnectionsAlias.Text = My.Resources.Language.ColumnConfiguration_dgvColumns_colAlias

        OK_Button.Text = My.Resources.Language.Global_OK
        Cancel_Button.Text = My.Resources.Language.Global_Cancel
    End Sub

    Private Sub atSelection_NodeDoubleClick(ByVal sender As Object, ByVal e As TreeNodeMouseEventArgs) Handles atSelectionClassColumns.NodeDoubleClick, atSelectionConnectionsAlias.NodeDoubleClick
        ' A double-click goes through the OK handler, so it confirms the selection just as the
        ' button does.
        OK_Button.PerformClick()
    End Sub

    Private Sub SelectionStrukturedColumn_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Focus goes to the tree that holds the preselection, switching to the connections tab
        ' when the preselected node is there.
        If (atSelectionClassColumns.SelectedNode IsNot Nothing) Then
            atSelectionClassColumns.Focus()
        ElseIf (atSelectionConnectionsAlias.SelectedNode IsNot Nothing) Then
            TabControl1.SelectedIndex = 1
            atSelectionConnectionsAlias.Focus()
        End If
    End Sub

#End Region

End Class
