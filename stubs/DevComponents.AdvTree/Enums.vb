' Stand-in for the AdvTree enumerations (DevComponents.AdvTree) the project uses.
Namespace DevComponents.AdvTree

    ''' <summary>What caused a change: code, mouse or keyboard.</summary>
    Public Enum eTreeAction
        Code
        Mouse
        Keyboard
        Expand
        Collapse
    End Enum

    Public Enum eCellPartAlignment
        [Default]
        NearCenter
        MiddleCenter
        FarCenter
        NearTop
        NearBottom
    End Enum

    Public Enum eSelectionStyle
        HighlightCells
        FullRowSelect
        NodeMarker
    End Enum

    Public Enum eMultiSelectRule
        SameParent
        AnyNode
    End Enum

End Namespace
