' Holds the settings of one directory-watcher Windows service and drives its registration with the
' service control manager. Property setters store values and raise PropertyChanged, which the
' class handles itself by setting the PropertiesChanged flag. The account and start-mode setters
' also push their change to an installed service. InstallService registers the executable through
' sc and then applies start mode, account and description; StartService installs first if needed
' and reapplies those three before starting. IsInstalled, IsStarted, Status and the StartMode
' getter query the live system on each read, and ServiceStatusChanged tells listeners that this
' live state may have moved.
Imports System.ComponentModel
Imports System.ServiceProcess
Imports System.Threading
Imports System.Management
Imports NLog

Public Class WatcherService
    Implements INotifyPropertyChanged

#Region "member variables"

    ''' <summary>
    ''' Upper bound, in seconds, that StartService and StopService wait for the Running or Stopped
    ''' state before reporting a failure.
    ''' </summary>
    Private Const TimeOutInSeconds As Integer = 10
    ''' <summary>
    ''' File name of the service executable; InstallService joins it with the application's own
    ''' directory to form the registered binary path.
    ''' </summary>
    Private Const ServiceExeName As String = "QuateTor.DirectoryWatcher.Service.exe"

    Private _user As String = String.Empty
    Private _password As String = String.Empty
    Private _name As String = String.Empty
    Private _description As String = String.Empty
    Private _directory As String = String.Empty
    Private _recursive As Boolean = False
    Private _initialJob As String = String.Empty
    Private _runWatcher As Boolean = False
    Private _jobOnCreated As String = String.Empty
    Private _jobOnChanged As String = String.Empty
    Private _jobOnDeleted As String = String.Empty
    Private _jobOnRename As String = String.Empty
    Private _runTimer As Boolean = False
    ''' <summary>
    ''' Timer interval, 60 by default; the Intervall setter never stores a value below 1.
    ''' </summary>
    Private _intervall As Long = 60
    Private _jobOnTimer As String = String.Empty
    Private _filter As String = "*.*"
    Private _startMode As ServiceProcess.ServiceStartMode = ServiceProcess.ServiceStartMode.Automatic
    ''' <summary>
    ''' The setters keep this flag and _useUserAccount opposite to each other; UseUserAccount's
    ''' getter reads only this one.
    ''' </summary>
    Private _useSystemAccount As Boolean = True
    Private _useUserAccount As Boolean

    Private ReadOnly _logger As Logger = LogManager.GetCurrentClassLogger()
    Private _Guid As String
    ''' <summary>
    ''' Set by the class's own PropertyChanged handler and cleared by
    ''' WatcherServiceConfiguration.Save, so True means edits made since the last save.
    ''' </summary>
    Private _PropertiesChanged As Boolean
    Private _StatusChanged As Boolean

    <Browsable(False)>
    Public Property Guid() As String
        Get
            Return _Guid
        End Get
        Set(ByVal value As String)
            _Guid = value
        End Set
    End Property
#End Region


    Public Sub New()
        ' Each new instance gets a fresh identifier in braces, e.g. {…-…}; the public setter can
        ' replace it.
        Me.Guid = "{" & System.Guid.NewGuid().ToString() & "}"
        _PropertiesChanged = False
        _StatusChanged = False
    End Sub

#Region "events"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Every raise in this class passes Nothing for sender and arguments, so this handler records
    ''' only that something changed, not what changed.
    ''' </summary>
    Private Sub WatcherService_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles Me.PropertyChanged
        _PropertiesChanged = True
    End Sub

    ''' <summary>
    ''' Carries no data; a listener has to read IsInstalled, Status or StartMode to learn the new
    ''' state.
    ''' </summary>
    Public Delegate Sub ServiceStatusChangedEventHandler()
    Public Event ServiceStatusChanged As ServiceStatusChangedEventHandler

    Public Delegate Sub ServiceNameChangeIgnoredEventHandler()
    Public Event ServiceNameChangeIgnored As ServiceNameChangeIgnoredEventHandler
#End Region

#Region "properties"

    Public Property Name() As String
        Get
            Return Me._name
        End Get
        Set(ByVal value As String)
            ' With VB string =, a Nothing value counts as equal to an empty name, so it is not
            ' stored and nothing is raised.
            If Not Me._name = value Then
                ' IsInstalled, the controllers and sc all address the service by this name, so
                ' once it is installed a rename is dropped and only ServiceNameChangeIgnored is
                ' raised.
                If Me.IsInstalled Then
                    RaiseEvent ServiceNameChangeIgnored()
                Else
                    Me._name = value
                    RaiseEvent PropertyChanged(Nothing, Nothing)
                End If
            End If
        End Set
    End Property

    Public Property Description() As String
        Get
            Return Me._description
        End Get
        Set(ByVal value As String)
            If Not Me._description.Equals(value) Then
                Me._description = value
                RaiseEvent PropertyChanged(Nothing, Nothing)
            End If
        End Set
    End Property

    Public Property Directory() As String
        Get
            Return Me._directory
        End Get
        Set(ByVal value As String)
            If Not Me._directory.Equals(value) Then
                Me._directory = value
                RaiseEvent PropertyChanged(Nothing, Nothing)
            End If
        End Set
    End Property

    Public Property Recursive() As Boolean
        Get
            Return Me._recursive
        End Get
        Set(ByVal value As Boolean)
            If Not Me._recursive.Equals(value) Then
                Me._recursive = value
                RaiseEvent PropertyChanged(Nothing, Nothing)
            End If
        End Set
    End Property

    Public Property JobInitial() As String
        Get
            Return Me._initialJob
        End Get
        Set(ByVal value As String)
            If Not Me._initialJob.Equals(value) Then
                Me._initialJob = value
                RaiseEvent PropertyChanged(Nothing, Nothing)
            End If
        End Set
    End Property

    Public Property RunWatcher() As Boolean
        Get
            Return Me._runWatcher
        End Get
        Set(ByVal value As Boolean)
            If Not Me._runWatcher.Equals(value) Then
                Me._runWatcher = value
                RaiseEvent PropertyChanged(Nothing, Nothing)
            End If
        End Set
    End Property

    Public Property JobOnCreated() As String
        Get
            Return Me._jobOnCreated
        End Get
        Set(ByVal value As String)
            If Not Me._jobOnCreated.Equals(value) Then
                Me._jobOnCreated = value
                RaiseEvent PropertyChanged(Nothing, Nothing)
            End If
        End Set
    End Property

    Public Property JobOnChanged() As String
        Get
            Return Me._jobOnChanged
        End Get
        Set(ByVal value As String)
            If Not Me._jobOnChanged.Equals(value) Then
                Me._jobOnChanged = value
                RaiseEvent PropertyChanged(Nothing, Nothing)
            End If
        End Set
    End Property

    Public Property JobOnDeleted() As String
        Get
            Return Me._jobOnDeleted
        End Get
        Set(ByVal value As String)
            If Not Me._jobOnDeleted.Equals(value) Then
                Me._jobOnDeleted = value
                RaiseEvent PropertyChanged(Nothing, Nothing)
            End If
        End Set
    End Property

    Public Property JobOnRename() As String
        Get
            Return Me._jobOnRename
        End Get
        Set(ByVal value As String)
            If Not Me._jobOnRename.Equals(value) Then
                Me._jobOnRename = value
                RaiseEvent PropertyChanged(Nothing, Nothing)
            End If
        End Set
    End Property

    Public Property RunTimer() As Boolean
        Get
            Return Me._runTimer
        End Get
        Set(ByVal value As Boolean)
            If Not Me._runTimer.Equals(value) Then
                Me._runTimer = value
                RaiseEvent PropertyChanged(Nothing, Nothing)
            End If
        End Set
    End Property

    Public Property Intervall() As Long
        Get
            Return Me._intervall
        End Get
        Set(ByVal value As Long)
            ' Values below 1 are raised to 1 before the change check: setting 0 or -5 stores 1,
            ' and does nothing at all if 1 is already stored.
            If value < 1 Then
                value = 1
            End If
            If Not Me._intervall.Equals(value) Then
                Me._intervall = value
                RaiseEvent PropertyChanged(Nothing, Nothing)
            End If
        End Set
    End Property

    Public Property JobOnTimer() As String
        Get
            Return Me._jobOnTimer
        End Get
        Set(ByVal value As String)
            If Not Me._jobOnTimer.Equals(value) Then
                Me._jobOnTimer = value
                RaiseEvent PropertyChanged(Nothing, Nothing)
            End If
        End Set
    End Property

    Public Property Filter() As String
        Get
            Return Me._filter
        End Get
        Set(ByVal value As String)
            If Not Me._filter.Equals(value) Then
                Me._filter = value
                RaiseEvent PropertyChanged(Nothing, Nothing)
            End If
        End Set
    End Property

    Public Property User() As String
        Get
            Return Me._user
        End Get
        Set(ByVal value As String)
            If Not Me._user.Equals(value) Then
                Me._user = value
                RaiseEvent PropertyChanged(Nothing, Nothing)
                ' Reapplies the account to an installed service; while the system account is
                ' selected this sets LocalSystem again, and the new user stays only in memory.
                ChangeUserCredentials()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Evaluated live on every read by enumerating all services and matching Name against each
    ''' DisplayName with an exact, case-sensitive comparison. Browsable(False) keeps it out of
    ''' property-grid editors.
    ''' </summary>
    <Browsable(False)>
    <IgnoreSave>
    Public ReadOnly Property IsInstalled() As Boolean
        Get
            Dim services As ServiceController()
            Try
                services = ServiceController.GetServices()
            Catch ex As NotImplementedException
                ' Mono outside Windows has no service manager: no service is installed there.
                Return False
            End Try
            If services.Any(Function(service) service.DisplayName = Me.Name) Then
                Return True
            End If
            Return False
        End Get
    End Property

    <Browsable(False)>
    <IgnoreSave>
    Public ReadOnly Property IsStarted() As Boolean
        Get
            ' Only Running yields True; StartPending, Paused, any other state or an uninstalled
            ' service yield False.
            If Me.IsInstalled Then
                Using svc As New ServiceController(Me.Name)
                    If svc.Status = ServiceControllerStatus.Running Then
                        Return True
                    End If
                End Using
            End If
            Return False
        End Get
    End Property

    <Browsable(False)>
    <IgnoreSave>
    Public ReadOnly Property [Status]() As String
        Get
            If Me.IsInstalled Then
                Using svc As New ServiceController(Me.Name)
                    ' Returns the enum name of the current state, e.g. Running or Stopped.
                    Return svc.[Status].ToString()
                End Using
            End If
            Return "not installed"
        End Get
    End Property

    Public Property StartMode() As ServiceProcess.ServiceStartMode
        Get
            ' Reads the live start type from WMI Win32_Service and caches it in _startMode, so a
            ' later set compares against the real mode and not a stale one.
            If Me.IsInstalled Then
                Try
                    Dim service As New ManagementObject("\\.\root\cimv2:Win32_Service.Name='" & Me.Name & "'")
                    Dim mode = service("StartMode")
                    ' Only Auto, Manual and Disabled are mapped; any other reported value, such as
                    ' Boot or System, and any WMI failure leave the cached mode as it was.
                    If mode = "Auto" Then
                        _startMode = ServiceProcess.ServiceStartMode.Automatic
                    ElseIf mode = "Manual" Then
                        _startMode = ServiceProcess.ServiceStartMode.Manual
                    ElseIf mode = "Disabled" Then
                        _startMode = ServiceProcess.ServiceStartMode.Disabled
                    End If
                Catch ex As Exception
                End Try
            End If
            Return Me._startMode
        End Get
        Set(ByVal value As ServiceProcess.ServiceStartMode)
            If Not Me._startMode.Equals(value) Then
                Me._startMode = value
                ' Applied to the service manager only when installed; otherwise it is just stored,
                ' and InstallService or StartService apply it later.
                If Me.IsInstalled() Then
                    ChangeStartMode()
                End If
                RaiseEvent PropertyChanged(Nothing, Nothing)
                RaiseEvent ServiceStatusChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' German display labels for the three mapped modes; any other mode gives an empty string.
    ''' Reading StartMode here triggers the live WMI query as well.
    ''' </summary>
    Public ReadOnly Property StartModeName() As String
        Get
            Select Case Me.StartMode
                Case ServiceProcess.ServiceStartMode.Automatic
                    Return "Automatisch"
                Case ServiceProcess.ServiceStartMode.Disabled
                    Return "Deaktiviert"
                Case ServiceProcess.ServiceStartMode.Manual
                    Return "Manuell"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    <Browsable(False)>
    <IgnoreSave>
    Public Property PropertiesChanged() As Boolean
        Get
            Return Me._PropertiesChanged
        End Get
        Set(ByVal value As Boolean)
            Me._PropertiesChanged = value
        End Set
    End Property

    <Browsable(False)>
    <IgnoreSave>
    Public Property StatusChanged() As Boolean
        Get
            Return Me._StatusChanged
        End Get
        Set(ByVal value As Boolean)
            Me._StatusChanged = value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return Me._password
        End Get
        Set(ByVal value As String)
            If Not Me._password.Equals(value) Then
                Me._password = value
                RaiseEvent PropertyChanged(Nothing, Nothing)
                ChangeUserCredentials()
            End If
        End Set
    End Property

    Public Property UseSystemAccount() As Boolean
        Get
            Return Me._useSystemAccount
        End Get
        Set(ByVal value As Boolean)
            If Not Me._useSystemAccount.Equals(value) Then
                Me._useSystemAccount = value
                ' Switching to the system account sets an installed service to LocalSystem;
                ' switching to the user account applies the stored User and Password.
                Me._useUserAccount = Not value
                ChangeUserCredentials()
                RaiseEvent PropertyChanged(Nothing, Nothing)
            End If
        End Set
    End Property

    Public Property UseUserAccount() As Boolean
        Get
            ' Derived from _useSystemAccount, while the setter below compares against
            ' _useUserAccount.
            Return Not Me._useSystemAccount
        End Get
        Set(ByVal value As Boolean)
            If Not Me._useUserAccount.Equals(value) Then
                Me._useUserAccount = value
                Me._useSystemAccount = Not value
                ChangeUserCredentials()
                RaiseEvent PropertyChanged(Nothing, Nothing)
            End If
        End Set
    End Property

