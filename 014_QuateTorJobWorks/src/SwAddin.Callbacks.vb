Partial Public Class SwAddin

    ''' <summary>Enable callback of the "show log folder" command: 1 while the folder exists.</summary>
    Public Function EnableShowLogDirectory() As Integer
        Return If(AppSettings.MainSettings.CanOpenLogDirectory, 1, 0)
    End Function

End Class
