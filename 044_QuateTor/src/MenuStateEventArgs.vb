''' <summary>
''' Carries which menu command an event concerns and whether it is enabled. MenuEnum numbers the
''' edit commands 1 to 5 and the run variants 10 to 13.
''' </summary>
Public Class MenuStateEventArgs
    Inherits System.EventArgs


    Friend Sub New(menu As MenuEnum, enabled As Boolean)
        Me.Menu = menu
        Me.Enabled = enabled
    End Sub

    Public Enum MenuEnum
        Copy = 1
        Cut = 2
        Delete = 3
        Paste = 4
        PasteFromFile = 5
        Run = 10
        RunWithFileselect = 11
        RunWithFolderselect = 12
        RunWithManualParameter = 13
    End Enum

    Public Menu As MenuEnum

    Public Property Enabled() As Boolean

End Class
