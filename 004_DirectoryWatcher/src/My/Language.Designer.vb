' The admin tool's texts (My.Resources.Language), resource DirectoryWatcher.Language.
Namespace My.Resources

    ''' <summary>The program's texts, from Language.resx.</summary>
    Friend Module Language

        Private _resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager As Global.System.Resources.ResourceManager
            Get
                If _resourceMan Is Nothing Then _resourceMan = New Global.System.Resources.ResourceManager("DirectoryWatcher.Language", GetType(Language).Assembly)
                Return _resourceMan
            End Get
        End Property

        Friend Property Culture As Global.System.Globalization.CultureInfo

        ''' <summary>Die Konfiguration wurde geändert. Sollen die Änderungen gespeichert werden?</summary>
        Friend ReadOnly Property AdminForm_SaveWatcherServiceConfiguration_Save As String
            Get
                Return ResourceManager.GetString("AdminForm_SaveWatcherServiceConfiguration_Save", Culture)
            End Get
        End Property

        ''' <summary>DirectoryWatcher Admin [{0}]</summary>
        Friend ReadOnly Property AdminForm_Title As String
            Get
                Return ResourceManager.GetString("AdminForm_Title", Culture)
            End Get
        End Property

        ''' <summary>SOLROTIA DirectoryWatcher</summary>
        Friend ReadOnly Property Global_Title As String
            Get
                Return ResourceManager.GetString("Global_Title", Culture)
            End Get
        End Property

        ''' <summary>Soll der Dienst gelöscht werden?</summary>
        Friend ReadOnly Property Msg_DeleteWatcherService As String
            Get
                Return ResourceManager.GetString("Msg_DeleteWatcherService", Culture)
            End Get
        End Property

        ''' <summary>Fehler beim Laden der Konfiguration: {0}</summary>
        Friend ReadOnly Property Msg_ErrorLoadWatcherServiceConfiguration As String
            Get
                Return ResourceManager.GetString("Msg_ErrorLoadWatcherServiceConfiguration", Culture)
            End Get
        End Property

        ''' <summary>Fehler beim Speichern der Konfiguration: {0}</summary>
        Friend ReadOnly Property Msg_ErrorSaveWatcherServiceConfiguration As String
            Get
                Return ResourceManager.GetString("Msg_ErrorSaveWatcherServiceConfiguration", Culture)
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

        ''' <summary>Neuer Dienst</summary>
        Friend ReadOnly Property NewWatcherService As String
            Get
                Return ResourceManager.GetString("NewWatcherService", Culture)
            End Get
        End Property

    End Module

End Namespace