#End Region


    Public Sub StartService()
        _logger.Debug(String.Format("Service '{0}' wird gestartet!", Me.Name))
        ' Starting implicitly installs. The three Change calls then run on every start, so the
        ' service picks up the current mode, account and description.
        If Not Me.IsInstalled Then
            InstallService()
        End If
        ChangeStartMode()
        ChangeUserCredentials()
        ChangeDescription()
        Try
            Dim controller = New ServiceController(Me.Name)
            controller.Start()
            ' Waits up to TimeOutInSeconds for Running. Only the timeout is caught and reported;
            ' any other exception from Start propagates, and ServiceStatusChanged is then not
            ' raised.
            controller.WaitForStatus(ServiceControllerStatus.Running, New TimeSpan(0, 0, TimeOutInSeconds))
        Catch ex As System.ServiceProcess.TimeoutException
            _logger.Error(String.Format("Fehler beim Starten des Service '{0}': {1}", Me.Name, ex.ToString()))
            MsgBox("Dienst konnte nicht gestartet werden. Prüfen Sie bitte Einträge in der Ereignisanzeige.")
        End Try
        RaiseEvent ServiceStatusChanged()
    End Sub

    Public Sub StopService()
        Try
            _logger.Debug(String.Format("Service '{0}' wird gestoppt!", Me.Name))
            ' A stop that does not reach Stopped within the timeout is logged and shown; any other
            ' exception propagates past the status event.
            Dim controller = New ServiceController(Me.Name)
            controller.Stop()
            controller.WaitForStatus(ServiceControllerStatus.Stopped, New TimeSpan(0, 0, TimeOutInSeconds))
        Catch ex As System.ServiceProcess.TimeoutException
            _logger.Error(String.Format("Fehler beim Stoppen des Service '{0}': {1}", Me.Name, ex.ToString()))
            MsgBox("Dienst konnte nicht gestoppt werden. Prüfen Sie bitte Einträge in der Ereignisanzeige.")
        End Try
        RaiseEvent ServiceStatusChanged()
    End Sub

    Public Sub InstallService()
        ' For a service named My Watch and an executable at C:\App\svc.exe, the arguments become:
        ' create "My Watch" binPath= "\"C:\App\svc.exe\"".
        Dim sc As String
        ' sc requires the space after "binPath="; name and path are quoted so spaces survive, and
        ' the path is quoted twice so the registered binary path keeps its own quotes.
        sc = String.Format("create {0} binPath= {1}",
                           QuoteArgument(Me.Name),
                           QuoteArgument(QuoteArgument(IO.Path.Combine(My.Application.Info.DirectoryPath,
                                                         ServiceExeName))))

        ' Waits for sc to exit so the service is registered, because the following calls check
        ' IsInstalled and skip silently if it is not yet there.
        Using p = Process.Start("sc", sc)
            p.WaitForExit()
        End Using
        ' A further 1.5 s pause before reconfiguring; each Change call below checks IsInstalled or
        ' needs the service to exist.
        Threading.Thread.Sleep(1500)
        ChangeStartMode()
        ChangeUserCredentials()
        ChangeDescription()
        RaiseEvent ServiceStatusChanged()
    End Sub

    Public Sub UnInstallService()
        Dim arguments As String = "delete " & QuoteArgument(Me.Name)
        ' sc is started without waiting for it to exit; the 1.5 s pause is the only delay before
        ' ServiceStatusChanged is raised.
        Process.Start("sc", arguments)
        Threading.Thread.Sleep(1500)
        RaiseEvent ServiceStatusChanged()
    End Sub

    Private Sub ChangeStartMode()
        ' Not guarded by IsInstalled, so every caller invokes it only once the service exists. It
        ' passes the stored _startMode directly and skips the WMI read in the StartMode getter.
        ServiceHelper.ChangeStartMode(New ServiceProcess.ServiceController(Me.Name), Me._startMode)
        ' Pauses one second after the change, then tells listeners to refresh.
        Threading.Thread.Sleep(1000)
        RaiseEvent ServiceStatusChanged()
    End Sub

    Private Sub ChangeUserCredentials()
        If Me.IsInstalled Then
            ' User account passes the stored User and Password; system account passes LocalSystem
            ' with an empty password. Nothing happens while the service is not installed.
            If Me.UseUserAccount Then
                ServiceHelper.ChangeUserCredentials(Me.Name, Me.User, Me.Password)
            Else
                ServiceHelper.ChangeUserCredentials(Me.Name, "LocalSystem", String.Empty)
            End If
        End If
    End Sub

    Private Sub ChangeDescription()
        If Me.IsInstalled Then
            ' Using only disposes the Process object; it does not wait for sc to finish. Both
            ' values are quoted, e.g. description "My Watch" "Watches incoming files".
            Using Process.Start("sc", String.Format("description {0} {1}", QuoteArgument(Me.Name), QuoteArgument(Me.Description)))
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Builds one command-line argument that survives standard Windows argument parsing.
    ''' Backslashes right before a quote are doubled and the quote becomes \"; trailing backslashes
    ''' are doubled because the closing quote follows them; then the whole value is wrapped in
    ''' quotes. Examples: a"b becomes "a\"b", C:\dir\ becomes "C:\dir\\", and Nothing becomes "".
    ''' </summary>
    Private Shared Function QuoteArgument(value As String) As String
        If value Is Nothing Then value = String.Empty
        Dim escaped As String = Text.RegularExpressions.Regex.Replace(value, "(\\*)""", "$1$1\""")
        escaped = Text.RegularExpressions.Regex.Replace(escaped, "(\\+)$", "$1$1")
        Return """" & escaped & """"
    End Function
End Class
