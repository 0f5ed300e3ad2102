Namespace My.Resources

    '''<summary>
    '''  Strongly typed access to the resource QuateTor.Actions.Print.Language (Language.resx).
    '''</summary>
    Friend Class Language

        Private Shared resourceMan As Global.System.Resources.ResourceManager
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("QuateTor.Actions.Print.Language", GetType(Language).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Shared ReadOnly Property PrintPdf_Msg_ErrorLoadingFilePrtCfg() As String
            Get
                Return ResourceManager.GetString("PrintPdf_Msg_ErrorLoadingFilePrtCfg", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PrintPdf_Msg_ErrorRunPrint() As String
            Get
                Return ResourceManager.GetString("PrintPdf_Msg_ErrorRunPrint", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PrintPdf_Msg_FilePdfMustBeSubmitted() As String
            Get
                Return ResourceManager.GetString("PrintPdf_Msg_FilePdfMustBeSubmitted", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PrintPdf_Msg_FilePdfNotExists() As String
            Get
                Return ResourceManager.GetString("PrintPdf_Msg_FilePdfNotExists", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PrintPdf_Msg_FilePrtCfgMustBeSubmitted() As String
            Get
                Return ResourceManager.GetString("PrintPdf_Msg_FilePrtCfgMustBeSubmitted", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PrintPdf_Msg_FilePrtCfgNotExists() As String
            Get
                Return ResourceManager.GetString("PrintPdf_Msg_FilePrtCfgNotExists", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
