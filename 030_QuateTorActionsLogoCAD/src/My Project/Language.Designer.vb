Namespace My.Resources

    ''' <summary>Strings of this assembly, read from QuateTor.Actions.LogoCAD.Language.</summary>
    Friend Class Language

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("QuateTor.Actions.LogoCAD.Language", GetType(Language).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property GLOBAL_LOGOCAD_MISSING() As String
            Get
                Return ResourceManager.GetString("GLOBAL_LOGOCAD_MISSING", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property GLOBAL_LOGOCAD_OBJECT_ERROR() As String
            Get
                Return ResourceManager.GetString("GLOBAL_LOGOCAD_OBJECT_ERROR", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property FILE_OPEN_MESSAGE_SOURCEFILE_MISSING() As String
            Get
                Return ResourceManager.GetString("FILE_OPEN_MESSAGE_SOURCEFILE_MISSING", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property SAVEAS_TARGETPATH_INVALID() As String
            Get
                Return ResourceManager.GetString("SAVEAS_TARGETPATH_INVALID", Culture)
            End Get
        End Property

    End Class

End Namespace
