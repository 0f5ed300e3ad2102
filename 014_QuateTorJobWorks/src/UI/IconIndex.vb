Namespace UI

    ''' <summary>Fixed places in the command icon strips that IconFactory builds (the job icons follow).</summary>
    Friend Enum IconIndex
        Settings = 0
    End Enum

End Namespace
