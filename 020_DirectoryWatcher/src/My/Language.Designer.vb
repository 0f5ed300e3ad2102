' The watcher library's texts (My.Resources.Language), resource QuateTor.DirectoryWatcher.Lib.Language.
Namespace My.Resources

    ''' <summary>The program's texts, from Language.resx.</summary>
    Friend Module Language

        Private _resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager As Global.System.Resources.ResourceManager
            Get
                If _resourceMan Is Nothing Then _resourceMan = New Global.System.Resources.ResourceManager("QuateTor.DirectoryWatcher.Lib.Language", GetType(Language).Assembly)
                Return _resourceMan
            End Get
        End Property

        Friend Property Culture As Global.System.Globalization.CultureInfo

        ''' <summary>SOLROTIA DirectoryWatcher</summary>
        Friend ReadOnly Property Global_Title As String
            Get
                Return ResourceManager.GetString("Global_Title", Culture)
            End Get
        End Property

        ''' <summary>Die Konfiguration konnte nicht gespeichert werden.</summary>
        Friend ReadOnly Property Msg_ErrorCreateXml As String
            Get
                Return ResourceManager.GetString("Msg_ErrorCreateXml", Culture)
            End Get
        End Property

        ''' <summary>Die Konfiguration konnte nicht geladen werden.</summary>
        Friend ReadOnly Property Msg_ErrorLoadXml As String
            Get
                Return ResourceManager.GetString("Msg_ErrorLoadXml", Culture)
            End Get
        End Property

        ''' <summary>Fehler beim Laden der Einstellungen.</summary>
        Friend ReadOnly Property Msg_ErrorLoadingSettings As String
            Get
                Return ResourceManager.GetString("Msg_ErrorLoadingSettings", Culture)
            End Get
        End Property

    End Module

End Namespace
