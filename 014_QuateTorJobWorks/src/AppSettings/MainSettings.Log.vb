Namespace AppSettings

    Partial Friend NotInheritable Class MainSettings

        ''' <summary>The folder the add-in's log files are written to.</summary>
        Friend Shared ReadOnly Property LogDirectory As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SOLROTIA Software", "JobWorks", "Log")

        ''' <summary>The log folder can be shown once it exists.</summary>
        Public Shared ReadOnly Property CanOpenLogDirectory As Boolean
            Get
                Return IO.Directory.Exists(LogDirectory)
            End Get
        End Property

    End Class

End Namespace
