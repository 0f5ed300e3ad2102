' Keeps program-wide key/value settings in an appSettings file under the common application data
' folder, opened once by the shared constructor. When that file has no keys, it seeds an empty
' License entry, writes the file and grants authenticated users read access. License and Auth go
' through GetValue and SetValue, which change only the in-memory configuration; Save writes it to
' disk. If opening fails, Config stays Nothing: reads return the default, and writes and Save do
' nothing.
Imports System.Configuration
Imports System.IO
Imports System.Security.Principal
Imports System.Security.AccessControl

Public Class WatcherServiceSettings

    Private Shared ReadOnly Config As System.Configuration.Configuration = Nothing
    Private Const CConfigFileName As String = "DirectoryWatcher.config"

    Shared Sub New()
        Try
            Dim configFile = New ExeConfigurationFileMap()
            Dim exePath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SOLROTIA Software", "DirectoryWatcher", CConfigFileName)
            ' Because exePath is already absolute, Path.Combine returns it unchanged, so the
            ' application base directory plays no part.
            configFile.ExeConfigFilename = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, exePath)
            Config = ConfigurationManager.OpenMappedExeConfiguration(configFile, ConfigurationUserLevel.None)
            Dim settings = Config.AppSettings.Settings
            If settings.Count = 0 Then
                settings.Add("License", "")
                Config.Save()
                SetFileAccess(exePath)
            End If
            settings = Nothing
        Catch ex As Exception
            MsgBox(My.Resources.Language.Msg_ErrorLoadingSettings & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
        End Try
    End Sub

    Private Shared Sub SetFileAccess(file As String)
        Dim fi = New FileInfo(file)
        Dim fs As FileSecurity
        Try
            fs = fi.GetAccessControl()
        Catch ex As PlatformNotSupportedException
            ' No file ACLs here (Mono): the file keeps the rights it was created with.
            Return
        End Try
        ' Adds an allow-read rule for the authenticated-users SID alongside the file's existing
        ' access rules.
        Dim authenticatedUsers = New SecurityIdentifier(WellKnownSidType.AuthenticatedUserSid, Nothing)
        fs.AddAccessRule(New FileSystemAccessRule(authenticatedUsers, FileSystemRights.Read, AccessControlType.Allow))
        fi.SetAccessControl(fs)
    End Sub

    Public Shared Property License As String
        Get
            Return GetValue("License")
        End Get
        Set(ByVal value As String)
            SetValue("License", value)
        End Set
    End Property

    Public Shared Property Auth As String
        Get
            Return GetValue("Auth")
        End Get
        Set(ByVal value As String)
            SetValue("Auth", value)
        End Set
    End Property

    Private Shared Function GetValue(key As String, Optional [default] As String = "") As String
        If Config IsNot Nothing Then
            Dim settings = Config.AppSettings.Settings
            ' The key is looked up case-insensitively; a missing key yields the default, e.g. Auth
            ' returns an empty string until it has been set.
            If settings.AllKeys.Contains(key, StringComparer.InvariantCultureIgnoreCase) Then
                Return settings(key).Value
            End If
            settings = Nothing
        End If
        Return [default]
    End Function

    Private Shared Sub SetValue(key As String, value As String)
        If Config IsNot Nothing Then
            Dim settings = Config.AppSettings.Settings
            If settings.AllKeys.Contains(key, StringComparer.InvariantCultureIgnoreCase) Then
                settings(key).Value = value
            Else
                settings.Add(key, value)
            End If
            settings = Nothing
        End If
    End Sub

    Public Shared Sub Save()
        If Config IsNot Nothing Then Config.Save()
    End Sub

End Class
