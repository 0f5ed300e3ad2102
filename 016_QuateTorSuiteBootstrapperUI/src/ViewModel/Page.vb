Namespace ViewModel
    ''' <summary>
    ''' The pages of the installer window, shown by CurrentPage.
    ''' </summary>
    Public Enum Page
        InstallationStartup
        InstalledStartup
        Selection
        Progress
        Finished
        AskForUninstallation
        Closing
    End Enum
End Namespace
