Namespace My.Resources

    ''' <summary>The strings of the job list library (Language.resx, resource QuateTor.JobList.Language).</summary>
    Friend Class Language

        Private Shared _resourceManager As Global.System.Resources.ResourceManager

        Friend Shared ReadOnly Property ResourceManager As Global.System.Resources.ResourceManager
            Get
                If _resourceManager Is Nothing Then _resourceManager = New Global.System.Resources.ResourceManager("QuateTor.JobList.Language", GetType(Language).Assembly)
                Return _resourceManager
            End Get
        End Property

        Friend Shared Property Culture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property Global_Title As String
            Get
                Return ResourceManager.GetString("Global_Title", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_ErrorConnectingDatabase As String
            Get
                Return ResourceManager.GetString("Msg_ErrorConnectingDatabase", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_ErrorCreatingDatabase As String
            Get
                Return ResourceManager.GetString("Msg_ErrorCreatingDatabase", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_ErrorCreatingTables As String
            Get
                Return ResourceManager.GetString("Msg_ErrorCreatingTables", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_ErrorDatabaseNotExists As String
            Get
                Return ResourceManager.GetString("Msg_ErrorDatabaseNotExists", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_ErrorTablesNotExists As String
            Get
                Return ResourceManager.GetString("Msg_ErrorTablesNotExists", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_DatabaseSuccessfullyCreated As String
            Get
                Return ResourceManager.GetString("Msg_DatabaseSuccessfullyCreated", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_ErrorExecutingSqlOnDatabase As String
            Get
                Return ResourceManager.GetString("Msg_ErrorExecutingSqlOnDatabase", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_ErrorCreateXml As String
            Get
                Return ResourceManager.GetString("Msg_ErrorCreateXml", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_ErrorCreateColumnsXml As String
            Get
                Return ResourceManager.GetString("Msg_ErrorCreateColumnsXml", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_ErrorCreateConnectiontypesXml As String
            Get
                Return ResourceManager.GetString("Msg_ErrorCreateConnectiontypesXml", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_ErrorCreateJobXml As String
            Get
                Return ResourceManager.GetString("Msg_ErrorCreateJobXml", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_ErrorCreatePropertiesToColumnsXml As String
            Get
                Return ResourceManager.GetString("Msg_ErrorCreatePropertiesToColumnsXml", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobLlist_Job_Id As String
            Get
                Return ResourceManager.GetString("JobLlist_Job_Id", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobLlist_Job_State As String
            Get
                Return ResourceManager.GetString("JobLlist_Job_State", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobLlist_Job_RetCode As String
            Get
                Return ResourceManager.GetString("JobLlist_Job_RetCode", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobLlist_Job_Name As String
            Get
                Return ResourceManager.GetString("JobLlist_Job_Name", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobLlist_Job_From_User As String
            Get
                Return ResourceManager.GetString("JobLlist_Job_From_User", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobLlist_Job_Date As String
            Get
                Return ResourceManager.GetString("JobLlist_Job_Date", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobLlist_Job_DateRun As String
            Get
                Return ResourceManager.GetString("JobLlist_Job_DateRun", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobLlist_Job_DateClose As String
            Get
                Return ResourceManager.GetString("JobLlist_Job_DateClose", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobLlist_Job_Priority As String
            Get
                Return ResourceManager.GetString("JobLlist_Job_Priority", Culture)
            End Get
        End Property

    End Class

End Namespace
