Namespace My.Resources

    ''' <summary>Strings of this assembly, read from QuateTor.Actions.DraftSight.Language.</summary>
    Friend Class Language

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("QuateTor.Actions.DraftSight.Language", GetType(Language).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property DraftSight_ExportDSDocToPDF_Msg_ErrorOccuredDuringExport() As String
            Get
                Return ResourceManager.GetString("DraftSight_ExportDSDocToPDF_Msg_ErrorOccuredDuringExport", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property DraftSight_ExportDSDocToPDF_Msg_NoSheetToExport() As String
            Get
                Return ResourceManager.GetString("DraftSight_ExportDSDocToPDF_Msg_NoSheetToExport", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property DraftSight_ExportDSDocToPDF_Msg_NoSheetsDefined() As String
            Get
                Return ResourceManager.GetString("DraftSight_ExportDSDocToPDF_Msg_NoSheetsDefined", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property DraftSight_OpenDSDoc_Msg_DocumentCouldNotBeFound() As String
            Get
                Return ResourceManager.GetString("DraftSight_OpenDSDoc_Msg_DocumentCouldNotBeFound", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property DraftSight_OpenDSDoc_Msg_DocumentCouldNotBeOpened() As String
            Get
                Return ResourceManager.GetString("DraftSight_OpenDSDoc_Msg_DocumentCouldNotBeOpened", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property DraftSight_OpenDS_Msg_CouldntStopDraftSight() As String
            Get
                Return ResourceManager.GetString("DraftSight_OpenDS_Msg_CouldntStopDraftSight", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property DraftSight_OpenDS_Msg_DSProNotAvailable() As String
            Get
                Return ResourceManager.GetString("DraftSight_OpenDS_Msg_DSProNotAvailable", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property DraftSight_OpenDS_Msg_NoDSOnSystem() As String
            Get
                Return ResourceManager.GetString("DraftSight_OpenDS_Msg_NoDSOnSystem", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property DraftSight_OpenDS_Msg_NoOpenDSFound() As String
            Get
                Return ResourceManager.GetString("DraftSight_OpenDS_Msg_NoOpenDSFound", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property DraftSight_SaveDSDoc_Msg_DocumentCouldNotBeSaved() As String
            Get
                Return ResourceManager.GetString("DraftSight_SaveDSDoc_Msg_DocumentCouldNotBeSaved", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_NoDraftSightInVariable() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoDraftSightInVariable", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_NoRunningDraftSightInVariable() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoRunningDraftSightInVariable", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_NoVariableForDraftSight() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoVariableForDraftSight", Culture)
            End Get
        End Property

    End Class

End Namespace
