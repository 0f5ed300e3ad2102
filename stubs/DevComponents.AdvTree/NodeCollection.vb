' Stand-in for DevComponents.AdvTree.NodeCollection (DevComponents.AdvTree): the child nodes of a
' node or of the tree, or (without owner) the tree's selected nodes.
Namespace DevComponents.AdvTree

    Partial Public Class NodeCollection
        Inherits System.Collections.ObjectModel.Collection(Of Node)

        Private ReadOnly _owns As Boolean

        ''' <summary>A list that does not own its nodes, such as a selection.</summary>
        Public Sub New()
        End Sub

        Friend Sub New(parentNode As Node)
            Me.ParentNode = parentNode
            _owns = True
        End Sub

        Friend Sub New(tree As AdvTree, owns As Boolean)
            Me.Tree = tree
            _owns = owns
        End Sub

        Public ReadOnly Property ParentNode As Node
        Friend ReadOnly Property Tree As AdvTree

        ''' <summary>Raised after nodes were added or removed.</summary>
        Friend Event Changed As EventHandler

        Public Overloads Sub Add(node As Node, action As eTreeAction)
            Add(node)
        End Sub

        Public Sub AddRange(nodes As IEnumerable(Of Node))
            For Each n In nodes.ToList()
                Add(n)
            Next
        End Sub

        Public Overloads Sub Remove(node As Node, action As eTreeAction)
            Remove(node)
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As Node)
            If _owns Then
                If item.OwnerCollection IsNot Nothing Then item.OwnerCollection.Remove(item)
                item.OwnerCollection = Me
                If index > Count Then index = Count
            ElseIf Contains(item) Then
                Return
            End If
            MyBase.InsertItem(index, item)
            OnChanged()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Dim item = Me(index)
            MyBase.RemoveItem(index)
            If _owns AndAlso item.OwnerCollection Is Me Then item.OwnerCollection = Nothing
            OnChanged()
        End Sub

        Protected Overrides Sub ClearItems()
            If _owns Then
                For Each n In Me
                    If n.OwnerCollection Is Me Then n.OwnerCollection = Nothing
                Next
            End If
            MyBase.ClearItems()
            OnChanged()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As Node)
            RemoveItem(index)
            InsertItem(index, item)
        End Sub

        Private Sub OnChanged()
            RaiseEvent Changed(Me, EventArgs.Empty)
            If _owns Then
                If ParentNode IsNot Nothing Then ParentNode.Invalidate() Else Tree?.Invalidate()
            End If
        End Sub

    End Class

End Namespace
