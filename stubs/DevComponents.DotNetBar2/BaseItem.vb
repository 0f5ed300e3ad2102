' Stand-in for DevComponents.DotNetBar.BaseItem (DevComponents.DotNetBar2): an item hosted by a
' DotNetBar control, here by a cell of the tree.
Imports System.ComponentModel

Namespace DevComponents.DotNetBar

    <ToolboxItem(False)>
    Partial Public Class BaseItem
        Inherits Component

        Public Event Click As EventHandler

        Public Property Name As String = ""
        Public Property Text As String = ""
        Public Property Tag As Object
        Public Property Visible As Boolean = True
        Public Property Enabled As Boolean = True

        ''' <summary>Raises Click as a mouse click on the item does.</summary>
        Public Sub RaiseClick()
            If Enabled Then RaiseEvent Click(Me, EventArgs.Empty)
        End Sub

    End Class

End Namespace
