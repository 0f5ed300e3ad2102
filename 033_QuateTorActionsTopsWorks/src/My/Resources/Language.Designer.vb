Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>The project's language strings (Language.resx beside this file).</summary>
    Friend Class Language

        Private Shared resourceMan As Global.System.Resources.ResourceManager
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("QuateTor.Actions.TopsWorks.Language", GetType(Language).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property GeoExport_Msg_ExportError() As String
            Get
                Return ResourceManager.GetString("GeoExport_Msg_ExportError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_NoRunningSolidWorksInVariable() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoRunningSolidWorksInVariable", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_NoSolidWorksInVariable() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoSolidWorksInVariable", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_NoVariableForSolidWorks() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoVariableForSolidWorks", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_NotInThisVersion() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NotInThisVersion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_TopsWorksVersionNotExist() As String
            Get
                Return ResourceManager.GetString("Global_Msg_TopsWorksVersionNotExist", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Warnings_DisplayName() As String
            Get
                Return ResourceManager.GetString("Global_Warnings_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InsertBendParameter_Msg_ExportError() As String
            Get
                Return ResourceManager.GetString("InsertBendParameter_Msg_ExportError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InsertBendParameter_Title() As String
            Get
                Return ResourceManager.GetString("InsertBendParameter_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InsertBendTable_Msg_ExportError() As String
            Get
                Return ResourceManager.GetString("InsertBendTable_Msg_ExportError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InsertBendTable_Title() As String
            Get
                Return ResourceManager.GetString("InsertBendTable_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UpdateBendParameter_Msg_ExportError() As String
            Get
                Return ResourceManager.GetString("UpdateBendParameter_Msg_ExportError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UpdateBendParameter_Title() As String
            Get
                Return ResourceManager.GetString("UpdateBendParameter_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UpdateBendTable_Msg_ExportError() As String
            Get
                Return ResourceManager.GetString("UpdateBendTable_Msg_ExportError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UpdateBendTable_Title() As String
            Get
                Return ResourceManager.GetString("UpdateBendTable_Title", resourceCulture)
            End Get
        End Property

    End Class

End Namespace
