' Stand-in for DevComponents.AdvTree (DotNetBar's tree): the event before a node is selected, which
' the job list's admin tool (002) handles to keep the selection while an editor holds invalid input.
Namespace DevComponents.AdvTree

    Partial Public Class AdvTree

        ''' <summary>Raised before SelectedNode changes; Cancel keeps the current selection.</summary>
        Public Event BeforeNodeSelect As EventHandler(Of AdvTreeNodeCancelEventArgs)

        ''' <summary>False when a handler of BeforeNodeSelect cancels the selection of node.</summary>
        Private Function AllowNodeSelect(node As Node, action As eTreeAction) As Boolean
            If node Is SelectedNode Then Return True
            Dim e As New AdvTreeNodeCancelEventArgs(action, node)
            RaiseEvent BeforeNodeSelect(Me, e)
            Return Not e.Cancel
        End Function

    End Class

End Namespace
