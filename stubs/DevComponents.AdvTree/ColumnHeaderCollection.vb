' Stand-in for DevComponents.AdvTree.ColumnHeaderCollection (DevComponents.AdvTree).
Namespace DevComponents.AdvTree

    Partial Public Class ColumnHeaderCollection
        Inherits System.Collections.ObjectModel.Collection(Of ColumnHeader)

        Private ReadOnly _tree As AdvTree

        Friend Sub New(tree As AdvTree)
            _tree = tree
        End Sub

        ''' <summary>The column of that Name, else of that ColumnName.</summary>
        Default Public Overloads ReadOnly Property Item(name As String) As ColumnHeader
            Get
                Dim i = IndexOf(name)
                Return If(i < 0, Nothing, Me(i))
            End Get
        End Property

        Public Overloads Function IndexOf(name As String) As Integer
            For i = 0 To Count - 1
                If Me(i).Name = name Then Return i
            Next
            For i = 0 To Count - 1
                If Me(i).ColumnName = name Then Return i
            Next
            Return -1
        End Function

        Protected Overrides Sub InsertItem(index As Integer, item As ColumnHeader)
            item.Tree = _tree
            MyBase.InsertItem(index, item)
            _tree.Invalidate()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            _tree.Invalidate()
        End Sub

    End Class

End Namespace
