' Stand-in for Aga.Controls' tree model (Aga.Controls.Tree.TreeModel, Node): the nodes a
' TreeViewAdv shows; a caller's class derived from Node supplies the values of its node controls.
Imports System.Collections.ObjectModel

Namespace Aga.Controls.Tree

    Public Class Node
        Public ReadOnly Property Nodes As New Collection(Of Node)
    End Class

    Public Class TreeModel
        Public ReadOnly Property Nodes As New Collection(Of Node)
    End Class

End Namespace
