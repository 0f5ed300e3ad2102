' Holds the application settings in two stores: a per-user file in local application data and,
' when that file names a settings folder, a shared Settings.config in that folder. LocalSettings
' creates the local store on first access and then the shared store, and the SettingsPath setter
' later swaps or drops the shared store. Most values come from the local store, while Password,
' RunJobsSilent and LicenseMode also consult the shared one. Changes stay in memory until Save
' writes both stores; a read-only shared file is left as it is.
Imports System.Windows
Imports SOLROTIA.FrameWork.Common

Namespace AppSettings
''' <summary>
'''  Einstellungen in der MainConfig und i.d.R. auch auf dem Server
''' </summary>
''' <remarks></remarks>
Friend NotInheritable Class MainSettings
    ''' <summary>
    ''' Per-user store. Config stays Nothing when reading fails, which turns Save into a no-op, and
    ''' the properties keep their defaults.
    ''' </summary>
    Private Class LocalSettingsClass
        Private ReadOnly Config As DPS.FrameWork.Common.Settings

        Public Sub New()
            Try
                Dim localConfig = New Settings(Settings.Destination.LocalAppData, "JobWorks", "Settings")
                localConfig.ReadClassProperties(Me)
                Config = localConfig
            Catch ex As Exception
                ShowSettingsError(ex)
            End Try
        End Sub

        Public Property Language As String = "SOLIDWORKS"

        <Settings.SettingsCrypt()>
        Public Property Program As String = String.Empty

        Public Property TabVisibilties As String = String.Empty

        Public Property License As String = String.Empty

        Public Property Auth As String = String.Empty
        ''' <summary>
        ''' An empty value means no shared store; otherwise it is the folder that holds
        ''' Settings.config, and ActiveSettingsPath hands it to EventJobsSettings.
        ''' </summary>
        Public Property SettingsPath As String = String.Empty

        <Settings.SettingsReadonly()>
        Public Property Silent As Boolean = False

        Public Sub Save()
            ' Like the other Save methods, this one checks Config for Nothing.
            If Config Is Nothing Then Exit Sub
            Config.WriteClassProperties(Me)
        End Sub
    End Class

    ''' <summary>
    ''' Shared store, read from Settings.config in the folder given by SettingsPath.
    ''' </summary>
    Private Class RemoteSettingsClass
        Private ReadOnly Config As DPS.FrameWork.Common.Settings

        Public Sub New(settingsPath As String)
            Try
                Dim path = IO.Path.Combine(settingsPath, "Settings.config")
                Dim remoteConfig = New Settings(path)
                remoteConfig.ReadClassProperties(Me)
                Config = remoteConfig
            Catch ex As Exception
                ShowSettingsError(ex)
            End Try
        End Sub

        <Settings.SettingsCrypt()>
        Public Property Program As String = String.Empty

        Public Property License As String = String.Empty

        <Settings.SettingsReadonly()>
        Public Property Silent As Boolean = False

        Public Sub Save()
            If Config Is Nothing Then Exit Sub
            ' A shared file that exists and carries the ReadOnly attribute is skipped without an
            ' error; a missing file still goes to WriteClassProperties.
            If IO.File.Exists(Config.ConfigFilePath) AndAlso CBool(IO.FileAttributes.ReadOnly And IO.File.GetAttributes(Config.ConfigFilePath)) Then Return

            Config.WriteClassProperties(Me)
        End Sub
    End Class

    Private Shared _remoteSettings As RemoteSettingsClass = Nothing
    Private Shared _localSettings As LocalSettingsClass = Nothing
    ''' <summary>
    ''' This is the only place, apart from the SettingsPath setter, that creates the shared store.
    ''' Until this getter has run once, RemoteSettings is Nothing, so a getter that checks
    ''' RemoteSettings before touching LocalSettings falls back to the local value on the very first
    ''' access.
    ''' </summary>
    Private Shared ReadOnly Property LocalSettings As LocalSettingsClass
        Get
            If _localSettings Is Nothing Then
                _localSettings = New LocalSettingsClass()
                If Not String.IsNullOrEmpty(_localSettings.SettingsPath) Then
                    RemoteSettings = New RemoteSettingsClass(_localSettings.SettingsPath)
                End If
            End If
            Return _localSettings
        End Get
    End Property
    Private Shared Property RemoteSettings As RemoteSettingsClass
        Get
            Return _remoteSettings
        End Get
        Set(value As RemoteSettingsClass)
            _remoteSettings = value
        End Set
    End Property


    Public Enum FunctionsModeEnum
        FullFunction
        LimitedFunctions
    End Enum

    Public Enum LicenseModeEnum
        Unregistered = 0
        Test = 1
        Full = 2
    End Enum

    Public Shared ReadOnly Property ApplicationIdTest As String
        Get
            Return "DPS JobWorks 1.0 (Testversion)"
        End Get
    End Property

    Public Shared ReadOnly Property ApplicationIdFull As String
        Get
            Return "DPS JobWorks 1.0"
        End Get
    End Property

    ''' <summary>
    ''' Rechecked on every read, with no caching. The local key is tried with the full id and then
    ''' the test id; when the checker reports an updated serial, it is stored locally and both
    ''' stores are saved. After that, the shared key is tried the same way without saving. If
    ''' nothing matches, the result is Unregistered.
    ''' </summary>
    Public Shared ReadOnly Property LicenseMode As LicenseModeEnum
        Get
            Dim lic As New DPS.FrameWork.Common.License(ApplicationIdFull, DPS.FrameWork.Common.License.GetKey1ForComputer(True), License)
            If lic.CheckLicenseKey Then
                If lic.SnUpdated Then
                    License = lic.Sn
                    Save()
                End If
                Return LicenseModeEnum.Full
            End If

            ' The same License object is reused: only the application id changes, and the local
            ' key stays set.
            lic.ApplicationId = ApplicationIdTest
            If lic.CheckLicenseKey Then
                If lic.SnUpdated Then
                    License = lic.Sn
                    Save()
                End If
                Return LicenseModeEnum.Test
            End If

            If Not String.IsNullOrEmpty(LicenseGlobal) Then
                ' The shared key replaces the local one on the same object before both ids are
                ' tried again.
                lic.Sn = LicenseGlobal

                lic.ApplicationId = ApplicationIdFull
                If lic.CheckLicenseKey Then Return LicenseModeEnum.Full

                lic.ApplicationId = ApplicationIdTest
                If lic.CheckLicenseKey Then Return LicenseModeEnum.Test
            End If

            'keine gültige Lizenz, sprich unregistriert
            Return LicenseModeEnum.Unregistered
        End Get
    End Property

    ''' <summary>
    ''' Ob evtl. keine Pflichtfelder gefüllt sein müssen bzw. nicht alle Tab-Karten
    ''' verfügbar sind
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Property FunctionsMode As FunctionsModeEnum

    Public Shared Property ShowSplashScreen As Boolean

    Public Shared ReadOnly Property LicenseTestJobCount As Integer
        Get
            Return 2
        End Get
    End Property

