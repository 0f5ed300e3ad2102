Namespace My.Resources

    ''' <summary>Strings of this assembly, read from QuateTor.Actions.ME10.Language.</summary>
    Friend Class Language

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("QuateTor.Actions.ME10.Language", GetType(Language).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property GLOBAL_ME10_MISSING() As String
            Get
                Return ResourceManager.GetString("GLOBAL_ME10_MISSING", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property GLOBAL_ME10_OBJECT_ERROR() As String
            Get
                Return ResourceManager.GetString("GLOBAL_ME10_OBJECT_ERROR", Culture)
            End Get
        End Property

    End Class

End Namespace
