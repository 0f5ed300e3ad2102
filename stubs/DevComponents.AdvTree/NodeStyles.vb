' Stand-in for DevComponents.AdvTree.NodeStyles (DevComponents.AdvTree): the predefined node colours.
Imports DevComponents.DotNetBar

Namespace DevComponents.AdvTree

    Partial Public Class NodeStyles
        Public Shared ReadOnly Property Blue As ElementStyle = New ElementStyle With {.Name = "Blue", .BackColor = Color.FromArgb(221, 235, 255), .BackColor2 = Color.FromArgb(181, 210, 250), .BackColorGradientAngle = 90, .TextColor = Color.Black}
        Public Shared ReadOnly Property Orange As ElementStyle = New ElementStyle With {.Name = "Orange", .BackColor = Color.FromArgb(255, 226, 186), .BackColor2 = Color.FromArgb(255, 196, 120), .BackColorGradientAngle = 90, .TextColor = Color.Black}
        Public Shared ReadOnly Property Red As ElementStyle = New ElementStyle With {.Name = "Red", .BackColor = Color.FromArgb(255, 205, 205), .BackColor2 = Color.FromArgb(250, 160, 160), .BackColorGradientAngle = 90, .TextColor = Color.Black}
    End Class

End Namespace
