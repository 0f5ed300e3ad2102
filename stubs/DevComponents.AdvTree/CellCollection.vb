' Stand-in for DevComponents.AdvTree.CellCollection (DevComponents.AdvTree): the cells of a node, one
' per column.
Namespace DevComponents.AdvTree

    Partial Public Class CellCollection
        Inherits System.Collections.ObjectModel.Collection(Of Cell)

        Private ReadOnly _node As Node

        Friend Sub New(node As Node)
            _node = node
        End Sub

        ''' <summary>The cell in the column of that Name (or ColumnName).</summary>
        Public Function GetByColumnName(columnName As String) As Cell
            Dim tree = _node.TreeControl
            If tree Is Nothing Then Return Nothing
            Dim i = tree.Columns.IndexOf(columnName)
            If i < 0 OrElse i >= Count Then Return Nothing
            Return Me(i)
        End Function

        Protected Overrides Sub InsertItem(index As Integer, item As Cell)
            item.Parent = _node
            MyBase.InsertItem(index, item)
            _node.Invalidate()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As Cell)
            item.Parent = _node
            MyBase.SetItem(index, item)
            _node.Invalidate()
        End Sub

    End Class

End Namespace
