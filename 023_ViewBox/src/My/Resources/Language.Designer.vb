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
        Friend Shared ReadOnly Property Msg_ConnectionExists() As String
            Get
                Return ResourceManager.GetString("Msg_ConnectionExists", Culture)
            End Get
        End Property
        Friend Shared ReadOnly Property Msg_DeleteColumnsOrder() As String
            Get
                Return ResourceManager.GetString("Msg_DeleteColumnsOrder", Culture)
            End Get
        End Property

    End Class

End Namespace
