' Stand-in members of DevComponents.AdvTree.Node that the print configuration editor (026) sets:
' the node's image, painted in its first cell, and its context menu.
Namespace DevComponents.AdvTree

    Partial Public Class Node

        Public Property Image As Image
            Get
                Return Cells(0).Images.Image
            End Get
            Set(value As Image)
                Cells(0).Images.Image = value
                Invalidate()
            End Set
        End Property

        ''' <summary>The menu for this node; the tree opens its own ContextMenuStrip.</summary>
        Public Property ContextMenu As Object

    End Class

End Namespace
