' Stand-in for DevComponents.AdvTree.Node: whether the node is shown (a hidden node and its children
' take no row), as the job list's admin tool (002) sets it.
Namespace DevComponents.AdvTree

    Partial Public Class Node

        Private _visible As Boolean = True

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                If TreeControl IsNot Nothing Then TreeControl.Invalidate()
            End Set
        End Property

    End Class

End Namespace
