Option Strict On
Option Explicit On


Namespace My.Resources
    
    '''<summary>
    '''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
    '''</summary>
    Partial Friend Class Language
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Abbrechen ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Cmd_Cancel() As String
            Get
                Return ResourceManager.GetString("Cmd_Cancel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die OK ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Cmd_OK() As String
            Get
                Return ResourceManager.GetString("Cmd_OK", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Assembly ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormLicense_colAssembly() As String
            Get
                Return ResourceManager.GetString("FormLicense_colAssembly", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Lizenz ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormLicense_colLicense() As String
            Get
                Return ResourceManager.GetString("FormLicense_colLicense", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Registrieren ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormLicense_colRegisterOnline() As String
            Get
                Return ResourceManager.GetString("FormLicense_colRegisterOnline", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Registrieren ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormLicense_colRegisterOnline_btn() As String
            Get
                Return ResourceManager.GetString("FormLicense_colRegisterOnline_btn", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Typ ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormLicense_colType() As String
            Get
                Return ResourceManager.GetString("FormLicense_colType", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Lizenzänderungen werden erst nach Neustart des Programms wirksam. ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormLicense_Msg_LicenseChanged() As String
            Get
                Return ResourceManager.GetString("FormLicense_Msg_LicenseChanged", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Bitte rufen Sie folgenden Link auf, um Ihren Key zu erwerben: ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormLicense_Msg_LicenseRegisterFailed() As String
            Get
                Return ResourceManager.GetString("FormLicense_Msg_LicenseRegisterFailed", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Lizenzinformationen ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormLicense_Title() As String
            Get
                Return ResourceManager.GetString("FormLicense_Title", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Erstelle neue Datenbank ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormOptionen_cboDbDatabase_NewDatabase() As String
            Get
                Return ResourceManager.GetString("FormOptionen_cboDbDatabase_NewDatabase", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Datenbankverbindung beim Start überprüfen ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormOptionen_chkDbCheckOnStart() As String
            Get
                Return ResourceManager.GetString("FormOptionen_chkDbCheckOnStart", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Jobausführungen protokollieren ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormOptionen_chkJobRunTracking() As String
            Get
                Return ResourceManager.GetString("FormOptionen_chkJobRunTracking", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Immer im Vordergrund ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormOptionen_chkTopMost() As String
            Get
                Return ResourceManager.GetString("FormOptionen_chkTopMost", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Prüfen ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormOptionen_cmdDbCheck() As String
            Get
                Return ResourceManager.GetString("FormOptionen_cmdDbCheck", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Key ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormOptionen_colKey() As String
            Get
                Return ResourceManager.GetString("FormOptionen_colKey", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Static ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormOptionen_colStatic() As String
            Get
                Return ResourceManager.GetString("FormOptionen_colStatic", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Typ ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormOptionen_colStaticT() As String
            Get
                Return ResourceManager.GetString("FormOptionen_colStaticT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Wert ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormOptionen_colValue() As String
            Get
                Return ResourceManager.GetString("FormOptionen_colValue", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Datenbank ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormOptionen_lblDbDatabase() As String
            Get
                Return ResourceManager.GetString("FormOptionen_lblDbDatabase", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Datenbankinformation ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormOptionen_lblDbInfo() As String
            Get
                Return ResourceManager.GetString("FormOptionen_lblDbInfo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Kennwort ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormOptionen_lblDbPassword() As String
            Get
                Return ResourceManager.GetString("FormOptionen_lblDbPassword", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Server ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormOptionen_lblDbServer() As String
            Get
                Return ResourceManager.GetString("FormOptionen_lblDbServer", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Benutzer ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormOptionen_lblDbUser() As String
            Get
                Return ResourceManager.GetString("FormOptionen_lblDbUser", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Globaler Timeout ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormOptionen_lblGlobalTimeout() As String
            Get
                Return ResourceManager.GetString("FormOptionen_lblGlobalTimeout", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Intergrated Security ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormOptionen_lblIntegratedSecurity() As String
            Get
                Return ResourceManager.GetString("FormOptionen_lblIntegratedSecurity", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Sprache ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormOptionen_lblLanguage() As String
            Get
                Return ResourceManager.GetString("FormOptionen_lblLanguage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Umgebungsvariable ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormOptionen_lblVariables() As String
            Get
                Return ResourceManager.GetString("FormOptionen_lblVariables", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Datenbankverbindung ok ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormOptionen_Msg_ConnectionOk() As String
            Get
                Return ResourceManager.GetString("FormOptionen_Msg_ConnectionOk", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Eine Datenbank mit dem angegebenen Namen existiert bereits ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormOptionen_Msg_DatabaseAlreadyExists() As String
            Get
                Return ResourceManager.GetString("FormOptionen_Msg_DatabaseAlreadyExists", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Datenbank erfolgreich angelegt ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormOptionen_Msg_DatabaseSuccessfullyCreated() As String
            Get
                Return ResourceManager.GetString("FormOptionen_Msg_DatabaseSuccessfullyCreated", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Verbindung zur Datenbank fehlgeschlagen ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormOptionen_Msg_ErrorConnectingDatabase() As String
            Get
                Return ResourceManager.GetString("FormOptionen_Msg_ErrorConnectingDatabase", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Anlegen einer Datenbank mit der angegebenen Konfiguration fehlgeschlagen! ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormOptionen_Msg_ErrorCreatingDatabase() As String
            Get
                Return ResourceManager.GetString("FormOptionen_Msg_ErrorCreatingDatabase", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Fehler beim DB-Setup aufgetreten ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormOptionen_Msg_ErrorCreatingTables() As String
            Get
                Return ResourceManager.GetString("FormOptionen_Msg_ErrorCreatingTables", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Die Datenbank wurde nicht angelegt, in der Datenbankverbdinung muss eine Datenbank zugewiesen werden ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormOptionen_Msg_ErrorDatabaseNotExists() As String
            Get
                Return ResourceManager.GetString("FormOptionen_Msg_ErrorDatabaseNotExists", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Name der neuen Datenbank: ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormOptionen_Msg_NameOfTheNewDatabase() As String
            Get
                Return ResourceManager.GetString("FormOptionen_Msg_NameOfTheNewDatabase", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Umgebung ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormOptionen_nodeEnvironment() As String
            Get
                Return ResourceManager.GetString("FormOptionen_nodeEnvironment", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Datenbank ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormOptionen_nodeEnvironmentDatabase() As String
            Get
                Return ResourceManager.GetString("FormOptionen_nodeEnvironmentDatabase", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Allgemein ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormOptionen_nodeEnvironmentGerneral() As String
            Get
                Return ResourceManager.GetString("FormOptionen_nodeEnvironmentGerneral", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Laufzeit ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormOptionen_nodeRuntime() As String
            Get
                Return ResourceManager.GetString("FormOptionen_nodeRuntime", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Lokal ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormOptionen_nodeRuntimeLocal() As String
            Get
                Return ResourceManager.GetString("FormOptionen_nodeRuntimeLocal", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Benutzer ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormOptionen_nodeRuntimeUser() As String
            Get
                Return ResourceManager.GetString("FormOptionen_nodeRuntimeUser", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Optionen ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FormOptionen_Title() As String
            Get
                Return ResourceManager.GetString("FormOptionen_Title", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Das QuateTor-Programm zeigt einen Text, der in einer Schleife ausgegeben wird. Das simuliert einen Auftrag, der erledigt werden kann. Mit Änderung des Textes in der Variablen SYSTEMTEXT kann die Ausgabe angepasst werden. Über das Kommando „ECHO &lt;Text&gt;“ kann ebenfalls ein einzelner Text ausgegeben werden. ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTor_Description() As String
            Get
                Return ResourceManager.GetString("QuateTor_Description", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Unterscheidung von Groß- und Kleinschreibung ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_CasesensitiveT() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_CasesensitiveT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Die Datei ist bereits geladen und für die Bearbeitung geöffnet. ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_Click_AlreadyLoaded() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_Click_AlreadyLoaded", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Laden ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_Click_Load() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_Click_Load", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Kopieren ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_Copy() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_Copy", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Zuletzt geöffnet ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_Copy_RecentFiles() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_Copy_RecentFiles", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Ausschneiden ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_Cut() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_Cut", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Entfernen ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_Delete() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_Delete", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Bearbeiten ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_Edit() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_Edit", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Ausführen ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_Execute() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_Execute", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Beenden ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_Exit() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_Exit", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Systemausgaben ausgeben ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_ExitT() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_ExitT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Datei ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_File() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_File", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Hilfe ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_Help() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_Help", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Hilfe anzeigen ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_HelpShow() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_HelpShow", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Info ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_Info() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_Info", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Lizenzinformationen ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_Licenses() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_Licenses", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Neue Datei erzeugen ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_New() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_New", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Neue Datei erstellen ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_NewT() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_NewT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Laden ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_Open() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_Open", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Datei laden/öffnen ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_OpenT() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_OpenT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Optionen ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_Options() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_Options", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Einfügen ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_Paste() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_Paste", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Aus Datei einfügen ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_PasteFromFile() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_PasteFromFile", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Anhalten ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_Pause() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_Pause", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Ausführung anhalten ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_PauseT() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_PauseT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Aktualisieren ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_Refresh() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_Refresh", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Registrierung ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_Register() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_Register", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Ausführen ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_Run() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_Run", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Ausführung starten ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_RunT() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_RunT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Mit Dateiliste starten ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_RunWithFilelist() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_RunWithFilelist", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die mit einer vorgegebenen Dateiliste ausführen ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_RunWithFilelistT() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_RunWithFilelistT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Mit Verzeichnisauswahl ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_RunWithFolderselect() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_RunWithFolderselect", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die mit Verzeichnisauswahl ausführen ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_RunWithFolderselectT() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_RunWithFolderselectT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Mit manueller Eingabe ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_RunWithManualParameter() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_RunWithManualParameter", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die manuelles Starten mit Eingabeparametern ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_RunWithManualParameterT() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_RunWithManualParameterT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Speichern ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_Save() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_Save", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die unter anderem Namen Speichern... ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_SaveAs() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_SaveAs", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Bearbeitete Datei unter neuem Namen speichern ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_SaveAsT() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_SaveAsT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Bearbeitete Datei speichern ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_SaveT() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_SaveT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Suchen ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_SearchT() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_SearchT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Nach dieser Zeichenfolge wird gesucht: ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_SearchtextT() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_SearchtextT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Einzelschritt ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_SingleStep() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_SingleStep", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Einzelschritt Ausführung an dieser Stelle ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_SingleStepT() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_SingleStepT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Stop ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_Stop() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_Stop", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Ausführung anhalten ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_StopT() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_StopT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Werkzeuge ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_Tools() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_Tools", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Öffnen ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_tsmOpenLogDirectory() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_tsmOpenLogDirectory", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Fenster ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property QuateTorMDI_Menu_Windows() As String
            Get
                Return ResourceManager.GetString("QuateTorMDI_Menu_Windows", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Systembenutzer ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property LanguageItems_SameAsMicrosoftWindows() As String
            Get
                Return ResourceManager.GetString("LanguageItems_SameAsMicrosoftWindows", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Bitte starten Sie QUATETOR neu, um die Änderungen zu übernehmen. ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Options_Restart() As String
            Get
                Return ResourceManager.GetString("Options_Restart", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
