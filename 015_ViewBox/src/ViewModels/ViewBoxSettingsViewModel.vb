' View model for the settings dialog: a language choice plus database connection fields. The
' connection fields read and write straight through to one DataSourceViewBox instance. Any
' PropertyChanged raised by that data source marks the connection as changed. The save command
' checks the database only in that case, then persists the data source, the application settings
' and the user settings. It offers a restart when the language or the connection changed, and
' finally closes the options window.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Input
Imports SOLROTIA.FrameWork.MVVM.ViewModelBase
Imports ViewBox.Commands
Imports ViewBox.DatasourceViewBox

Namespace ViewModels
Public Class ViewBoxSettingsViewModel
    Inherits ViewModel

#Region "Constructors"

    Public Sub New()
        MyBase.New()
        ' The empty entry stands for following the Windows language; the other two are culture
        ' names.
        _languageItems = New List(Of LanguageItem) From {
            New LanguageItem(""),
            New LanguageItem("de-DE"),
            New LanguageItem("en-US")
        }
        _datasource = New DataSourceViewBox()
        ' Single needs exactly one match, so the stored user language must be "", "de-DE" or
        ' "en-US" in any casing.
        SelectedLanguage = LanguageItems.Single(Function(l) l.Language.Equals(ViewBoxUserSettings.Language, StringComparison.InvariantCultureIgnoreCase))
    End Sub

#End Region

