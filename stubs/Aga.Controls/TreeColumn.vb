' Stand-in for Aga.Controls' column of a TreeViewAdv (Aga.Controls.Tree.TreeColumn).
Imports System.ComponentModel

Namespace Aga.Controls.Tree

    Public Class TreeColumn
        Inherits Component
        Public Property Header As String
        Public Property SortOrder As SortOrder
        Public Property TooltipText As String
        Public Property Width As Integer = 50
    End Class

End Namespace
