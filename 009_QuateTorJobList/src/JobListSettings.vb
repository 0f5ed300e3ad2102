Imports System.Configuration
Imports System.IO

''' <summary>
''' The job list's settings on this computer, kept in JobList.config in the user's local application
''' data: where the global configuration (JobListGlobal.config) lies and where the programs are. The
''' global settings and the data source are those of that global configuration.
''' </summary>
Public NotInheritable Class JobListSettings

    ''' <summary>Results of Initialize; each caller's names are aliases of the one they mean.</summary>
    Public Enum InitializeEnum
        Ok = 0
        NoErrorOccured = Ok
        DatasourceError = 1
        ErrorOpenDatabase = DatasourceError
        DatasourceLoginError = 2
        ConnectionError = DatasourceLoginError
        ErrorLoginDatabase = DatasourceLoginError
        ErrorDbAccess = DatasourceLoginError
        JobListTableError = 3
        DatabaseError = JobListTableError
        ErrorConvertDatabase = JobListTableError
        AbortingLicense = 4
        ErrorLicense = AbortingLicense
        LicenseExpired = 5
        MissingConfig = 6
    End Enum

    ''' <summary>The product name the licence is issued for.</summary>
    Public Const ApplicationId As String = "QuateTor.JobList"

    Private Shared _local As Configuration
    Private Shared _globalSettings As JobListGlobalSettings
    Private Shared _globalPath As String

    ''' <summary>Reads JobList.config again and drops the global settings read so far.</summary>
    Public Shared Sub ReloadConfig()
        Dim folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "SOLROTIA Software", "QuateTor.JobList")
        Directory.CreateDirectory(folder)
        _local = ConfigurationManager.OpenMappedExeConfiguration(New ExeConfigurationFileMap With {.ExeConfigFilename = Path.Combine(folder, "JobList.config")}, ConfigurationUserLevel.None)
        _globalSettings = Nothing
    End Sub

    Friend Shared Function GetValue(key As String) As String
        If _local Is Nothing Then ReloadConfig()
        Dim s = _local.AppSettings.Settings(key)
        Return If(s Is Nothing, "", s.Value)
    End Function

    Friend Shared Sub SetValue(key As String, value As String)
        If _local Is Nothing Then ReloadConfig()
        _local.AppSettings.Settings.Remove(key)
        _local.AppSettings.Settings.Add(key, If(value, ""))
    End Sub

    ''' <summary>The folder of JobListGlobal.config.</summary>
    Public Shared Property PathToConfig As String
        Get
            Return GetValue("PathToConfig")
        End Get
        Set(value As String)
            SetValue("PathToConfig", value)
        End Set
    End Property

    ''' <summary>The folder of the job list programs on this computer.</summary>
    Public Shared Property PathToProgram As String
        Get
            Return GetValue("PathToProgram")
        End Get
        Set(value As String)
            SetValue("PathToProgram", value)
        End Set
    End Property

    ''' <summary>The folder of a global configuration made on this computer.</summary>
    Public Shared ReadOnly Property StandardConfigPath As String
        Get
            Return Directory.CreateDirectory(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SOLROTIA Software", "QuateTor.JobList")).FullName
        End Get
    End Property

    ''' <summary>Whether the folder (Nothing: PathToConfig) holds a global configuration.</summary>
    Public Shared Function GlobalConfigExists(folder As String) As Boolean
        If folder Is Nothing Then folder = PathToConfig
        Return Not String.IsNullOrEmpty(folder) AndAlso File.Exists(Path.Combine(folder, JobListGlobalSettings.CGlobalConfigFileName))
    End Function

    ''' <summary>The global configuration in PathToConfig; a folder without one gets it with the defaults.</summary>
    Public Shared ReadOnly Property GlobalSettings As JobListGlobalSettings
        Get
            If _globalSettings Is Nothing OrElse _globalPath <> PathToConfig Then
                _globalPath = PathToConfig
                _globalSettings = New JobListGlobalSettings(_globalPath)
            End If
            Return _globalSettings
        End Get
    End Property

    Public Shared ReadOnly Property Datasource As DataSourceJobList
        Get
            Return GlobalSettings.Datasource()
        End Get
    End Property

    ''' <summary>Checks the database and reads the jobs and settings of the global configuration.</summary>
    Public Shared Function Initialize() As InitializeEnum
        If Not GlobalConfigExists(Nothing) Then Return InitializeEnum.MissingConfig
        Return GlobalSettings.Initialize()
    End Function

    ''' <summary>Writes JobList.config; the program folder also goes into the global configuration, where the vault add-in reads it.</summary>
    Public Shared Sub Save()
        If _local Is Nothing Then ReloadConfig()
        _local.Save()
        If GlobalConfigExists(Nothing) AndAlso GlobalSettings.PathToProgram <> PathToProgram Then
            GlobalSettings.PathToProgram = PathToProgram
            GlobalSettings.Save()
        End If
    End Sub

    ''' <summary>Lets every user of the computer change the file, where the file system allows it.</summary>
    Public Shared Sub SetFileAccess(file As String)
        Try
            Dim rules = IO.File.GetAccessControl(file)
            rules.AddAccessRule(New Security.AccessControl.FileSystemAccessRule(New Security.Principal.SecurityIdentifier(Security.Principal.WellKnownSidType.WorldSid, Nothing),
                                   Security.AccessControl.FileSystemRights.Modify, Security.AccessControl.AccessControlType.Allow))
            IO.File.SetAccessControl(file, rules)
        Catch ex As Exception When TypeOf ex Is PlatformNotSupportedException OrElse TypeOf ex Is NotImplementedException OrElse TypeOf ex Is UnauthorizedAccessException
        End Try
    End Sub

End Class
