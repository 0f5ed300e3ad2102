' Stand-in for DevComponents.DotNetBar.ButtonItem (DevComponents.DotNetBar2): a button with an
' image, drawn by the control that hosts it.
Imports System.Drawing

Namespace DevComponents.DotNetBar

    Partial Public Class ButtonItem
        Inherits BaseItem

        Public Property Image As Image
        Public Property ImageFixedSize As Size = Size.Empty

    End Class

End Namespace
