Namespace My.Resources

    ''' <summary>
    ''' The task id texts under the names the actions use; the resources hold them under the
    ''' older DPS names.
    ''' </summary>
    Partial Friend Class Language

        ''' <summary>
        ''' Each alias returns the DPS-named resource text as it is, so editing that text in the
        ''' resources changes both names at once.
        ''' </summary>
        Friend Shared ReadOnly Property Global_Msg_NoSolrotiaTaskId() As String
            Get
                Return Global_Msg_NoDpsTaskId
            End Get
        End Property

        Friend Shared ReadOnly Property Global_Msg_NoSolrotiaTaskId_AND_NO_DPSGUID() As String
            Get
                Return Global_Msg_NoDpsTaskId_AND_NO_DPSGUID
            End Get
        End Property

        ''' <summary>
        ''' The misspelt "Taks" stays as it is in both names, because the alias has to match the
        ''' resource property it forwards to.
        ''' </summary>
        Friend Shared ReadOnly Property EPDM_XML_EXPORT_SOLROTIATaksID_DIDNT_EXIST() As String
            Get
                Return EPDM_XML_EXPORT_DPSTaksID_DIDNT_EXIST
            End Get
        End Property

        Friend Shared ReadOnly Property EPDM_XML_EXPORT_SOLROTIATaksID_WITH_DPSGUID_DIDNT_EXIST() As String
            Get
                Return EPDM_XML_EXPORT_DPSTaksID_WITH_DPSGUID_DIDNT_EXIST
            End Get
        End Property

        ''' <summary>
        ''' Like the aliases above, this adds no text of its own and reads the resource each time it
        ''' is called.
        ''' </summary>
        Friend Shared ReadOnly Property EPDM_XML_IMPORT_SOLROTIATaksID_ALLREADY_USED() As String
            Get
                Return EPDM_XML_IMPORT_DPSTaksID_ALLREADY_USED
            End Get
        End Property

    End Class

End Namespace
