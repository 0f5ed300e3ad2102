' The job server's texts (My.Resources.Language), resource QuateTor.Language.
Namespace My.Resources

    ''' <summary>The program's texts, from Language.resx.</summary>
    Friend Module Language

        Private _resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager As Global.System.Resources.ResourceManager
            Get
                If _resourceMan Is Nothing Then _resourceMan = New Global.System.Resources.ResourceManager("QuateTor.Language", GetType(Language).Assembly)
                Return _resourceMan
            End Get
        End Property

        Friend Property Culture As Global.System.Globalization.CultureInfo

        ''' <summary>Der Konfigurationswert TIMERINTERVALL konnte nicht gelesen werden.</summary>
        Friend ReadOnly Property Error_ConfigValueTimerintervall As String
            Get
                Return ResourceManager.GetString("Error_ConfigValueTimerintervall", Culture)
            End Get
        End Property

        ''' <summary>Fehler</summary>
        Friend ReadOnly Property Error_Error As String
            Get
                Return ResourceManager.GetString("Error_Error", Culture)
            End Get
        End Property

        ''' <summary>Fehler beim Ausführen des Jobs '{0}'.</summary>
        Friend ReadOnly Property Error_ExecuteJob As String
            Get
                Return ResourceManager.GetString("Error_ExecuteJob", Culture)
            End Get
        End Property

        ''' <summary>Der Job '{0}' enthält Aktionen, die nicht geladen werden konnten.</summary>
        Friend ReadOnly Property Error_JobHasNotLoadedActions As String
            Get
                Return ResourceManager.GetString("Error_JobHasNotLoadedActions", Culture)
            End Get
        End Property

        ''' <summary>Der Job '{0}' wurde nicht gefunden.</summary>
        Friend ReadOnly Property Error_JobNotFound As String
            Get
                Return ResourceManager.GetString("Error_JobNotFound", Culture)
            End Get
        End Property

        ''' <summary>Fehler beim Lesen der Datenbankverbindung.</summary>
        Friend ReadOnly Property Error_ReadingConnectionString As String
            Get
                Return ResourceManager.GetString("Error_ReadingConnectionString", Culture)
            End Get
        End Property

        ''' <summary>Der Job '{0}' konnte nicht geladen werden.</summary>
        Friend ReadOnly Property Error_ReadingJob As String
            Get
                Return ResourceManager.GetString("Error_ReadingJob", Culture)
            End Get
        End Property

        ''' <summary>Unbekannter Fehler</summary>
        Friend ReadOnly Property Error_Unknown As String
            Get
                Return ResourceManager.GetString("Error_Unknown", Culture)
            End Get
        End Property

        ''' <summary>Das Arbeitsverzeichnis (WORKDIR) konnte nicht angelegt werden.</summary>
        Friend ReadOnly Property Error_Workdir As String
            Get
                Return ResourceManager.GetString("Error_Workdir", Culture)
            End Get
        End Property

        ''' <summary>SOLROTIA QuateTor Server</summary>
        Friend ReadOnly Property Global_Title As String
            Get
                Return ResourceManager.GetString("Global_Title", Culture)
            End Get
        End Property

        ''' <summary>Löschen</summary>
        Friend ReadOnly Property JobTimerDelete As String
            Get
                Return ResourceManager.GetString("JobTimerDelete", Culture)
            End Get
        End Property

        ''' <summary>Doppelklick auf einen Job legt einen neuen Timer an.</summary>
        Friend ReadOnly Property JobTimer_AddnewJobTimer As String
            Get
                Return ResourceManager.GetString("JobTimer_AddnewJobTimer", Culture)
            End Get
        End Property

        ''' <summary>Zeitplanung</summary>
        Friend ReadOnly Property JobTimer_CheckBoxTimplanner As String
            Get
                Return ResourceManager.GetString("JobTimer_CheckBoxTimplanner", Culture)
            End Get
        End Property

        ''' <summary>Zeitspanne</summary>
        Friend ReadOnly Property JobTimer_CheckboxTimeSlot As String
            Get
                Return ResourceManager.GetString("JobTimer_CheckboxTimeSlot", Culture)
            End Get
        End Property

        ''' <summary>Job-Timer</summary>
        Friend ReadOnly Property JobTimer_JobTimerName As String
            Get
                Return ResourceManager.GetString("JobTimer_JobTimerName", Culture)
            End Get
        End Property

        ''' <summary>Parameter</summary>
        Friend ReadOnly Property JobTimer_LabelParameter As String
            Get
                Return ResourceManager.GetString("JobTimer_LabelParameter", Culture)
            End Get
        End Property

        ''' <summary>Soll der Timer gelöscht werden?</summary>
        Friend ReadOnly Property JobTimer_Löschen As String
            Get
                Return ResourceManager.GetString("JobTimer_Löschen", Culture)
            End Get
        End Property

        ''' <summary>Soll die Zeitspanne gelöscht werden?</summary>
        Friend ReadOnly Property JobTimer_Msg_DeleteTimeSpanQuestion As String
            Get
                Return ResourceManager.GetString("JobTimer_Msg_DeleteTimeSpanQuestion", Culture)
            End Get
        End Property

        ''' <summary>Zeitspanne löschen</summary>
        Friend ReadOnly Property JobTimer_Msg_DeleteTimeSpanTitle As String
            Get
                Return ResourceManager.GetString("JobTimer_Msg_DeleteTimeSpanTitle", Culture)
            End Get
        End Property

        ''' <summary>Neu</summary>
        Friend ReadOnly Property JobTimer_Neu As String
            Get
                Return ResourceManager.GetString("JobTimer_Neu", Culture)
            End Get
        End Property

        ''' <summary>Rechtsklick zum Löschen</summary>
        Friend ReadOnly Property JobTimer_Rechtsklick As String
            Get
                Return ResourceManager.GetString("JobTimer_Rechtsklick", Culture)
            End Get
        End Property

        ''' <summary>Timer löschen</summary>
        Friend ReadOnly Property JobTimer_TitelLöschen As String
            Get
                Return ResourceManager.GetString("JobTimer_TitelLöschen", Culture)
            End Get
        End Property

        ''' <summary>Neue Zeitspanne aus der Auswahl</summary>
        Friend ReadOnly Property JobTimer_btnNewAppointmentToolTip As String
            Get
                Return ResourceManager.GetString("JobTimer_btnNewAppointmentToolTip", Culture)
            End Get
        End Property

        ''' <summary>Täglich</summary>
        Friend ReadOnly Property JobTimer_cbiDaily As String
            Get
                Return ResourceManager.GetString("JobTimer_cbiDaily", Culture)
            End Get
        End Property

        ''' <summary>Stündlich</summary>
        Friend ReadOnly Property JobTimer_cbiHourly As String
            Get
                Return ResourceManager.GetString("JobTimer_cbiHourly", Culture)
            End Get
        End Property

        ''' <summary>Minütlich</summary>
        Friend ReadOnly Property JobTimer_cbiMinutely As String
            Get
                Return ResourceManager.GetString("JobTimer_cbiMinutely", Culture)
            End Get
        End Property

        ''' <summary>Nie</summary>
        Friend ReadOnly Property JobTimer_cbiNever As String
            Get
                Return ResourceManager.GetString("JobTimer_cbiNever", Culture)
            End Get
        End Property

        ''' <summary>Maschine</summary>
        Friend ReadOnly Property JobTimer_labelMaschine As String
            Get
                Return ResourceManager.GetString("JobTimer_labelMaschine", Culture)
            End Get
        End Property

        ''' <summary>Start am</summary>
        Friend ReadOnly Property JobTimer_labelStartam As String
            Get
                Return ResourceManager.GetString("JobTimer_labelStartam", Culture)
            End Get
        End Property

        ''' <summary>Wiederholen alle</summary>
        Friend ReadOnly Property JobTimer_labelWiederholen As String
            Get
                Return ResourceManager.GetString("JobTimer_labelWiederholen", Culture)
            End Get
        End Property

        ''' <summary>Wie Microsoft Windows</summary>
        Friend ReadOnly Property LanguageItems_SameAsMicrosoftWindows As String
            Get
                Return ResourceManager.GetString("LanguageItems_SameAsMicrosoftWindows", Culture)
            End Get
        End Property

        ''' <summary>QuateTor Server wird gestartet</summary>
        Friend ReadOnly Property Log_StartQuateTorServer As String
            Get
                Return ResourceManager.GetString("Log_StartQuateTorServer", Culture)
            End Get
        End Property

        ''' <summary>Die Verbindung zur Datenbank ist in Ordnung.</summary>
        Friend ReadOnly Property Msg_ConnectionOk As String
            Get
                Return ResourceManager.GetString("Msg_ConnectionOk", Culture)
            End Get
        End Property

        ''' <summary>Die Datenbank '{0}' wurde angelegt.</summary>
        Friend ReadOnly Property Msg_DatabaseSuccessfullyCreated As String
            Get
                Return ResourceManager.GetString("Msg_DatabaseSuccessfullyCreated", Culture)
            End Get
        End Property

        ''' <summary>Fehler beim Verbinden mit der Datenbank</summary>
        Friend ReadOnly Property Msg_ErrorConnectingDatabase As String
            Get
                Return ResourceManager.GetString("Msg_ErrorConnectingDatabase", Culture)
            End Get
        End Property

        ''' <summary>Fehler beim Anlegen der Datenbank</summary>
        Friend ReadOnly Property Msg_ErrorCreatingDatabase As String
            Get
                Return ResourceManager.GetString("Msg_ErrorCreatingDatabase", Culture)
            End Get
        End Property

        ''' <summary>Fehler beim Anlegen der Tabellen</summary>
        Friend ReadOnly Property Msg_ErrorCreatingTables As String
            Get
                Return ResourceManager.GetString("Msg_ErrorCreatingTables", Culture)
            End Get
        End Property

        ''' <summary>Die Datenbank '{0}' existiert nicht.</summary>
        Friend ReadOnly Property Msg_ErrorDatabaseNotExists As String
            Get
                Return ResourceManager.GetString("Msg_ErrorDatabaseNotExists", Culture)
            End Get
        End Property

        ''' <summary>Fehler beim Laden der Einstellungen.</summary>
        Friend ReadOnly Property Msg_ErrorLoadingSettings As String
            Get
                Return ResourceManager.GetString("Msg_ErrorLoadingSettings", Culture)
            End Get
        End Property

        ''' <summary>Ein Job läuft gerade, die Optionen können jetzt nicht geändert werden.</summary>
        Friend ReadOnly Property Msg_JobIsRunning_NoOption As String
            Get
                Return ResourceManager.GetString("Msg_JobIsRunning_NoOption", Culture)
            End Get
        End Property

        ''' <summary>Der Pfad zu den Jobs existiert nicht.</summary>
        Friend ReadOnly Property Msg_PathToJobsNotExists As String
            Get
                Return ResourceManager.GetString("Msg_PathToJobsNotExists", Culture)
            End Get
        End Property

        ''' <summary>Bitte starten Sie den QuateTor Server neu, um die Änderungen zu übernehmen.</summary>
        Friend ReadOnly Property Msg_Restart As String
            Get
                Return ResourceManager.GetString("Msg_Restart", Culture)
            End Get
        End Property

        ''' <summary>Der Server läuft als Dienst.</summary>
        Friend ReadOnly Property Msg_ServiveRunning As String
            Get
                Return ResourceManager.GetString("Msg_ServiveRunning", Culture)
            End Get
        End Property

        ''' <summary>Server gestartet</summary>
        Friend ReadOnly Property Msg_Status_Start As String
            Get
                Return ResourceManager.GetString("Msg_Status_Start", Culture)
            End Get
        End Property

        ''' <summary>Server gestoppt</summary>
        Friend ReadOnly Property Msg_Status_Stop As String
            Get
                Return ResourceManager.GetString("Msg_Status_Stop", Culture)
            End Get
        End Property

        ''' <summary>Server wird nach dem laufenden Job gestoppt</summary>
        Friend ReadOnly Property Msg_Status_StopWait As String
            Get
                Return ResourceManager.GetString("Msg_Status_StopWait", Culture)
            End Get
        End Property

        ''' <summary>Testlizenz: noch {0} Tage</summary>
        Friend ReadOnly Property Msg_TestlizenzDescription As String
            Get
                Return ResourceManager.GetString("Msg_TestlizenzDescription", Culture)
            End Get
        End Property

        ''' <summary>Es ist keine Lizenz vorhanden. Soll die Testphase von {0} Tagen gestartet werden?</summary>
        Friend ReadOnly Property Msg_TrialStart As String
            Get
                Return ResourceManager.GetString("Msg_TrialStart", Culture)
            End Get
        End Property

        ''' <summary>Die Datenbank '{0}' existiert bereits.</summary>
        Friend ReadOnly Property OptionsForm_Msg_DatabaseAlreadyExists As String
            Get
                Return ResourceManager.GetString("OptionsForm_Msg_DatabaseAlreadyExists", Culture)
            End Get
        End Property

        ''' <summary>Name der neuen Datenbank</summary>
        Friend ReadOnly Property OptionsForm_Msg_NameOfTheNewDatabase As String
            Get
                Return ResourceManager.GetString("OptionsForm_Msg_NameOfTheNewDatabase", Culture)
            End Get
        End Property

        ''' <summary>Verzeichnis der Jobs</summary>
        Friend ReadOnly Property Options_PathToJobsDialogDescription As String
            Get
                Return ResourceManager.GetString("Options_PathToJobsDialogDescription", Culture)
            End Get
        End Property

        ''' <summary>Optionen</summary>
        Friend ReadOnly Property Options_Title As String
            Get
                Return ResourceManager.GetString("Options_Title", Culture)
            End Get
        End Property

        ''' <summary>Arbeitsverzeichnis</summary>
        Friend ReadOnly Property Options_WorkdirDialogDescription As String
            Get
                Return ResourceManager.GetString("Options_WorkdirDialogDescription", Culture)
            End Get
        End Property

        ''' <summary>&lt;Neue Datenbank&gt;</summary>
        Friend ReadOnly Property Options_cboDbDatabase_NewDatabase As String
            Get
                Return ResourceManager.GetString("Options_cboDbDatabase_NewDatabase", Culture)
            End Get
        End Property

        ''' <summary>Abbrechen</summary>
        Friend ReadOnly Property Options_cmdCancel As String
            Get
                Return ResourceManager.GetString("Options_cmdCancel", Culture)
            End Get
        End Property

        ''' <summary>Bearbeiten</summary>
        Friend ReadOnly Property Options_cmdEditDatabase As String
            Get
                Return ResourceManager.GetString("Options_cmdEditDatabase", Culture)
            End Get
        End Property

        ''' <summary>OK</summary>
        Friend ReadOnly Property Options_cmdOk As String
            Get
                Return ResourceManager.GetString("Options_cmdOk", Culture)
            End Get
        End Property

        ''' <summary>Verbindung testen</summary>
        Friend ReadOnly Property Options_cmdTryConnect As String
            Get
                Return ResourceManager.GetString("Options_cmdTryConnect", Culture)
            End Get
        End Property

        ''' <summary>Name</summary>
        Friend ReadOnly Property Options_dgvVariables_Name As String
            Get
                Return ResourceManager.GetString("Options_dgvVariables_Name", Culture)
            End Get
        End Property

        ''' <summary>Statisch</summary>
        Friend ReadOnly Property Options_dgvVariables_Static As String
            Get
                Return ResourceManager.GetString("Options_dgvVariables_Static", Culture)
            End Get
        End Property

        ''' <summary>Statische Variablen behalten ihren Wert nach dem Job.</summary>
        Friend ReadOnly Property Options_dgvVariables_StaticT As String
            Get
                Return ResourceManager.GetString("Options_dgvVariables_StaticT", Culture)
            End Get
        End Property

        ''' <summary>Wert</summary>
        Friend ReadOnly Property Options_dgvVariables_Value As String
            Get
                Return ResourceManager.GetString("Options_dgvVariables_Value", Culture)
            End Get
        End Property

        ''' <summary>Datenbank</summary>
        Friend ReadOnly Property Options_lblDbDatabase As String
            Get
                Return ResourceManager.GetString("Options_lblDbDatabase", Culture)
            End Get
        End Property

        ''' <summary>Kennwort</summary>
        Friend ReadOnly Property Options_lblDbPassword As String
            Get
                Return ResourceManager.GetString("Options_lblDbPassword", Culture)
            End Get
        End Property

        ''' <summary>Server</summary>
        Friend ReadOnly Property Options_lblDbServer As String
            Get
                Return ResourceManager.GetString("Options_lblDbServer", Culture)
            End Get
        End Property

        ''' <summary>Benutzer</summary>
        Friend ReadOnly Property Options_lblDbUser As String
            Get
                Return ResourceManager.GetString("Options_lblDbUser", Culture)
            End Get
        End Property

        ''' <summary>Debug</summary>
        Friend ReadOnly Property Options_lblDebug As String
            Get
                Return ResourceManager.GetString("Options_lblDebug", Culture)
            End Get
        End Property

        ''' <summary>Job-Verzeichnisse werden nicht gelöscht.</summary>
        Friend ReadOnly Property Options_lblDebugInfo As String
            Get
                Return ResourceManager.GetString("Options_lblDebugInfo", Culture)
            End Get
        End Property

        ''' <summary>Globaler Timeout (s)</summary>
        Friend ReadOnly Property Options_lblGlobalTimeout As String
            Get
                Return ResourceManager.GetString("Options_lblGlobalTimeout", Culture)
            End Get
        End Property

        ''' <summary>Pfad zu den Jobs</summary>
        Friend ReadOnly Property Options_lblJobpath As String
            Get
                Return ResourceManager.GetString("Options_lblJobpath", Culture)
            End Get
        End Property

        ''' <summary>Sprache</summary>
        Friend ReadOnly Property Options_lblLanguage As String
            Get
                Return ResourceManager.GetString("Options_lblLanguage", Culture)
            End Get
        End Property

        ''' <summary>Startzeit</summary>
        Friend ReadOnly Property Options_lblTimeToStart As String
            Get
                Return ResourceManager.GetString("Options_lblTimeToStart", Culture)
            End Get
        End Property

        ''' <summary>Endzeit</summary>
        Friend ReadOnly Property Options_lblTimeToStop As String
            Get
                Return ResourceManager.GetString("Options_lblTimeToStop", Culture)
            End Get
        End Property

        ''' <summary>Abfrageintervall (s)</summary>
        Friend ReadOnly Property Options_lblTimerintervall As String
            Get
                Return ResourceManager.GetString("Options_lblTimerintervall", Culture)
            End Get
        End Property

        ''' <summary>Windows-Authentifizierung</summary>
        Friend ReadOnly Property Options_lblWindowsAuthentication As String
            Get
                Return ResourceManager.GetString("Options_lblWindowsAuthentication", Culture)
            End Get
        End Property

        ''' <summary>Arbeitsverzeichnis</summary>
        Friend ReadOnly Property Options_lblWorkdir As String
            Get
                Return ResourceManager.GetString("Options_lblWorkdir", Culture)
            End Get
        End Property

        ''' <summary>Datenbank</summary>
        Friend ReadOnly Property Options_nodeDatabase As String
            Get
                Return ResourceManager.GetString("Options_nodeDatabase", Culture)
            End Get
        End Property

        ''' <summary>Anmeldung</summary>
        Friend ReadOnly Property Options_nodeDatabaseLogin As String
            Get
                Return ResourceManager.GetString("Options_nodeDatabaseLogin", Culture)
            End Get
        End Property

        ''' <summary>Umgebung</summary>
        Friend ReadOnly Property Options_nodeEnvironment As String
            Get
                Return ResourceManager.GetString("Options_nodeEnvironment", Culture)
            End Get
        End Property

        ''' <summary>Allgemein</summary>
        Friend ReadOnly Property Options_nodeEnvironmentGerneral As String
            Get
                Return ResourceManager.GetString("Options_nodeEnvironmentGerneral", Culture)
            End Get
        End Property

        ''' <summary>Laufzeit</summary>
        Friend ReadOnly Property Options_nodeRuntime As String
            Get
                Return ResourceManager.GetString("Options_nodeRuntime", Culture)
            End Get
        End Property

        ''' <summary>Global</summary>
        Friend ReadOnly Property Options_nodeRuntimeGlobal As String
            Get
                Return ResourceManager.GetString("Options_nodeRuntimeGlobal", Culture)
            End Get
        End Property

        ''' <summary>Lokal</summary>
        Friend ReadOnly Property Options_nodeRuntimeLocal As String
            Get
                Return ResourceManager.GetString("Options_nodeRuntimeLocal", Culture)
            End Get
        End Property

        ''' <summary>Ein Job läuft noch. Soll auf das Ende des Jobs gewartet werden?</summary>
        Friend ReadOnly Property Question_WaitJobEnds As String
            Get
                Return ResourceManager.GetString("Question_WaitJobEnds", Culture)
            End Get
        End Property

        ''' <summary>Job: {0}</summary>
        Friend ReadOnly Property Send_Job As String
            Get
                Return ResourceManager.GetString("Send_Job", Culture)
            End Get
        End Property

        ''' <summary>Jobname: {0}</summary>
        Friend ReadOnly Property Send_JobName As String
            Get
                Return ResourceManager.GetString("Send_JobName", Culture)
            End Get
        End Property

        ''' <summary>Letzte Zeilen des Logs:</summary>
        Friend ReadOnly Property Send_LastLine As String
            Get
                Return ResourceManager.GetString("Send_LastLine", Culture)
            End Get
        End Property

        ''' <summary>Keine E-Mail-Adresse des Administrators (MAIL_ADMINADDRESS) gefunden.</summary>
        Friend ReadOnly Property Send_NoMailAdress As String
            Get
                Return ResourceManager.GetString("Send_NoMailAdress", Culture)
            End Get
        End Property

        ''' <summary>Parameter {0}: {1}</summary>
        Friend ReadOnly Property Send_Parameter As String
            Get
                Return ResourceManager.GetString("Send_Parameter", Culture)
            End Get
        End Property

        ''' <summary>Rückgabewert: {0}</summary>
        Friend ReadOnly Property Send_RetCode As String
            Get
                Return ResourceManager.GetString("Send_RetCode", Culture)
            End Get
        End Property

        ''' <summary>QuateTor Server: Fehler im Job {0}</summary>
        Friend ReadOnly Property Send_Subject As String
            Get
                Return ResourceManager.GetString("Send_Subject", Culture)
            End Get
        End Property

        ''' <summary>{0} bis {1}</summary>
        Friend ReadOnly Property Start_To As String
            Get
                Return ResourceManager.GetString("Start_To", Culture)
            End Get
        End Property

    End Module

End Namespace