#Region "LocalSettings"
    ''' <summary>
    ''' True when either store has Silent set, so the shared store can switch silent running on but
    ''' cannot switch it off.
    ''' </summary>
    Public Shared ReadOnly Property RunJobsSilent
        Get
            Dim silentHook As Boolean = LocalSettings.Silent
            If RemoteSettings IsNot Nothing AndAlso RemoteSettings.Silent Then silentHook = True
            Return silentHook
        End Get
    End Property

    ''' <summary>
    ''' Falls back to the common application data folder when no settings folder is configured;
    ''' EventJobsSettings loads from whatever this returns.
    ''' </summary>
    Public Shared ReadOnly Property ActiveSettingsPath As String
        Get
            If String.IsNullOrEmpty(SettingsPath) Then
                Return SettingsPathDefault
            Else
                Return SettingsPath
            End If
        End Get
    End Property

    ''' <summary>
    ''' Computed once, when the type is initialised.
    ''' </summary>
    Private Shared _SettingsPathDefault As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "DPS Software", "JobWorks")
    Public Shared ReadOnly Property SettingsPathDefault As String
        Get
            Return _SettingsPathDefault
        End Get
    End Property

#End Region

#Region "RemoteSettings"

    ''' <summary>
    ''' The stored text looks like "0=True;3=False", which gives {0:True, 3:False}. An empty string
    ''' splits into one part without '=' and gives an empty dictionary. A non-numeric key or
    ''' non-boolean value makes CType throw, and a duplicate key makes ToDictionary throw.
    ''' </summary>
    Friend Shared Property TabVisibilties As IDictionary(Of Integer, Boolean)
        Get
            Dim values = LocalSettings.TabVisibilties.
                Split(";"c).
                Select(Function(pair) pair.Split("="c)).
                Where(Function(pArr) pArr.Count = 2)
            Return values.ToDictionary(Function(pArr) CType(pArr(0), Integer), Function(pArr) CType(pArr(1), Boolean))
        End Get
        Set(value As IDictionary(Of Integer, Boolean))
            ' Boolean.ToString writes "True" or "False", which CType reads back in the getter; the
            ' trailing ';' is removed, so {1:False} becomes "1=False".
            Dim str = value.Keys.Aggregate(String.Empty, Function(current, key) current & key.ToString & "=" & value(key).ToString & ";")
            If str.EndsWith(";") Then
                str = str.Remove(str.Length - 1)
            End If
            LocalSettings.TabVisibilties = str
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes Program in the shared store when it exists, otherwise in the local store; a
    ''' set changes only one of the two.
    ''' </summary>
    Public Shared Property Password
        Get
            If RemoteSettings IsNot Nothing Then Return RemoteSettings.Program
            Return LocalSettings.Program
        End Get
        Set(value)
            If RemoteSettings IsNot Nothing Then
                RemoteSettings.Program = value
                Exit Property
            End If
            LocalSettings.Program = value
        End Set
    End Property

    Public Shared Property Language As String
        Get
            Return LocalSettings.Language
        End Get
        Set(value As String)
            LocalSettings.Language = value
        End Set
    End Property

    Public Shared Property License As String
        Get
            Return LocalSettings.License
        End Get
        Set(value As String)
            LocalSettings.License = value
        End Set
    End Property

    ''' <summary>
    ''' Without a shared store, the getter returns an empty string and the setter does nothing.
    ''' </summary>
    Public Shared Property LicenseGlobal As String
        Get
            If RemoteSettings IsNot Nothing Then Return RemoteSettings.License
            Return String.Empty
        End Get
        Set(value As String)
            If RemoteSettings IsNot Nothing Then RemoteSettings.License = value
        End Set
    End Property

    Public Shared Property Auth As String
        Get
            Return LocalSettings.Auth
        End Get
        Set(value As String)
            LocalSettings.Auth = value
        End Set
    End Property

    Public Shared Property SettingsPath As String
        Get
            Return LocalSettings.SettingsPath
        End Get
        Set(value As String)
            ' A null path is treated as empty. A path equal to the current one, ignoring case,
            ' exits early, so the shared store is not re-read and keeps its unsaved changes. Any
            ' other value replaces the shared store, re-reading it from the new folder or dropping
            ' it. Only Save makes the new path permanent.
            If value Is Nothing Then value = String.Empty
            If value.Equals(LocalSettings.SettingsPath, StringComparison.OrdinalIgnoreCase) Then Exit Property
            If String.IsNullOrEmpty(value) Then
                RemoteSettings = Nothing
            Else
                RemoteSettings = New RemoteSettingsClass(value)
            End If
            LocalSettings.SettingsPath = value
        End Set
    End Property

#End Region

    ''' <summary>The WPF message box in a method of its own, so that the settings load where WPF is missing.</summary>
    Friend Shared Sub ShowSettingsError(ex As Exception)
        ' The localized format string receives the exception message as its only argument.
        MessageBox.Show(String.Format(My.Resources.Language.MainSettings_ErrorSavingSettings, ex.Message), My.Resources.Language.MainSettings_ErrorSavingSettingsCaption, MessageBoxButton.OK, MessageBoxImage.Error)
    End Sub

    ''' <summary>
    ''' Local store first, then the shared store if one is loaded; each skips writing when its own
    ''' Config is Nothing. EventJobsSettings is saved separately.
    ''' </summary>
    Friend Shared Sub Save()
        LocalSettings.Save()
        RemoteSettings?.Save()
    End Sub

End Class
End Namespace
