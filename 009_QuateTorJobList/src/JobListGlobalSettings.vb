' Reads and writes connection and program settings as appSettings entries in a config file named
' by CGlobalConfigFileName inside the given folder. The constructor opens that file and, if it has
' no entries yet, fills it with LocalDb defaults, saves it and passes its path to
' JobListSettings.SetFileAccess. Each property goes through GetValue and SetValue, which only
' change the in-memory collection, so nothing reaches disk until Save. Save also drops the cached
' DataSourceJobList, so the next Datasource call builds a fresh one. Initialize checks the data
' source, then the database, then the job list table.
Imports System.ComponentModel
Imports System.Configuration

Public NotInheritable Class JobListGlobalSettings

#Region "Private Member"
    Private ReadOnly _config As Configuration = Nothing
#End Region

#Region "Constructors"
    Friend Sub New(pathToConfig As String)
        Dim fileMap As ExeConfigurationFileMap = New ExeConfigurationFileMap
        Dim _cfg As String = IO.Path.Combine(pathToConfig, CGlobalConfigFileName)
        fileMap.ExeConfigFilename = _cfg
        ' ConfigurationUserLevel.None opens the file at the mapped path. A file with no
        ' appSettings entries gives Count 0 below.
        _config = System.Configuration.ConfigurationManager.OpenMappedExeConfiguration(fileMap, ConfigurationUserLevel.None)
        Dim settings As KeyValueConfigurationCollection = _config.AppSettings.Settings
        ' Defaults are written only when the section is completely empty. A file that holds some
        ' keys gets none added here: reading a missing key returns "" and setting it adds it.
        If settings.Count = 0 Then
            settings.Add("Server", SOLROTIA.FrameWork.Common.SOLROTIATools.Standard.LocalDb.Server)
            settings.Add("Database", SOLROTIA.FrameWork.Common.SOLROTIATools.Standard.LocalDb.Database)
            settings.Add("WindowsAuthentication", IIf(SOLROTIA.FrameWork.Common.SOLROTIATools.Standard.LocalDb.IntegradedSecurity, "True", "False"))
            settings.Add("User", SOLROTIA.FrameWork.Common.SOLROTIATools.Standard.LocalDb.User)
            settings.Add("Password", SOLROTIA.FrameWork.Common.SOLROTIATools.Standard.LocalDb.Password)
            settings.Add("License", "")
            settings.Add("PathToProgram", "")

            _config.Save()
            ' Runs only after the first save, when the seeded file is known to exist.
            JobListSettings.SetFileAccess(_cfg)
        End If
        settings = Nothing
    End Sub
#End Region

#Region "Properties"
    Public Property Server As String
        Get
            Return GetValue("Server")
        End Get
        Set(value As String)
            SetValue("Server", value)
        End Set
    End Property

    Public Property Database As String
        Get
            Return GetValue("Database")
        End Get
        Set(value As String)
            SetValue("Database", value)
        End Set
    End Property

    Public Property User As String
        Get
            Return GetValue("User")
        End Get
        Set(value As String)
            SetValue("User", value)
        End Set
    End Property

    Public Property Password As String
        Get
            ' The stored value passes through Crypto.Decrypt on read, and the setter stores it
            ' through Crypto.Encrypt, so the file never holds the plain text set here.
            Return Crypto.Decrypt(GetValue("Password"), "<encryption-key>")
        End Get
        Set(value As String)
            SetValue("Password", Crypto.Encrypt(value, "<encryption-key>"))
        End Set
    End Property

    Public Property WindowsAuthentication As Boolean
        Get
            ' Any value other than "True" in any letter case reads as False, including the ""
            ' returned for a missing key.
            Return GetValue("WindowsAuthentication").Equals("True", StringComparison.OrdinalIgnoreCase)
        End Get
        Set(value As Boolean)
            SetValue("WindowsAuthentication", IIf(value, "True", "False"))
        End Set
    End Property

    Public Property PathToProgram As String
        Get
            Return GetValue("PathToProgram")
        End Get
        Set(value As String)
            SetValue("PathToProgram", value)
        End Set
    End Property

    Public Property License As String
        Get
            Return GetValue("License")
        End Get
        Set(value As String)
            SetValue("License", value)
        End Set
    End Property
#End Region

#Region "private Methods"
    ''' <summary>
    ''' Finds the key case-insensitively, so "server" matches a stored "Server". Returns
    ''' defaultvalue when no configuration is open or the key is absent; for example,
    ''' GetValue("License") on a file without that key returns "".
    ''' </summary>
    Private Function GetValue(key As String, Optional defaultvalue As String = "") As String
        If Not _config Is Nothing Then
            Dim settings As KeyValueConfigurationCollection = _config.AppSettings.Settings
            If settings.AllKeys.Contains(key, StringComparer.InvariantCultureIgnoreCase) Then Return settings(key).Value
            settings = Nothing
        End If

        Return defaultvalue
    End Function

    ''' <summary>
    ''' Overwrites an existing key or adds a new one. The change stays in memory until Save is
    ''' called.
    ''' </summary>
    Private Sub SetValue(key As String, value As String)
        If Not _config Is Nothing Then
            Dim settings As KeyValueConfigurationCollection = _config.AppSettings.Settings
            If settings.AllKeys.Contains(key, StringComparer.InvariantCultureIgnoreCase) Then
                settings(key).Value = value
            Else
                settings.Add(key, value)
            End If
            settings = Nothing
        End If
    End Sub
#End Region

#Region "public Methods"
    Public Sub Save()
        If Not _config Is Nothing Then
            _config.Save()
            ' Clearing the cache makes the next Datasource call build a new object after the
            ' settings have been written.
            _datasource = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Creates the data source on first use and returns the same instance until Save clears it.
    ''' </summary>
    Public Function Datasource() As DataSourceJobList
        If _datasource Is Nothing Then
            _datasource = New DataSourceJobList
        End If
        Return _datasource
    End Function

    ''' <summary>
    ''' The checks run in order and return the status of the first one that fails. The job list
    ''' table is checked only after the database check succeeds.
    ''' </summary>
    Public Function Initialize() As JobListSettings.InitializeEnum
        If Datasource() Is Nothing Then Return JobListSettings.InitializeEnum.DatasourceError
        If Not Datasource.DbCheckOrCreate(DataSourceJobList.DbCheck.CheckWithMessage) Then Return JobListSettings.InitializeEnum.DatasourceLoginError

        If Not JobList.Initialize() Then Return JobListSettings.InitializeEnum.JobListTableError

        Return JobListSettings.InitializeEnum.Ok
    End Function
#End Region

#Region "internal Member"
    Public Const CGlobalConfigFileName As String = "JobListGlobal.config"
    ''' <summary>
    ''' Shared by Datasource, Save and Initialize.
    ''' </summary>
    Private _datasource As DataSourceJobList = Nothing
#End Region

End Class
