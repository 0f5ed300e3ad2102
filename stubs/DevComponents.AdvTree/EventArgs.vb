' Stand-in for the AdvTree event arguments (DevComponents.AdvTree).
Namespace DevComponents.AdvTree

    Partial Public Class AdvTreeNodeEventArgs
        Inherits EventArgs
        Public Sub New(action As eTreeAction, node As Node)
            Me.Action = action
            Me.Node = node
        End Sub
        Public ReadOnly Property Action As eTreeAction
        Public ReadOnly Property Node As Node
    End Class

    Partial Public Class AdvTreeNodeCancelEventArgs
        Inherits AdvTreeNodeEventArgs
        Public Sub New(action As eTreeAction, node As Node)
            MyBase.New(action, node)
        End Sub
        Public Property Cancel As Boolean
    End Class

    Partial Public Class DataNodeEventArgs
        Inherits EventArgs
        Public Sub New(node As Node, dataItem As Object)
            Me.Node = node
            Me.DataItem = dataItem
        End Sub
        Public ReadOnly Property Node As Node
        Public ReadOnly Property DataItem As Object
    End Class

    Partial Public Class TreeNodeMouseEventArgs
        Inherits MouseEventArgs
        Public Sub New(node As Node, button As MouseButtons, clicks As Integer, x As Integer, y As Integer)
            MyBase.New(button, clicks, x, y, 0)
            Me.Node = node
        End Sub
        Public ReadOnly Property Node As Node
    End Class

    Partial Public Class AdvTreeCellEventArgs
        Inherits EventArgs
        Public Sub New(action As eTreeAction, cell As Cell)
            Me.Action = action
            Me.Cell = cell
        End Sub
        Public ReadOnly Property Action As eTreeAction
        Public ReadOnly Property Cell As Cell
    End Class

    Partial Public Class AdvTreeCellBeforeCheckEventArgs
        Inherits AdvTreeCellEventArgs
        Public Sub New(action As eTreeAction, cell As Cell, newCheckState As CheckState)
            MyBase.New(action, cell)
            Me.NewCheckState = newCheckState
        End Sub
        Public ReadOnly Property NewCheckState As CheckState
        Public Property Cancel As Boolean
    End Class

    Partial Public Class CellEditEventArgs
        Inherits EventArgs
        Public Sub New(cell As Cell, action As eTreeAction, newText As String)
            Me.Cell = cell
            Me.Action = action
            Me.NewText = newText
        End Sub
        Public ReadOnly Property Cell As Cell
        Public ReadOnly Property Action As eTreeAction
        Public Property NewText As String
        Public Property Cancel As Boolean
    End Class

    Partial Public Class TreeDragDropEventArgs
        Inherits EventArgs
        Public Sub New(action As eTreeAction, nodes As Node(), oldParentNode As Node, newParentNode As Node, insertPosition As Integer)
            Me.Action = action
            Me.Nodes = nodes
            Me.OldParentNode = oldParentNode
            Me.NewParentNode = newParentNode
            Me.InsertPosition = insertPosition
        End Sub
        Public ReadOnly Property Action As eTreeAction
        ''' <summary>The node the drag started on.</summary>
        Public ReadOnly Property Node As Node
            Get
                Return If(Nodes.Length > 0, Nodes(0), Nothing)
            End Get
        End Property
        Public ReadOnly Property Nodes As Node()
        Public ReadOnly Property OldParentNode As Node
        Public ReadOnly Property NewParentNode As Node
        ''' <summary>Index of the sibling the nodes go after; -1 puts them first.</summary>
        Public ReadOnly Property InsertPosition As Integer
        Public Property IsCopy As Boolean
        Public Property Cancel As Boolean
    End Class

    Partial Public Class TreeDragFeedbackEventArgs
        Inherits EventArgs
        Public Sub New(parentNode As Node, dragNode As Node, insertPosition As Integer)
            Me.ParentNode = parentNode
            Me.DragNode = dragNode
            Me.InsertPosition = insertPosition
        End Sub
        Public ReadOnly Property ParentNode As Node
        Public ReadOnly Property DragNode As Node
        Public ReadOnly Property InsertPosition As Integer
        Public Property AllowDrop As Boolean = True
    End Class

End Namespace
