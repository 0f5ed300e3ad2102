' Stand-in for the DotNetBar enumerations (DevComponents.DotNetBar2) the project uses.
Namespace DevComponents.DotNetBar

    Public Enum eCornerType
        [Default]
        Square
        Rounded
        Diagonal
        Inherit
    End Enum

    Public Enum eStyleTextAlignment
        Near
        Center
        Far
    End Enum

    Public Enum eGradientType
        Linear
        Radial
    End Enum

End Namespace
