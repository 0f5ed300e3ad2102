' The admin tool's user settings (My.Settings): the watcher configuration file, language, second trial key.
Imports System.Configuration

Namespace My

    ''' <summary>
    ''' Each property reads and writes the base class's indexer by a string key, which must match
    ''' the property name exactly.
    ''' </summary>
    Friend NotInheritable Class MySettings
        Inherits ApplicationSettingsBase

        ''' <summary>
        ''' One shared instance; Synchronized wraps it so threads can use it at the same time.
        ''' </summary>
        Public Shared ReadOnly Property [Default] As MySettings = CType(Synchronized(New MySettings()), MySettings)

        ''' <summary>
        ''' User-scoped: each user keeps a value, written when Save is called. The default is kept
        ''' as written, with the %ProgramData% token in it; nothing here expands it.
        ''' </summary>
        <UserScopedSetting(), DefaultSettingValue("%ProgramData%\SOLROTIA Software\DirectoryWatcher\DirectoryWatcher.xml")>
        Public Property ConfigPath As String
            Get
                Return CType(Me("ConfigPath"), String)
            End Get
            Set(value As String)
                Me("ConfigPath") = value
            End Set
        End Property

        ''' <summary>
        ''' Empty until a value is stored for the user.
        ''' </summary>
        <UserScopedSetting(), DefaultSettingValue("")>
        Public Property Dev As String
            Get
                Return CType(Me("Dev"), String)
            End Get
            Set(value As String)
                Me("Dev") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("")>
        Public Property Language As String
            Get
                Return CType(Me("Language"), String)
            End Get
            Set(value As String)
                Me("Language") = value
            End Set
        End Property

        ''' <summary>
        ''' Starts as True for a user with no stored value.
        ''' </summary>
        <UserScopedSetting(), DefaultSettingValue("True")>
        Public Property UpdateRequired As Boolean
            Get
                Return CType(Me("UpdateRequired"), Boolean)
            End Get
            Set(value As Boolean)
                Me("UpdateRequired") = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' HideModuleName lets My.Settings reach the Settings property without naming this module.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings As MySettings
            Get
                Return MySettings.Default
            End Get
        End Property
    End Module

End Namespace
