Namespace My.Resources

    '''<summary>A strongly-typed resource class for the resources ViewBox.Language.</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Friend Class Language

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("ViewBox.Language", GetType(Language).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property Global_Title() As String
            Get
                Return ResourceManager.GetString("Global_Title", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property ViewBox_Commandline() As String
            Get
                Return ResourceManager.GetString("ViewBox_Commandline", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property LanguageItems_SameAsMicrosoftWindows() As String
            Get
                Return ResourceManager.GetString("LanguageItems_SameAsMicrosoftWindows", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Msg_ConnectionExists() As String
            Get
                Return ResourceManager.GetString("Msg_ConnectionExists", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Msg_Restart() As String
            Get
                Return ResourceManager.GetString("Msg_Restart", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Msg_TestlizenzDescription() As String
            Get
                Return ResourceManager.GetString("Msg_TestlizenzDescription", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property PreviewErrorMessage_FileDoesNotExist() As String
            Get
                Return ResourceManager.GetString("PreviewErrorMessage_FileDoesNotExist", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property PreviewErrorMessage_FormatNotSupported() As String
            Get
                Return ResourceManager.GetString("PreviewErrorMessage_FormatNotSupported", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property PreviewImageErrorMessage() As String
            Get
                Return ResourceManager.GetString("PreviewImageErrorMessage", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property PreviewPageErrorMessage() As String
            Get
                Return ResourceManager.GetString("PreviewPageErrorMessage", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property eDrawingsHostControl_Msg_Loading() As String
            Get
                Return ResourceManager.GetString("eDrawingsHostControl_Msg_Loading", Culture)
            End Get
        End Property

    End Class

End Namespace
