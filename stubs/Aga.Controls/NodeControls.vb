' Stand-in for Aga.Controls' node controls (Aga.Controls.Tree.NodeControls): each shows one
' property of a node (DataPropertyName) in its column of the TreeViewAdv.
Imports System.ComponentModel

Namespace Aga.Controls.Tree

    Public Enum ImageScaleMode
        Clip
    End Enum

End Namespace

Namespace Aga.Controls.Tree.NodeControls

    Public MustInherit Class NodeControl
        Inherits Component
        Public Property ParentColumn As TreeColumn
        Public Property LeftMargin As Integer
        Public Property DataPropertyName As String
        Public Property IncrementalSearchEnabled As Boolean

        ''' <summary>The value of the node's property named DataPropertyName, Nothing where it has none.</summary>
        Friend Function GetValue(node As Object) As Object
            Dim p = If(node Is Nothing OrElse String.IsNullOrEmpty(DataPropertyName), Nothing, node.GetType.GetProperty(DataPropertyName))
            Return If(p Is Nothing, Nothing, p.GetValue(node, Nothing))
        End Function
    End Class

    Public Class NodeTextBox
        Inherits NodeControl
    End Class

    Public Class NodeIcon
        Inherits NodeControl
        Public Property ScaleMode As ImageScaleMode
    End Class

End Namespace
