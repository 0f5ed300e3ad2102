' Stand-in for DevComponents.AdvTree.NodeConnector (DevComponents.AdvTree): how the lines between
' nodes are drawn.
Imports System.ComponentModel

Namespace DevComponents.AdvTree

    <ToolboxItem(False)>
    Partial Public Class NodeConnector
        Inherits Component

        Public Property LineColor As Color = SystemColors.ControlDark
    End Class

End Namespace