#Region "Members"

    ''' <summary>
    ''' WithEvents lets the Handles clause below pick up the data source's PropertyChanged events.
    ''' </summary>
    Private WithEvents _datasource As DataSourceViewBox
    Private _dialogResult As Boolean?
    Private _saveSettingsCommand As System.Windows.Input.ICommand
    Private _checkDatabaseCommand As System.Windows.Input.ICommand
    Private _languageItems As List(Of LanguageItem)
    Private _selectedLanguage As LanguageItem
    ''' <summary>
    ''' Set on the first data source change; never cleared here, so it stays True for the rest of
    ''' this view model's life.
    ''' </summary>
    Private _datasourceChanged As Boolean = False

#End Region

#Region "Properties"

    Public Property DialogResult() As Boolean?
        Get
            Return _dialogResult
        End Get
        Set(ByVal value As Boolean?)
            _dialogResult = value
            OnPropertyChanged("DialogResult")
        End Set
    End Property

    Public Property LanguageItems As List(Of LanguageItem)
        Get
            Return _languageItems
        End Get
        Set(ByVal value As List(Of LanguageItem))
            _languageItems = value
            OnPropertyChanged("LanguageItems")
        End Set
    End Property

    Public Property SelectedLanguage As LanguageItem
        Get
            ' With no selection yet, falls back to the first entry, the Windows-language default.
            If _selectedLanguage Is Nothing Then
                _selectedLanguage = _languageItems(0)
            End If
            Return _selectedLanguage
        End Get
        Set(ByVal value As LanguageItem)
            _selectedLanguage = value
            OnPropertyChanged("SelectedLanguage")
        End Set
    End Property

    Public Property UserName As String
        Get
            Return _datasource.User
        End Get
        Set(value As String)
            ' Write-through: the value lives only in _datasource. Whether _datasourceChanged gets
            ' set depends on the data source raising its own PropertyChanged.
            _datasource.User = value
            OnPropertyChanged("UserName")
        End Set
    End Property

    Public Property Password As String
        Get
            Return _datasource.Password
        End Get
        Set(value As String)
            _datasource.Password = value
            OnPropertyChanged("Password")
        End Set
    End Property

    Public Property WindowsAuthentification As Boolean
        Get
            Return _datasource.WindowsAuthentication
        End Get
        Set(value As Boolean)
            _datasource.WindowsAuthentication = value
            OnPropertyChanged("WindowsAuthentification")
        End Set
    End Property

    Public Property Database As String
        Get
            Return _datasource.Database
        End Get
        Set(value As String)
            _datasource.Database = value
            OnPropertyChanged("Database")
        End Set
    End Property

    Public Property Server As String
        Get
            Return _datasource.Server
        End Get
        Set(value As String)
            _datasource.Server = value
            OnPropertyChanged("Server")
        End Set
    End Property

    Public ReadOnly Property SaveSettingCommand() As ICommand
        Get
            If _saveSettingsCommand Is Nothing Then
                ' Created on first access and reused, so bindings always see the same command
                ' instance.
                _saveSettingsCommand = New RelayCommand(AddressOf ExecuteSaveSettingsCommand)
            End If
            Return _saveSettingsCommand
        End Get
    End Property

    Public ReadOnly Property CheckDatabaseCommand() As ICommand
        Get
            If _checkDatabaseCommand Is Nothing Then
                ' A separate command object; it does not go through CheckDb on this view model.
                _checkDatabaseCommand = New Commands.CheckDatabaseCommand()
            End If
            Return _checkDatabaseCommand
        End Get
    End Property

#End Region

#Region "Methods"

    Private Sub ExecuteSaveSettingsCommand()
        If _datasourceChanged Then
            ' A failed database check returns before anything is saved and leaves the dialog open.
            If Not CheckDb() Then
                Return
            End If
            _datasource.Save()
        End If
        ViewBoxSettings.Save()
        ' The comparison must happen before the next line overwrites the stored language. Example:
        ' stored "de-DE", selected "en-US" gives restart True.
        Dim restart As Boolean = (ViewBoxUserSettings.Language <> SelectedLanguage.Language) Or _datasourceChanged
        ViewBoxUserSettings.Language = SelectedLanguage.Language
        ViewBoxUserSettings.Save()
        If restart Then
            If MessageBox.Show(My.Resources.Language.Msg_Restart, My.Resources.Language.Global_Title,
                               MessageBoxButton.OKCancel, MessageBoxImage.Information) = MessageBoxResult.OK Then
                ' Starts a new instance of this executable, then shuts the current one down. On
                ' Cancel the settings stay saved and the dialog just closes.
                Process.Start(System.Windows.Application.ResourceAssembly.Location)
                Application.Current.Shutdown()
            End If
        End If
        DialogResult = True
        ' Closes the main window's first owned window if there is one; otherwise it searches all
        ' windows for an OptionsWindow and closes each one found.
        If Application.Current.MainWindow.OwnedWindows.Count > 0 Then
            Application.Current.MainWindow.OwnedWindows.Item(0).Close()
            Return
        End If
        For Each w In Application.Current.Windows
            If TypeOf (w) Is OptionsWindow Then
                w.close
            End If
        Next
    End Sub

    Public Function CheckDb() As Boolean
        ' Uses Check mode only, so it reports whether the database is reachable without asking for
        ' it to be created.
        Return _datasource.DbCheckOrCreate(DataSourceViewBox.DbCheck.Check)
    End Function

    Private Sub _datasource_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _datasource.PropertyChanged
        _datasourceChanged = True
    End Sub

#End Region

End Class

''' <summary>
''' Display entry for the language list. ToString returns Text, so a plain list shows it without a
''' template.
''' </summary>
Public Class LanguageItem
    Public Sub New(ByVal language As String)
        If language IsNot Nothing AndAlso language.Length > 0 Then
            ' For a culture name, shows the native name, e.g. "de-DE" gives "Deutsch
            ' (Deutschland)". Nothing or "" shows the localized "same as Windows" text.
            Text = Globalization.CultureInfo.GetCultureInfo(language).NativeName
        Else
            Text = My.Resources.Language.LanguageItems_SameAsMicrosoftWindows
        End If
        Me.Language = language
    End Sub

    Public Overrides Function ToString() As String
        Return Text
    End Function

    Public Property Text As String

    Public Property Language As String
End Class
End Namespace
