' Runs a job-polling server that serves either as the view model of a window or as a background
' service. It counts pending rows in the JOBLIST table and claims one for this machine, loads the
' matching job file and runs it. When the job ends it writes the row's state back, mails a failure
' report on request and deletes the job's work folder. Two timers drive it: TimerLookForJobs fills
' a progress bar in ten steps and then polls through GetJobParams and ProcessJob, while JobTimer
' passes the current time to the timer list each minute. Completion arrives through the
' Job.Completed handler, which closes the row and turns polling back on, so at most one job is in
' flight and polling pauses while the Job field is set. StartServerOnce must run before the other
' start paths, because it loads the database settings and builds the timer list that JobTimer_Tick
' uses.
Imports SOLROTIA.FrameWork.Common
Imports SOLROTIA.FrameWork.MVVM.ViewModelBase
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text
Imports System.Threading
Imports LogLevel = QuateTor.Interfaces.IRunContext.LogLevel
Imports System.Net.Mail

Public Class QuateTorServerLib
    Inherits SOLROTIA.FrameWork.MVVM.ViewModelBase.ViewModel

#Region "Properties"
    ''' <summary>
    ''' Mirrors one JOBLIST row as GetJobParams reads it. JOB_WORKDIR is not read from the table:
    ''' CreateJobDir fills it. JOB_STATE follows the values this class writes: 0 or NULL pending, 1
    ''' claimed and running, 2 closed.
    ''' </summary>
    Private Structure JobParam
        Public JOB_ID As Long
        Public JOB_TYP As String
        Public JOB_NAME As String
        Public JOB_PARAMETER As String
        ''' <summary>
        ''' Kept as text: GetJobParams stores 0 and CloseJob stores the Boolean outcome, which ends
        ''' up as that Boolean's text form in the row.
        ''' </summary>
        Public JOB_RETCODE As String
        Public JOB_GETDATE As String
        Public JOB_GETTIME As String
        Public JOB_RUNDATE As String
        Public JOB_RUNTIME As String
        Public JOB_CLOSEDATE As String
        Public JOB_CLOSETIME As String
        Public JOB_FROMUSER As String
        Public JOB_FROMMACHINE As String
        Public JOB_STATE As Long
        Public JOB_ERRMSG As String
        Public JOB_WORKDIR As String
    End Structure
    ''' <summary>
    ''' Copy of the running job's parameters, taken in ProcessJob after the work folder exists.
    ''' Job_Completed and Job_JobList read the row id, name and work folder from here once
    ''' ProcessJob has returned.
    ''' </summary>
    Private _jobParams As JobParam
    ''' <summary>
    ''' Set by StopServerOnExit when the user chooses to wait for the running job. Job_Completed
    ''' then runs MenuExitCommand instead of turning polling back on.
    ''' </summary>
    Private _close As Boolean = False
    ''' <summary>
    ''' Three states: Nothing until the first start, False while running, True after StopServer.
    ''' CanStartServer and CanStopServer read it, and Job_Completed uses True to finish a stop that
    ''' was requested while a job was busy.
    ''' </summary>
    Private _stopped? As Boolean = Nothing
    ''' <summary>
    ''' Holds a finished or rejected job until the next poll inside the time window disposes it.
    ''' Job_Completed only parks the object here and clears the Job field.
    ''' </summary>
    Private _jobToDispose As QuateTor.Job = Nothing

    Private ReadOnly _database As QuateTorDatabase
    Private _license As License
    ''' <summary>
    ''' Becomes True only through a valid key check or a successful registration. While it is False
    ''' in window mode, the trial key pair is checked and saved again on each poll.
    ''' </summary>
    Private _licenseOk As Boolean = False
    ''' <summary>
    ''' When not empty, StartServerOnce builds the machine id as computer name, backslash, instance.
    ''' That id is the value written into JOB_FROMMACHINE and matched against it.
    ''' </summary>
    Private ReadOnly _jbServerInstance As String = String.Empty

    ''' <summary>
    ''' Built in StartServerOnce and rebuilt in OptionsChanged. JobTimer_Tick dereferences it, so it
    ''' must exist before that method's first call.
    ''' </summary>
    Private _jobTimerlist As QuateTor.JobTimer.TimerList
    ''' <summary>
    ''' Declared WithEvents so the Completed, JobList and ProgressChanged handlers attach to
    ''' whatever job ProcessJob assigns. A non-Nothing value means a job is loaded, and it keeps
    ''' Timer_Tick from turning polling back on.
    ''' </summary>
    Private WithEvents Job As QuateTor.Job
    ''' <summary>
    ''' Ticks once a minute to feed the current time to _jobTimerlist; its interval is fixed in the
    ''' constructor.
    ''' </summary>
    Private WithEvents JobTimer As ServerTimer
    ''' <summary>
    ''' The polling timer; it gets no interval in the constructor, because RefreshQuateTorServer
    ''' derives one from TIMERINTERVALL.
    ''' </summary>
    Private WithEvents TimerLookForJobs As ServerTimer
    ' WPF brushes (PresentationCore), made in window mode only: see SetProgressColors.
    Private _progressColorJob, _progressColorWait As Object

    ''' <summary>
    ''' ReadOptions runs first so the stored language is known before the culture is applied.
    ''' Progress brushes are made only in window mode, so in service mode both brush fields stay
    ''' Nothing.
    ''' </summary>
    Sub New(instance As String, runAsService As Boolean)
        ReadOptions()
        _RunsAsService = runAsService
        If Not runAsService Then SetProgressColors()
        ' Stored before the settings object is built, because that object takes the instance name;
        ' the database object in turn takes the settings.
        _jbServerInstance = instance
        Me._Settings = New QuateTorServerSettings(_jbServerInstance)
        Me._database = New QuateTorDatabase(_Settings)
        _Machine = My.Computer.Name

        ' An empty or missing Language setting leaves the thread cultures as they were. Otherwise
        ' both cultures follow it, which also shapes the Short date text written by GetJobParams
        ' and CloseJob and the time strings that DateDiff parses in Timer_Tick.
        If Options.Environment.General.Language IsNot Nothing AndAlso Options.Environment.General.Language.Length > 0 Then
            Dim culture = New Globalization.CultureInfo(Options.Environment.General.Language)
            Thread.CurrentThread.CurrentUICulture = culture
            Thread.CurrentThread.CurrentCulture = culture
        End If

        ' Fixed one-minute cadence for the job timer list, independent of TIMERINTERVALL.
        Me.JobTimer = New ServerTimer(runAsService) With {.Interval = New TimeSpan(0, 1, 0)}
        Me.TimerLookForJobs = New ServerTimer(runAsService)
    End Sub

    Private _RunsAsService As Boolean = False
    Public ReadOnly Property RunsAsService As Boolean
        Get
            Return _RunsAsService
        End Get
    End Property

    ''' <summary>
    ''' Set by the view and read in StartServerOnce's retry loop after the database options action
    ''' returns. True closes the window and makes the start return False.
    ''' </summary>
    Public Property CloseWindows As Boolean = False

    '**************************************************************************
    '*** Optionen
    '**************************************************************************
    Private ReadOnly _Settings As QuateTorServerSettings
    Public ReadOnly Property Settings() As QuateTorServerSettings
        Get
            Return _Settings
        End Get
    End Property

    Private _Machine As String = String.Empty
    Public ReadOnly Property Machine() As String
        Get
            Return _Machine
        End Get
    End Property

    Private _startText As String = "", _stopText As String = ""
    Private ReadOnly Property StartText() As String
        Get
            ' The value is cached after the first read with a reachable database; an empty value
            ' is read again next time. RefreshQuateTorServer clears the cache.
            If String.IsNullOrEmpty(_startText) AndAlso _database.OK() Then
                ' Default used when the read does not replace it; a stored but empty value also
                ' falls back to midnight below.
                Dim wert As String = "00:00:00"
                If _database.GetConfigValue("TIMETOSTART", "GLOBAL", wert, "") Then

                    If wert = "" Then
                        wert = "00:00:00"
                    End If
                End If
                _startText = wert
            End If
            Return _startText
        End Get
    End Property
    Private ReadOnly Property StopText() As String
        Get
            ' Cached and retried like StartText. The default before the read is 23:59:59, but a
            ' stored empty value becomes 23:59:00, so the two fallbacks differ by a minute.
            If String.IsNullOrEmpty(_stopText) AndAlso _database.OK() Then
                Dim wert As String = "23:59:59"
                If _database.GetConfigValue("TIMETOSTOP", "GLOBAL", wert, "") Then

                    If wert = "" Then
                        wert = "23:59:00"
                    End If
                End If
                _stopText = wert
            End If
            Return _stopText
        End Get
    End Property


    Public Property OptionsReturn() As Boolean = False
    '**************************************************************************
    '*** Info-Seite
    '**************************************************************************
    Public ReadOnly Property SystemStartTime() As String = Now.ToString()
    Public ReadOnly Property SystemHostname() As String = System.Environment.MachineName
    Public ReadOnly Property SystemStartStop() As String
        Get
            ' Formats the localized Start_To pattern with both times; reading them may query the
            ' database on first use or after a refresh.
            Return String.Format(My.Resources.Language.Start_To, StartText, StopText)
        End Get
    End Property
    Public ReadOnly Property SystemDatabaseServer() As String
        Get
            Return _database.Server()
        End Get
    End Property
    Public ReadOnly Property SystemDatabaseDatabase() As String
        Get
            Return _database.Database()
        End Get
    End Property
    Private _systemWorkdir As String = Nothing
    Public ReadOnly Property SystemWorkdir() As String
        Get
            ' Cached like StartText. If the WORKDIR read fails, the value stays Nothing and the
            ' next get tries again.
            If String.IsNullOrEmpty(_systemWorkdir) AndAlso _database.OK() Then
                Dim wert As String = ""
                If _database.GetConfigValue("WORKDIR", "GLOBAL", wert, "") Then
                    _systemWorkdir = wert
                End If
            End If
            Return _systemWorkdir
        End Get
    End Property
    Private _systemJobpath As String = Nothing
    Public ReadOnly Property SystemJobpath() As String
        Get
            ' The result of the JOBPATH read is not checked. A blank value falls back to the
            ' program's startup folder, the same fallback ProcessJob uses to find .dpsjob files.
            If String.IsNullOrEmpty(_systemJobpath) AndAlso _database.OK() Then
                Dim wert As String = ""
                _database.GetConfigValue("JOBPATH", "GLOBAL", wert, "")
                If String.IsNullOrWhiteSpace(wert) Then
                    wert = Windows.Forms.Application.StartupPath
                End If
                _systemJobpath = wert
            End If
            Return _systemJobpath
        End Get
    End Property

    '**************************************************************************
    '*** Main-Seite
    '**************************************************************************
    Private _serverJobsCount As String
    ''' <summary>
    ''' Display text from JobCount: the count for this machine, followed by " / total" when the
    ''' overall pending count differs, or a localized error text.
    ''' </summary>
    Public Property ServerJobsCount() As String
        Get
            Return _serverJobsCount
        End Get
        Set(ByVal value As String)
            _serverJobsCount = value
            Me.OnPropertyChanged("ServerJobsCount")
        End Set
    End Property

    Private _serverErrors As Integer
    ''' <summary>
    ''' Incremented by ProcessJob when a job file is missing or cannot be loaded, and by
    ''' Job_Completed on cancelled or failed runs. Nothing in this class resets it.
    ''' </summary>
    Public Property ServerErrors() As Integer
        Get
            Return _serverErrors
        End Get
        Set(ByVal value As Integer)
            _serverErrors = value
            Me.OnPropertyChanged("ServerErrors")
        End Set
    End Property

    Private _lastJobName As String = ""
    Public Property LastJobName() As String
        Get
            Return _lastJobName
        End Get
        Set(ByVal value As String)
            _lastJobName = value
            Me.OnPropertyChanged("LastJobName")
        End Set
    End Property

    Private _lastJobTyp As String = ""
    Public Property LastJobTyp() As String
        Get
            Return _lastJobTyp
        End Get
        Set(ByVal value As String)
            _lastJobTyp = value
            Me.OnPropertyChanged("LastJobTyp")
        End Set
    End Property
    Private _lastJobId As String = ""
    Public Property LastJobId() As String
        Get
            Return _lastJobId
        End Get
        Set(ByVal value As String)
            _lastJobId = value
            Me.OnPropertyChanged("LastJobId")
        End Set
    End Property
    Private _lastJobParameter As String = ""
    Public Property LastJobParameter() As String
        Get
            Return _lastJobParameter
        End Get
        Set(ByVal value As String)
            _lastJobParameter = value
            Me.OnPropertyChanged("LastJobParameter")
        End Set
    End Property

    Private _lastJobDuration As String = ""
    ''' <summary>
    ''' Holds the start time as text from ProcessJob. CloseJob parses it back with CDate and appends
    ''' the end time and seconds, so both must run under the same culture.
    ''' </summary>
    Public Property LastJobDuration() As String
        Get
            Return _lastJobDuration
        End Get
        Set(ByVal value As String)
            _lastJobDuration = value
            Me.OnPropertyChanged("LastJobDuration")
        End Set
    End Property

    Private _progress As Integer = 0
    ''' <summary>
    ''' Counts up to ProgressMaximum in Timer_Tick; a database poll happens only once it has reached
    ''' the maximum.
    ''' </summary>
    Public Property Progress() As Integer
        Get
            Return _progress
        End Get
        Set(ByVal value As Integer)
            _progress = value
            Me.OnPropertyChanged("Progress")
        End Set
    End Property

    Private _progressMaximum As Integer = 4000
    ''' <summary>
    ''' Set from TIMERINTERVALL in RefreshQuateTorServer; the default 4000 equals that setting's
    ''' default.
    ''' </summary>
    Public Property ProgressMaximum() As Integer
        Get
            Return _progressMaximum
        End Get
        Set(ByVal value As Integer)
            _progressMaximum = value
            Me.OnPropertyChanged("ProgressMaximum")
        End Set
    End Property

    Private _progressColor As Object
    ''' <summary>
    ''' Brush object bound by the view. It is only ever given _progressColorJob or
    ''' _progressColorWait, and both are Nothing in service mode.
    ''' </summary>
    Public Property ProgressColor() As Object
        Get
            Return _progressColor
        End Get
        Set(ByVal value As Object)
            _progressColor = value
            Me.OnPropertyChanged("ProgressColor")
        End Set
    End Property

    Private _progressJob As Integer = 0
    ''' <summary>
    ''' Per-job percentage, kept within 0..100 by Job_ProgressChanged and reset to 0 in
    ''' Job_Completed.
    ''' </summary>
    Public Property ProgressJob() As Integer
        Get
            Return _progressJob
        End Get
        Set(ByVal value As Integer)
            _progressJob = value
            Me.OnPropertyChanged("ProgressJob")
        End Set
    End Property

    Private _message As String = My.Resources.Language.Msg_Status_Stop
    Public Property Message() As String
        Get
            Return Me._message
        End Get
        Set(ByVal value As String)
            Me._message = value
            Me.OnPropertyChanged("Message")
        End Set
    End Property
    '**************************************************************************
    '*** Version
    '**************************************************************************
    Private ReadOnly _Version As String = String.Format("{0}.{1}.{2}.{3}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.Revision)
    Public ReadOnly Property Version() As String
        Get
            Return _Version
        End Get
    End Property

    '**************************************************************************
    '*** Action für das Schließen des Hauptfensters und Löschen des LogTextboxes 
    '*** über MainWindow.xaml.cs
    '**************************************************************************
    ' Close
    Public Property CloseWindowAction As System.Action = Nothing
    ' Clear
    Public Property ClearLogAction As System.Action = Nothing
    '**************************************************************************
    '*** Action für das Optionsfenster über MainWindow.xaml.cs
    '**************************************************************************
    Public Property ShowOptionsAction As System.Action = Nothing

    ''' <summary>
    ''' StartServerOnce invokes this without a null check in window mode, so the view must set it
    ''' before the first start.
    ''' </summary>
    Public Property ShowOptionsDatabaseAction As System.Action = Nothing
    '**************************************************************************
    '*** Menü
    '**************************************************************************
    ' Beenden
    Public Property MenuExitCommand As Windows.Input.ICommand = New RelayCommand(AddressOf MenuExit, AddressOf CanMenuExit)
    Private Overloads Function CanMenuExit(parameter As Object) As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Closing is delegated to the view. With no action attached the command does nothing;
    ''' Job_Completed also runs this command when _close is set.
    ''' </summary>
    Private Overloads Sub MenuExit(parameter As Object)
        If (CloseWindowAction IsNot Nothing) Then
            CloseWindowAction.Invoke()
        End If
    End Sub
    ' Optionen
    Public Property MenuOptionsCommand As Windows.Input.ICommand = New RelayCommand(AddressOf MenuOptions, AddressOf CanMenuOptions)
    Private Overloads Function CanMenuOptions(parameter As Object) As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Refused while a job is busy. A running server is stopped before the options action and
    ''' started again after it returns; a server that was stopped or never started stays as it was.
    ''' </summary>
    Private Overloads Sub MenuOptions(parameter As Object)
        If Job IsNot Nothing AndAlso Job.Runner.IsBusy() Then
            MsgBox(My.Resources.Language.Msg_JobIsRunning_NoOption, vbInformation, My.Resources.Language.Global_Title)
            Return
        End If

        Dim stopped As Boolean = False
        ' CanStopServer is True only when _stopped is False, so only a running server is restarted
        ' afterwards.
        If CanStopServer() Then
            StopServer()
            stopped = True
        End If

        If ShowOptionsAction IsNot Nothing Then
            ShowOptionsAction.Invoke()
        End If

        If stopped Then
            StartServer()
        End If

    End Sub

    ''' <summary>
    ''' Saves the language setting, and reloads the database settings and job count only when the
    ''' data source changed. It then rebuilds the timer list for the current machine id and calls
    ''' RefreshQuateTorServer, which clears cached config values and resets the poll interval and
    ''' progress bar.
    ''' </summary>
    Public Sub OptionsChanged(ByVal datasourceChanged As Boolean)
        WriteOptions()

        If datasourceChanged Then
            _database.LoadSettings()
            JobCount()
        End If

        _jobTimerlist = New QuateTor.JobTimer.TimerList(_database, _Machine)
        RefreshQuateTorServer(False)
    End Sub

    ' Registrieren
    Public Property MenuRegisterCommand As Windows.Input.ICommand = New RelayCommand(AddressOf MenuRegister, AddressOf CanMenuRegister)
    Private Overloads Function CanMenuRegister(parameter As Object) As Boolean
        Return True
    End Function
    ''' <summary>
    ''' On a successful registration the serial is stored in the instance settings and saved. A
    ''' failed or cancelled registration leaves _licenseOk unchanged.
    ''' </summary>
    Private Overloads Sub MenuRegister(parameter As Object)
        If _license.Register(System.Threading.Thread.CurrentThread.CurrentUICulture, Me) Then
            _licenseOk = True
            _Settings.License = _license.Sn
            ' speichern der neuen lizenz
            _Settings.Save()
        End If
    End Sub
    ' Log-Verzeichnisöffnen
    Public Property MenuOpenLogFolderCommand As Windows.Input.ICommand = New RelayCommand(AddressOf MenuOpenLogFolder, AddressOf CanMenuOpenLogFolder)
    Private Overloads Function CanMenuOpenLogFolder(parameter As Object) As Boolean
        Return True
    End Function
    Private Overloads Sub MenuOpenLogFolder(parameter As Object)
        ' Opens Explorer on the fixed Log folder under the common application-data folder; the
        ' path is quoted so spaces in it survive the shell command line.
        Dim quateTorWorkDirLog As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SOLROTIA Software", "QuateTor Server", "Log")
        Shell("explorer.exe """ & quateTorWorkDirLog & """", AppWinStyle.NormalFocus)
    End Sub

    ' Hilfe
    Public Property MenuShowHelpCommand As Windows.Input.ICommand = New RelayCommand(AddressOf MenuShowHelp, AddressOf CanMenuShowHelp)
    Private Overloads Function CanMenuShowHelp(parameter As Object) As Boolean
        Return True
    End Function
    Private Overloads Sub MenuShowHelp(parameter As Object)
    End Sub

    ' Info
    Public Property MenuInfoCommand As Windows.Input.ICommand = New RelayCommand(AddressOf MenuInfo, AddressOf CanMenuInfo)
    Private Overloads Function CanMenuInfo(parameter As Object) As Boolean
        Return True
    End Function
    Private Overloads Sub MenuInfo(parameter As Object)
        ' Licensed installs show the plain description. Otherwise the time bomb's remaining trial
        ' days are appended on a new line.
        If _licenseOk Then
            About.Show(
                My.Application.Info.Title,
                My.Application.Info.Description,
                 My.Application.Info.Version.ToString,
                 My.Application.Info.Copyright,
                 My.Application.Info.ProductName,
                 My.Application.Info.Trademark,
                 "",
                 Nothing,
                 Thread.CurrentThread.CurrentUICulture,
                 Me
            )
        Else
            About.Show(
                My.Application.Info.Title,
                My.Application.Info.Description & vbNewLine & String.Format(My.Resources.Language.Msg_TestlizenzDescription, _license.TimeBomb.DaysLeft().ToString()),
                 My.Application.Info.Version.ToString,
                 My.Application.Info.Copyright,
                 My.Application.Info.ProductName,
                 My.Application.Info.Trademark,
                 "",
                 Nothing,
                 Thread.CurrentThread.CurrentUICulture,
                 Me
            )
        End If
    End Sub

    '**************************************************************************
    '*** MainPage: Commands
    '**************************************************************************
    ' Start
    Public Property StartServerCommand As Windows.Input.ICommand = New RelayCommand(AddressOf StartServer, AddressOf CanStartServer)
    ''' <summary>
    ''' Start is allowed before the first start (Nothing) and after a stop (True).
    ''' </summary>
    Private Function CanStartServer() As Boolean
        If _stopped Is Nothing Then
            Return True
        End If
        Return CBool(_stopped)
    End Function
    Private Sub StartServer()
        ' The first start goes through StartServerOnce, which does the database checks and timer
        ' setup; the jump only marks the server as running afterwards.
        If _stopped Is Nothing Then
            StartServerOnce()
            GoTo SetStopped
        End If

        Message = My.Resources.Language.Msg_Status_Start
        ' If a job is still busy after a stop requested during it, only the status text and
        ' _stopped change. Job_Completed then finds _stopped False and turns polling back on
        ' itself.
        If Job IsNot Nothing AndAlso Job.Runner.IsBusy Then
        Else
            TimerLookForJobs.IsEnabled = True
            TimerLookForJobs.Start()

            ' The timer list is ticked at once, rather than after up to a minute, before the
            ' one-minute timer is enabled again.
            JobTimer_Tick(JobTimer, New EventArgs)
            JobTimer.IsEnabled = True
        End If

SetStopped:
        _stopped = False
        ' JobServer als Anwendung gestartet
        InvalidateRequerySuggested()
    End Sub
    Public Property StopServerCommand As Windows.Input.ICommand = New RelayCommand(AddressOf StopServer, AddressOf CanStopServer)
    ''' <summary>
    ''' Stop is allowed only while running; before the first start _stopped is Nothing and this
    ''' returns False.
    ''' </summary>
    Private Function CanStopServer() As Boolean
        If _stopped Is Nothing Then
            Return False
        End If
        Return Not _stopped
    End Function
    ''' <summary>
    ''' While a job is busy the timers are left as they are and only the status text changes.
    ''' Job_Completed finishes the stop when it sees _stopped True.
    ''' </summary>
    Private Sub StopServer()
        _stopped = True
        Progress = 0
        ProgressColor = _progressColorWait

        If Job IsNot Nothing AndAlso Job.Runner.IsBusy() Then
            Message = My.Resources.Language.Msg_Status_StopWait
        Else
            TimerLookForJobs.Stop()
            JobTimer.IsEnabled = False

            Message = My.Resources.Language.Msg_Status_Stop
        End If

        ' JobServer als Anwendung gestartet
        InvalidateRequerySuggested()
    End Sub

    Public Property StopJobCommand As Windows.Input.ICommand = New RelayCommand(AddressOf StopJob, AddressOf CanStopJob)
    Private Function CanStopJob() As Boolean
        Return (Job IsNot Nothing AndAlso Job.Runner.IsBusy)
    End Function
    ''' <summary>
    ''' Only asks the job to stop; the row is closed later in Job_Completed, not here.
    ''' </summary>
    Private Sub StopJob()
        If CanStopJob() Then
            Job.Stop(True)
        End If
        InvalidateRequerySuggested()
    End Sub

#End Region

    ''' <summary>
    ''' Sets the machine id, checks or creates the database, builds and ticks the timer list,
    ''' refreshes cached config and the job count, then starts polling. In service mode a database
    ''' failure is logged and thrown as ApplicationException. In window mode the database options
    ''' action is shown again and again until the check passes; if CloseWindows becomes True, the
    ''' window closes and False is returned.
    ''' </summary>
    Public Function StartServerOnce() As Boolean
        If _jbServerInstance <> String.Empty Then
            ' Example: computer SRV01 with instance B gives "SRV01\B"; an empty instance gives
            ' plain "SRV01".
            _Machine = $"{My.Computer.Name}\{_jbServerInstance}"
        Else
            _Machine = My.Computer.Name
        End If

        If RunsAsService Then
            ' bei Servicebetrieb, erster Start
            _database.LoadSettings()
            Dim errString As String = ""
            If Not _database.DbCheckOrCreate(False, errString, False) Then
                Utils.Log(LogLevel.Error, errString, Nothing)
                Throw New ApplicationException(errString)
            End If
        Else
            ' Anwendungsbetrieb
            ' mehrfache versuche umd auf die Datenbankverbindung einzugehen
            Do While True
                _database.LoadSettings()
                Dim errString As String = ""
                If Not _database.DbCheckOrCreate(False, errString, True) Then
                    Utils.Log(LogLevel.Error, errString, Nothing)
                    ' The loop ends only when the check passes or when CloseWindows is True after
                    ' this action returns; otherwise it reloads the settings and checks again.
                    ShowOptionsDatabaseAction.Invoke()
                    If CloseWindows Then
                        CloseWindowAction.Invoke()
                        Return False
                    End If
                Else
                    ' die datenbasis verbindung wird beim ensten Speichern der Optionen
                    ' aufgebaut
                    _database.LoadSettings()
                    Exit Do
                End If
            Loop
        End If

        ' Jobtimer holen
        _jobTimerlist = New QuateTor.JobTimer.TimerList(_database, _Machine)

        JobTimer.IsEnabled = True
        JobTimer.Start()
        ' Ticked once at once, because the timer's own first Tick is a minute away.
        JobTimer_Tick(JobTimer, New EventArgs)

        ' Optionen in UI übertragen
        RefreshQuateTorServer(True)
        ' Anzahl Jobs eintragen
        JobCount()

        ' From here on CanStopServer is True, and later StartServer calls take the restart path.
        _stopped = False

        ' JobServer als Anwendung gestartet
        If Not RunsAsService Then
            InvalidateRequerySuggested()
        End If

        ' Timer für Jobsuche starten
        TimerLookForJobs.IsEnabled = True
        ' RefreshQuateTorServer left Progress at 0, so the first query runs on the eleventh tick.
        ' With 4000 ms that is 11 × 400 = 4400 ms after this start.
        TimerLookForJobs.Start()

        Message = My.Resources.Language.Msg_Status_Start

        Return True
    End Function

    ''' <summary>
    ''' The WPF parts live in methods of their own, so that the service mode runs where WPF is not
    ''' installed (a method is compiled on its first call).
    ''' </summary>
    Private Sub SetProgressColors()
        _progressColorJob = New Windows.Media.SolidColorBrush(Windows.Media.Color.FromRgb(&H6, &HB0, &H25))
        _progressColorWait = New Windows.Media.SolidColorBrush(Windows.Media.Color.FromRgb(&H6, &HB0, &H25))
        ' Written to the backing field, so the constructor raises no change notification.
        _progressColor = _progressColorWait
    End Sub

    ''' <summary>
    ''' Asks WPF to re-query CanExecute on all commands so the start, stop and stop-job buttons
    ''' refresh. Most callers guard this with RunsAsService.
    ''' </summary>
    Private Sub InvalidateRequerySuggested()
        System.Windows.Input.CommandManager.InvalidateRequerySuggested()
    End Sub

    ''' <summary>
    ''' Reads TIMERINTERVALL (default 4000 ms) and clears the cached start and stop times, work
    ''' folder and job path so their next read goes to the database. It then sizes the progress bar
    ''' and the polling interval from that value. Example: 4000 gives ProgressMaximum 4000 and a 400
    ''' ms tick; 2500 gives 2500 and 250 ms.
    ''' </summary>
    Public Sub RefreshQuateTorServer(startTimer As Boolean)
        Dim intervall As Long = 4000
        OnPropertyChanged("SystemDatabaseServer")
        OnPropertyChanged("SystemDatabaseDatabase")

        Utils.Log(LogLevel.Information, My.Resources.Language.Log_StartQuateTorServer, Nothing)

        ' A failed read is only logged, and intervall keeps whatever the call left in it; zero is
        ' handled further down.
        If Not _database.GetConfigValue("TIMERINTERVALL", "GLOBAL", intervall, "4000") Then
            Utils.Log(LogLevel.Error, My.Resources.Language.Error_ConfigValueTimerintervall, Nothing)
        End If

        ' Emptying a cache makes its getter reread on the next access, and the change events make
        ' bound views do that access now.
        _startText = ""
        Me.OnPropertyChanged("StartText")
        _stopText = ""
        Me.OnPropertyChanged("StopText")
        OnPropertyChanged("SystemStartStop")

        _systemWorkdir = ""
        OnPropertyChanged("SystemWorkdir")

        _systemJobpath = ""
        OnPropertyChanged("SystemJobpath")

        ' Zero would give a zero maximum and a zero-length interval, so Timer_Tick would poll on
        ' every tick; 4000 is used instead.
        If intervall = 0 Then
            intervall = 4000
        End If

        ProgressMaximum = CInt(intervall)
        Progress = 0

        ' Ten ticks fill the bar. CInt rounds the milliseconds half to even, so 4005 gives 400.5
        ' and then 400.
        TimerLookForJobs.Interval = New TimeSpan(0, 0, 0, 0, CInt(intervall / 10))

        ' JobServer als Anwendung gestartet
        If Not RunsAsService Then
            InvalidateRequerySuggested()
        End If
    End Sub

    ''' <summary>
    ''' Returns False, keeping the server open, only when the user is asked and chooses to wait for
    ''' the running job; _close then makes Job_Completed close the window. Otherwise a busy job is
    ''' stopped and polling disabled, settings are saved, the trial keys are moved, and True is
    ''' returned.
    ''' </summary>
    Public Function StopServerOnExit(byUser As Boolean) As Boolean
        If Job IsNot Nothing AndAlso Job.Runner.IsBusy Then
            If byUser Then
                If MsgBox(My.Resources.Language.Question_WaitJobEnds, vbQuestion Or vbYesNo, Nothing) = MsgBoxResult.Yes Then
                    _close = True
                    Return False
                End If
            End If

            TimerLookForJobs.IsEnabled = False
            Job.Stop(False)
        End If

        ' schließen des Servers speichern der Einstellungen
        WriteOptions()

        ' #############################################################
        ' konvertierung der TimeBomb Settings um die interen Werte 
        ' um die Lizenz zu prüfen
        ' #############################################################

        Dim auth As String = _Settings.Auth
        ' Runs only when the instance settings hold an Auth key and the application settings hold
        ' no Dev key. A licensed install then clears both; an unlicensed one writes both halves of
        ' the current time bomb key, so IsLicenseValid later reads a complete pair.
        Dim dev As String = My.Settings.Dev

        ' alles in die Options/QuateTorClient.config umspeichern
        If (Not String.IsNullOrEmpty(auth)) AndAlso (String.IsNullOrEmpty(dev)) Then
            If _licenseOk Then
                _Settings.Auth = ""
                My.Settings.Dev = ""
            Else
                _Settings.Auth = _license.TimeBomb.Key(1)
                My.Settings.Dev = _license.TimeBomb.Key(2)
            End If
            _Settings.Save()
            My.Settings.Save()
        End If

        Return True
    End Function

    ''' <summary>
    ''' Prüft ob die Lizenz gültig
    ''' </summary>
    ''' <returns></returns>
    Friend Function IsLicenseValid() As Boolean
        ' Builds the license from the application id, a computer-bound key and the stored serial.
        ' In window mode without a valid key, it offers a 30-day trial when no keys are stored,
        ' starts the time bomb, and then registers, gives up, or saves the keys and shows the
        ' remaining days. In service mode only the key check counts. A serial updated by the check
        ' is saved.
        _license = New License(_Settings.ApplicationId,
                                      License.GetKey1ForComputer(False),
                                      _Settings.License, False)
        _licenseOk = _license.CheckLicenseKey()

        If (Not _licenseOk) AndAlso (Not RunsAsService) Then
            ' es gibt keine lizenz, nicht als Dienst starten
            Dim timeBombKey1 As String = _Settings.Auth
            Dim timeBombKey2 As String = My.Settings.Dev

            If String.IsNullOrEmpty(timeBombKey1) AndAlso
                    String.IsNullOrEmpty(timeBombKey2) Then
                If MsgBox(String.Format(My.Resources.Language.Msg_TrialStart, 30), vbQuestion Or vbYesNo, My.Resources.Language.Global_Title) = vbYes Then
                    ' Declining returns False; accepting passes the empty key pair on to Init.
                    timeBombKey1 = ""
                    timeBombKey2 = ""
                Else
                    Return False
                End If
            End If

            _license.TimeBomb.Init(timeBombKey1, timeBombKey2, 30)
            ' Short-circuit: registration is offered only when the time bomb reports not Ok, and a
            ' successful registration turns this into a licensed run.
            If ((Not _license.TimeBomb.Ok()) AndAlso _license.Register(System.Threading.Thread.CurrentThread.CurrentUICulture, Me)) Then
                _licenseOk = True
                _Settings.License = _license.Sn
                ' speichern der neuen lizenz
                _Settings.Save()
            ElseIf (Not _license.TimeBomb.Ok()) Then
                Return False
            Else
                ' speichern des neuen timebombkey
                _Settings.Auth = _license.TimeBomb.Key(1)
                My.Settings.Dev = _license.TimeBomb.Key(2)
                _Settings.Save()
                My.Settings.Save()

                SOLROTIA.FrameWork.Common.About.Show(
                    My.Application.Info.Title,
                    My.Application.Info.Description & vbNewLine &
                    String.Format(My.Resources.Language.Msg_TestlizenzDescription, _license.TimeBomb.DaysLeft().ToString()),
                     My.Application.Info.Version.ToString,
                     My.Application.Info.Copyright,
                     My.Application.Info.ProductName,
                     My.Application.Info.Trademark,
                     "",
                     Nothing,
                     Thread.CurrentThread.CurrentUICulture,
                     Me
                )
                ' Returns True for a running trial although _licenseOk stays False, which is why
                ' Timer_Tick and StopServerOnExit still consult the time bomb.
                Return True
            End If
        ElseIf _license.SnUpdated Then
            ' Lizenz wurde modifiziert
            ' speichern der neuen lizenz
            _Settings.License = _license.Sn
            _Settings.Save()
        End If
        ' Reached for a valid key, or in service mode with whatever the key check gave.
        Return _licenseOk
    End Function

    ''' <summary>
    ''' Wird vom timer ausgelöst, abfrage ob job anliegt und starten des jobs
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerLookForJobs.Tick
        ' Each tick either moves the bar forward by a tenth or, once the bar is full, polls. A
        ' poll counts jobs; in window mode without a license it ends the server when the trial has
        ' run out; inside the processing window it disposes the previous job, claims one row and
        ' starts it. The timer is switched off during the tick and on again at the end only when
        ' no job is loaded.
        Dim jobParams As New JobParam

        ' Timer JobAbrufen
        TimerLookForJobs.IsEnabled = False

        If Progress < ProgressMaximum Then
            ' Example with ProgressMaximum 4000: steps of 400 reach 4000 after ten ticks. With
            ' 4005 the step is also 400, and Math.Min stops the eleventh step at 4005.
            Progress = Math.Min(Progress + CInt(ProgressMaximum / 10), ProgressMaximum)
            GoTo SetTimerEnable
        End If

        ' Jobs abfragen 
        Utils.Log(LogLevel.Debug, "Jobs Abfrage Anfang", Nothing)

        ' Anzahl der Jobs aktualisieren
        JobCount()

        If Not RunsAsService Then
            ' Check ob lizenz den eine gültige lizenz hat
            If Not _licenseOk Then
                ' An expired trial saves the keys, shows a message and closes the window through
                ' CloseWindowAction; the tick returns without reaching SetTimerEnable.
                If Not _license.TimeBomb.Ok() Then
                    _Settings.Auth = _license.TimeBomb.Key(1)
                    My.Settings.Dev = _license.TimeBomb.Key(2)
                    _Settings.Save()
                    My.Settings.Save()

                    MsgBox("Die Testphase von 30 Tagen ist abgelaufen. Der Server wird beendet.", vbInformation, My.Resources.Language.Global_Title)
                    CloseWindowAction.Invoke()
                    Return
                End If
            Else
                Utils.Log(LogLevel.Debug, "Lizenz OK", Nothing)
            End If
        End If

        ' Check Zeitraum abarbeiten
        If (DateDiff("s", DateAndTime.Hour(Now) & ":" & DateAndTime.Minute(Now) & ":" & DateAndTime.Second(Now), StartText) < 0 And
            DateDiff("s", DateAndTime.Hour(Now) & ":" & DateAndTime.Minute(Now) & ":" & DateAndTime.Second(Now), StopText) > 0) AndAlso
            Not (DateDiff("s", StopText, StartText) >= 0) OrElse
           (DateDiff("s", DateAndTime.Hour(Now) & ":" & DateAndTime.Minute(Now) & ":" & DateAndTime.Second(Now), StartText) < 0 And
            DateDiff("s", DateAndTime.Hour(Now) & ":" & DateAndTime.Minute(Now) & ":" & DateAndTime.Second(Now), StopText) < 0 OrElse
            DateDiff("s", DateAndTime.Hour(Now) & ":" & DateAndTime.Minute(Now) & ":" & DateAndTime.Second(Now), StartText) > 0 And
            DateDiff("s", DateAndTime.Hour(Now) & ":" & DateAndTime.Minute(Now) & ":" & DateAndTime.Second(Now), StopText) > 0) AndAlso
            DateDiff("s", StopText, StartText) > 0 Then
            ' Reached when the time of day falls inside the processing window; DateDiff("s", a, b)
            ' is b minus a. When start is before stop (08:00 to 18:00), the time must lie strictly
            ' between them. When start is after stop, the window spans midnight: 22:00 to 06:00
            ' accepts 23:00 and 05:00 but not 12:00. Equal times match neither branch, and the
            ' exact start and stop seconds are excluded.
            Utils.Log(LogLevel.Debug, "Job Abarbeitungszeitraum OK", Nothing)
            ProgressColor = _progressColorJob

            ' The previous job object is disposed here, on a later tick, followed by a forced
            ' collection; Job_Completed only parks it.
            If _jobToDispose IsNot Nothing Then
                _jobToDispose.Dispose()
                _jobToDispose = Nothing
                GC.Collect()
            End If

            ' Check ob anliegende Jobs 
            Utils.Log(LogLevel.Debug, "Hole Job", Nothing)
            ' GetJobParams gives 1 when it claimed and marked a row, and 0 when there is none or
            ' on any error, including a failed connection.
            Select Case GetJobParams(jobParams)
                Case -1
                    Utils.Log(LogLevel.Error, My.Resources.Language.Error_ReadingConnectionString, Nothing)
                    Return
                Case > 0
                    ' In window mode without a license, the trial keys are saved again before each
                    ' job.
                    If Not RunsAsService Then
                        ' Check ob lizenz den eine gültige lizenz hat
                        If Not _licenseOk Then
                            _Settings.Auth = _license.TimeBomb.Key(1)
                            My.Settings.Dev = _license.TimeBomb.Key(2)
                            _Settings.Save()
                            My.Settings.Save()
                        End If
                    End If

                    Utils.Log(LogLevel.Debug, "Job abarbeiten", Nothing)

                    ' -1 means the job is running and Job_Completed will close its row. For 1, 2
                    ' and 3, ProcessJob has already closed the row as failed, so the bar goes back
                    ' to the waiting color.
                    Select Case ProcessJob(jobParams)
                        Case -1
                            ' Job abarbeiten
                        Case 0
                            Utils.Log(LogLevel.Error, My.Resources.Language.Error_Unknown & " " & jobParams.JOB_NAME, Nothing)
                            ProgressColor = _progressColorWait
                        Case 1
                            Utils.Log(LogLevel.Error, My.Resources.Language.Error_Workdir, Nothing)
                            ProgressColor = _progressColorWait
                        Case 2
                            Utils.Log(LogLevel.Error, String.Format(My.Resources.Language.Error_ReadingJob, jobParams.JOB_NAME), Nothing)
                            ProgressColor = _progressColorWait
                        Case 3
                            ProgressColor = _progressColorWait
                    End Select
                Case 0
                    ' No job: the bar restarts from zero, so the next poll waits for another full
                    ' fill.
                    Progress = 0
                    ProgressColor = _progressColorWait
            End Select
        Else
            Utils.Log(LogLevel.Debug, String.Format("Nicht im Zeitraum {0} bis {1} : {2}", StartText, StopText, DateAndTime.Hour(Now) & ":" & DateAndTime.Minute(Now) & ":" & DateAndTime.Second(Now)), Nothing)
        End If
        Utils.Log(LogLevel.Debug, "Job Abfrage Ende", Nothing)

SetTimerEnable:
        ' Timer JobAbrufen
        If Job Is Nothing Then
            TimerLookForJobs.IsEnabled = True
        End If
    End Sub

    ''' <summary>
    ''' Ermittelt wie viele Jobs anliegen
    ''' </summary>
    Public Sub JobCount()
        ' Counts pending rows (JOB_STATE 0 or NULL) in total, and those this machine may take: no
        ' machine, "#NEW#" or this machine id. The read uses NOLOCK. Example: 3 for this machine
        ' and 5 in total shows "3 / 5"; equal counts show just "3". Any failure shows the
        ' localized error text.
        Using oneConnection As SqlConnection = _database.GetNewConnection()
            Try
                oneConnection.Open()
            Catch ex As Exception
                ServerJobsCount = My.Resources.Language.Error_Error
            End Try
            Try
                Dim sqlString As String = "SELECT COUNT(*) AS Total, ISNULL(SUM(CASE WHEN (NULLIF(JOB_FROMMACHINE,'') IS NULL) OR (JOB_FROMMACHINE='#NEW#') OR (JOB_FROMMACHINE=@machine) THEN 1 ELSE 0 END),0) AS Machine FROM JOBLIST WITH (NOLOCK) WHERE ISNULL(JOB_STATE,0)=0"
                Using oneAdapter As New SqlDataAdapter(sqlString, oneConnection)
                    oneAdapter.SelectCommand.Parameters.AddWithValue("@machine", _Machine)
                    Using oneTable As New DataTable
                        oneAdapter.Fill(oneTable)

                        ServerJobsCount = String.Format("{0}", oneTable.Rows(0)(1))
                        ' Total and machine count differ only when other machines hold pending
                        ' rows, and only then is the total appended.
                        If oneTable.Rows(0)(0) <> oneTable.Rows(0)(1) Then
                            ServerJobsCount &= String.Format(" / {0}", oneTable.Rows(0)(0))
                        End If
                    End Using
                End Using
            Catch ex As Exception
                ServerJobsCount = My.Resources.Language.Error_Error
            Finally
                Try
                    oneConnection.Close()
                Catch ex As Exception
                End Try
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Holt die Jobparameter eines nächsten anliegenden Jobs
    ''' </summary>
    ''' <param name="jobParams">Parameter des Jobs</param>
    ''' <returns>0: kein Job oder Fehler, 1: ok</returns>
    Private Function GetJobParams(ByRef jobParams As JobParam) As Integer
        ' Claims and starts one job with three statements on one connection. First it marks the
        ' best eligible row with this machine id, then reads back the top pending row that carries
        ' the id, then sets that row to state 1 with run date, run time and machine. Rows are
        ' ordered by JOB_PRIORITY descending, then JOB_ID. Returns 1 with jobParams filled, or 0
        ' when nothing is found or on any error.
        Dim jobAnzahl As Integer = 0

        Using oneConnection As SqlConnection = _database.GetNewConnection()
            Try
                oneConnection.Open()
            Catch ex As Exception
                Utils.Log(LogLevel.Debug, String.Format("GetJobParams - Connection Error: {0}", ex.Message), Nothing)
                Return 0
            End Try

            Try
                ' Local time from Now; only its HH:mm text enters both queries, as a SQL time
                ' literal.
                Dim utcTimeZone As DateTime = Now()
                ' Erster Schritt: Job reservieren
                Utils.Log(LogLevel.Debug, "Job per SQL für den Server reservieren", Nothing)

                Dim sqlString As String = String.Empty
                sqlString &= "WITH XmlTimer AS ("
                sqlString &= "  SELECT CFG_JOBNAME AS job, CAST(CAST(CFG_VALUE AS TEXT) AS xml) doc"
                sqlString &= "  FROM ConfigValues"
                sqlString &= "  WHERE CFG_NAME='TIMER'"
                sqlString &= ")"

                sqlString &= " UPDATE JOBLIST SET "
                sqlString &= " JOB_FROMMACHINE = @machine "
                ' Only rows that are still pending and not held by another machine can be marked.
                ' The subquery yields a single id, so at most one row changes per call.
                sqlString &= " WHERE JOB_ID=(SELECT TOP 1  [JOB_ID]  FROM JOBLIST WHERE ISNULL(JOB_STATE,0)=0 "
                sqlString &= "   AND ((NULLIF(JOB_FROMMACHINE,'') IS NULL) OR "
                sqlString &= "        (JOB_FROMMACHINE='#NEW#') OR (JOB_FROMMACHINE=@machine)) "
                ' A job is eligible in four cases: it was queued by the timer (JOB_FROMUSER
                ' 'QuateTorServerTimer'), it has no TIMER config row, a Timeframe in its TIMER XML
                ' covers the current weekday and minute, or its TIMER XML holds no Timeframe at
                ' all.
                sqlString &= "  AND (JOB_FROMUSER='QuateTorServerTimer'"
                sqlString &= "       OR NOT EXISTS (SELECT * FROM ConfigValues WHERE CFG_NAME='TIMER' AND CFG_JOBNAME=JOBLIST.JOB_NAME)"
                sqlString &= "	    OR EXISTS (SELECT *"
                sqlString &= "			   FROM XmlTimer CROSS APPLY"
                sqlString &= "               doc.nodes('/QuateTorTimer/Timeframes/Timeframe') X(TimeFrame)"
                sqlString &= "               WHERE job=JOBLIST.JOB_NAME"
                ' Weekday with vbMonday numbers Monday as 1 through Sunday as 7. Example: on a
                ' Wednesday at 14:35 a Timeframe matches when its Weekday is 3 and 14:35 lies
                ' between its StartTime and EndTime, bounds included.
                sqlString &= $"			     AND {DateAndTime.Weekday(Now, vbMonday)}=TimeFrame.value('@Weekday', 'Int')"
                sqlString &= $"				 AND CAST('{utcTimeZone:HH:mm}' AS time) BETWEEN CONVERT(Time,TimeFrame.value('@StartTime', 'VarChar(255)'),101) AND CONVERT(Time,TimeFrame.value('@EndTime', 'VarChar(255)'),101)"
                sqlString &= "              )"
                sqlString &= "        OR NOT EXISTS(SELECT job FROM XmlTimer WHERE job=JOBLIST.JOB_NAME AND doc.exist('/QuateTorTimer/Timeframes/Timeframe')=1)"
                sqlString &= "	   )"
                sqlString &= " ORDER BY JOB_PRIORITY DESC, JOB_ID)"
                Dim command As New SqlCommand(sqlString, oneConnection)
                command.Parameters.AddWithValue("@machine", _Machine)
                command.ExecuteNonQuery()
                ' Blocks the polling thread for 500 ms between marking the row and reading it
                ' back.
                Thread.Sleep(500)

                ' Zweiter Schritt: Anliegende Jobs holen (muss Max 1 Job sein)
                Utils.Log(LogLevel.Debug, "Anliegende Jobs holen", Nothing)
                sqlString = "WITH XmlTimer AS ("
                sqlString &= "  SELECT CFG_JOBNAME AS job, CAST(CAST(CFG_VALUE AS TEXT) AS xml) doc"
                sqlString &= "  FROM ConfigValues"
                sqlString &= "  WHERE CFG_NAME='TIMER'"
                sqlString &= ")"

                ' Same eligibility filter as the marking statement, restricted to rows that carry
                ' this machine id. A pending row marked by this machine in an earlier poll is
                ' therefore found as well.
                sqlString &= "SELECT TOP(1)* FROM JOBLIST WHERE ISNULL(JOB_STATE,0)=0 AND JOB_FROMMACHINE = @machine "
                sqlString &= "  AND (JOB_FROMUSER='QuateTorServerTimer'"
                sqlString &= "       OR NOT EXISTS (SELECT * FROM ConfigValues WHERE CFG_NAME='TIMER' AND CFG_JOBNAME=JOBLIST.JOB_NAME)"
                sqlString &= "	    OR EXISTS (SELECT *"
                sqlString &= "			   FROM XmlTimer CROSS APPLY"
                sqlString &= "               doc.nodes('/QuateTorTimer/Timeframes/Timeframe') X(TimeFrame)"
                sqlString &= "               WHERE job=JOBLIST.JOB_NAME"
                sqlString &= $"			     AND {DateAndTime.Weekday(Now, vbMonday)}=TimeFrame.value('@Weekday', 'Int')"
                sqlString &= $"				 AND CAST('{utcTimeZone:HH:mm}' AS time) BETWEEN CONVERT(Time,TimeFrame.value('@StartTime', 'VarChar(255)'),101) AND CONVERT(Time,TimeFrame.value('@EndTime', 'VarChar(255)'),101)"
                sqlString &= "              )"
                sqlString &= "        OR NOT EXISTS(SELECT job FROM XmlTimer WHERE job=JOBLIST.JOB_NAME AND doc.exist('/QuateTorTimer/Timeframes/Timeframe')=1)"
                sqlString &= "	   )"
                sqlString &= "ORDER BY JOB_PRIORITY DESC , JOB_ID"

                Using oneAdapter As New SqlDataAdapter(sqlString, oneConnection)
                    oneAdapter.SelectCommand.Parameters.AddWithValue("@machine", _Machine)
                    Using oneTable As New DataTable
                        oneAdapter.Fill(oneTable)

                        If oneTable.Rows.Count > 0 Then
                            Utils.Log(LogLevel.Debug, "Job gefunden", Nothing)

                            ' DBNull columns become empty strings through ToString; JOB_ID must
                            ' hold a number for CLng.
                            jobParams.JOB_ID = CLng(oneTable.Rows(0)("JOB_ID"))
                            jobParams.JOB_TYP = oneTable.Rows(0)("JOB_TYP").ToString()
                            jobParams.JOB_NAME = oneTable.Rows(0)("JOB_NAME").ToString()
                            If jobParams.JOB_NAME Is Nothing Then jobParams.JOB_NAME = ""
                            jobParams.JOB_PARAMETER = oneTable.Rows(0)("JOB_PARAMETER").ToString()
                            jobParams.JOB_RETCODE = 0
                            jobParams.JOB_GETDATE = oneTable.Rows(0)("JOB_GETDATE").ToString()
                            If jobParams.JOB_GETDATE Is Nothing Then jobParams.JOB_GETDATE = ""
                            jobParams.JOB_GETTIME = oneTable.Rows(0)("JOB_GETTIME").ToString()
                            If jobParams.JOB_GETTIME Is Nothing Then jobParams.JOB_GETTIME = ""
                            jobParams.JOB_FROMUSER = oneTable.Rows(0)("JOB_FROMUSER").ToString()
                            If jobParams.JOB_FROMUSER Is Nothing Then jobParams.JOB_FROMUSER = ""
                            jobParams.JOB_FROMMACHINE = oneTable.Rows(0)("JOB_FROMMACHINE").ToString()
                            If jobParams.JOB_FROMMACHINE Is Nothing Then jobParams.JOB_FROMMACHINE = ""
                            ' State 1 marks the row as running. The run date uses the current
                            ' culture's short date, the time the 24-hour format.
                            jobParams.JOB_STATE = 1
                            jobParams.JOB_RUNDATE = Format(Now, "Short date")
                            jobParams.JOB_RUNTIME = Format(Now, "HH:mm:ss")

                            ' TOP(1) limits the result, so this is 1 here.
                            jobAnzahl = oneTable.Rows.Count

                            ' Dritter Schritt: Job als gestartet zurückmelden
                            sqlString = ""
                            sqlString &= "UPDATE JOBLIST SET "
                            sqlString &= "JOB_STATE = @state, "
                            sqlString &= "JOB_RUNDATE = @rundate, "
                            sqlString &= "JOB_RUNTIME = @runtime,"
                            sqlString &= "JOB_FROMMACHINE = @machine "
                            sqlString &= "WHERE JOB_ID = @jobid"
                            ' Runs on the same connection. If it throws, the catch logs and
                            ' returns 0 while the row stays pending and marked for this machine,
                            ' so the next poll's read-back finds it again.
                            command = New SqlCommand(sqlString, oneConnection)
                            command.Parameters.AddWithValue("@state", jobParams.JOB_STATE)
                            command.Parameters.AddWithValue("@rundate", jobParams.JOB_RUNDATE)
                            command.Parameters.AddWithValue("@runtime", jobParams.JOB_RUNTIME)
                            command.Parameters.AddWithValue("@machine", _Machine)
                            command.Parameters.AddWithValue("@jobid", jobParams.JOB_ID)
                            command.ExecuteNonQuery()
                        Else
                            Utils.Log(LogLevel.Debug, "Kein Job gefunden", Nothing)
                            jobAnzahl = 0
                        End If
                    End Using
                End Using
            Catch ex As Exception
                Utils.Log(LogLevel.Error, "Fehler beim Finden eines anliegenden Jobs", ex)
                jobAnzahl = 0
            Finally
                Try
                    oneConnection.Close()
                Catch ex As Exception
                End Try
            End Try
        End Using

        Return jobAnzahl
    End Function

    ''' <summary>
    ''' Turns "&lt;:a:&gt;&lt;:b:&gt;" into a single text: removing "&lt;:" gives "a:&gt;b:&gt;",
    ''' mapping ":&gt;" to "|" gives "a|b|", and splitting gives "a", "b" and "". These are joined
    ''' with the separator, so the result ends with a separator, as in "a" newline "b" newline.
    ''' </summary>
    Private Function FormatQuatetorParameter(ByVal jobParameterString As String, ByVal jobParamterSeparator As String) As String
        Dim value As String = ""
        Dim newJobParameters As String = jobParameterString.Replace("<:", "")
        newJobParameters = newJobParameters.Replace(":>", "|")
        Dim p As String() = newJobParameters.Split("|"c)

        Try
            For i As Integer = 0 To p.Length - 1
                ' Parameterformat: value|value|value
                value &= IIf(value.Length = 0, "", jobParamterSeparator) & p(i)
            Next
            Return value
        Catch
            Return ""

        End Try
    End Function

    ''' <summary>
    ''' bearbeiten des aktuellen Jobs
    ''' </summary>
    ''' <param name="jobParams">Daten des Jobs</param>
    ''' <returns>-1 = ok, 1: workdir, 2: job nicht geladen, 3: job nicht gefunden oder defekt</returns>
    Private Function ProcessJob(ByRef jobParams As JobParam) As Long
        ' Shows the job in the main-page fields and creates a numbered work folder under
        ' WORKDIR\JOB\. It then finds JOBPATH\JOB_NAME.dpsjob, loads it, passes in the escaped
        ' parameters and logging ids, and calls Run. Each failure closes the row as failed through
        ' CloseJob and returns 1 (work folder), 2 (load gave Nothing) or 3 (file missing or
        ' actions not loaded). -1 means the job is running.
        Dim workDir As String = ""
        Dim returnValue As Long = 0

        ' The start time is stored as text; CloseJob parses it back with CDate to compute the
        ' duration.
        LastJobDuration = Now
        LastJobTyp = jobParams.JOB_TYP
        LastJobId = jobParams.JOB_ID.ToString
        LastJobParameter = FormatQuatetorParameter(jobParams.JOB_PARAMETER, vbNewLine)
        LastJobName = jobParams.JOB_NAME

        ' Log-Verzeichnis zum JobServer eintragen
        If Not _database.GetConfigValue("WORKDIR", "GLOBAL", workDir, "") Then
            CloseJob(jobParams, False)
            Return 1
        End If
        ' Example: "D:\Data" becomes "D:\Data\JOB\", and CreateJobDir then appends the job id.
        If Not workDir.EndsWith("\") Then workDir &= "\"
        workDir &= "JOB\"       'Main workdir

        ' On success JOB_WORKDIR receives the folder path with a trailing backslash, such as
        ' "D:\Data\JOB\42\".
        If Not CreateJobDir(workDir, jobParams.JOB_ID, jobParams.JOB_WORKDIR) Then
            CloseJob(jobParams, False)
            Return 1
        End If

        ' JobPfad holen
        Dim jobPath As String = ""
        _database.GetConfigValue("JOBPATH", "GLOBAL", jobPath, "")
        ' Same fallback as SystemJobpath: a blank JOBPATH means the program's startup folder.
        If jobPath.Trim().Length = 0 Then
            jobPath = Windows.Forms.Application.StartupPath
        End If
        ' Example: JOBPATH "D:\Jobs" and job name "Daily" give "D:\Jobs\Daily.dpsjob".
        Dim jobFileName As String = Path.Combine(jobPath, jobParams.JOB_NAME & ".dpsjob")

        ' Datei Existiert?
        If Not File.Exists(jobFileName) Then
            Utils.Log(LogLevel.Error, String.Format(My.Resources.Language.Error_JobNotFound, jobFileName), Nothing)
            ServerErrors += 1
            CloseJob(jobParams, False)
            Return 3
        End If

        Job = JobFile.Load(jobFileName, False)

        ' kein Job
        If Job Is Nothing Then
            ServerErrors += 1
            CloseJob(jobParams, False)
            Return 2
        End If

        If Job.HasNotLoadedActions() Then
            Utils.Log(LogLevel.Error, String.Format(My.Resources.Language.Error_JobHasNotLoadedActions, jobFileName), Nothing)
            ServerErrors += 1
            CloseJob(jobParams, False)
            ' The loaded job is parked for disposal and the field cleared, so Timer_Tick turns
            ' polling back on and a later tick disposes it.
            _jobToDispose = Job
            Job = Nothing
            Return 3
        End If

        If Not RunsAsService Then
            ' Clears the view's log box before the new job writes to it; the action is invoked
            ' without a null check, so window mode needs it set.
            ClearLogAction.Invoke()
        End If
        Utils.Log(LogLevel.Information, $"Starte Job {jobParams.JOB_ID} - {jobParams.JOB_TYP}", Nothing)

        ' Copied only now, after CreateJobDir filled JOB_WORKDIR, because Job_Completed and
        ' Job_JobList read this copy.
        _jobParams = jobParams

        ' JobParameter übertragen
        For Each oneParameter In BuildParameterList(jobParams.JOB_PARAMETER)
            ' Each "<:value:>" group of JOB_PARAMETER becomes one positional parameter, in order.
            Job.Parameter.Add(oneParameter)
        Next

        Job.Trigger = ("JOBBOXDB")
        Job.LogFileRename = (False)
        ' Pending log output is flushed before the log file id changes to the job id;
        ' Job_Completed flushes again and sets the id back to "File_Log".
        Utils.FlushLog()
        Utils.LogFileId = CStr(jobParams.JOB_ID)
        Job.LogFileId = CStr(jobParams.JOB_ID)
        Job.GlobalTimeout = _Settings.GlobalTimeout
        ' The row stays in state 1 until Job_Completed closes it with the outcome.
        Job.Run()

        If Not RunsAsService Then
            InvalidateRequerySuggested()
        End If


        Return -1
    End Function


    ''' <summary>
    ''' With no text it scans the command-line arguments; otherwise it scans the given text as one
    ''' argument. Each argument wrapped as a whole in "&lt;:" and ":&gt;" yields one list entry per
    ''' "&lt;:...:&gt;" group, in order. Other arguments yield nothing.
    ''' </summary>
    Private Function BuildParameterList(Optional ByVal parameters As String = "") As List(Of Object)
        Dim oList As New List(Of Object)
        Dim args As String()
        Dim n As Integer, sp0 As Integer

        If parameters Is Nothing OrElse parameters.Length = 0 Then
            ' get parameters from commandline (true)
            args = System.Environment.GetCommandLineArgs()
        Else
            ' ReDim args(1) makes two elements, with index 0 left Nothing. The loop starts at 1,
            ' which in the command-line case also skips the program path.
            ReDim args(1)
            ' get parameters from databasefield (false)
            args(1) = parameters        ' JOB_PARAMETER
        End If
        For param = 1 To UBound(args)
            args(param) = args(param).Trim()
            ' Find all escaped parameter (<: :> pairs) in command line:
            If args(param).StartsWith("<:") And args(param).EndsWith(":>") Then
                n = 1
                Do
                    sp0 = InStr(n, args(param), "<:")
                    If sp0 = 0 Then Exit Do
                    Dim sp1 = InStr(sp0, args(param), ":>")
                    ' Trace for "<:a:><:bc:>": sp0 = 1 and sp1 = 4 give Mid(s, 3, 1) = "a"; n = 6,
                    ' sp0 = 6 and sp1 = 10 give Mid(s, 8, 2) = "bc"; n = 12 finds no further "<:",
                    ' which ends the loop.
                    oList.Add(Mid(args(param), sp0 + 2, sp1 - sp0 - 2))
                    n = sp1 + 2
                Loop
            End If
        Next
        Return oList
    End Function

    ''' <summary>
    ''' Schließen des Jobs (setzen des status und speichern des logs)
    ''' </summary>
    ''' <param name="jobParams">Jobdaten</param>
    ''' <param name="jobOk">false wenn mit fehlern beendet</param>
    Private Sub CloseJob(ByRef jobParams As JobParam, ByVal jobOk As Boolean)
        ' Closes the row as state 2 with the Boolean outcome as return code and the close date and
        ' time. It also completes LastJobDuration, optionally mails a failure report, and deletes
        ' the work folder unless DEBUG is "1". Database errors are swallowed, so the mail and the
        ' cleanup still run.
        jobParams.JOB_RETCODE = jobOk
        jobParams.JOB_STATE = 2
        jobParams.JOB_CLOSEDATE = Format(Now, "Short Date")
        jobParams.JOB_CLOSETIME = Format(Now, "HH:mm:ss")

        ' Example: a job that started 75 seconds ago gets "-" plus the current time plus " (75 s)"
        ' appended to its start text.
        LastJobDuration &= String.Format("-{0} ({1} s)", System.DateTime.Now, DateDiff(DateInterval.Second, CDate(LastJobDuration), Date.Now()))

        ' Eintrag des Jobstatuses in der QuateTor-Datenbank
        Dim sqlString As String = ""
        sqlString &= "UPDATE JOBLIST SET "
        sqlString &= "  JOB_RETCODE = @retcode, "
        sqlString &= "  JOB_STATE = @state, "
        sqlString &= "  JOB_CLOSEDATE = @closedate, "
        sqlString &= "  JOB_CLOSETIME = @closetime "
        sqlString &= "WHERE JOB_ID = @jobid"

        Using oneConnection As SqlConnection = _database.GetNewConnection()
            Try
                oneConnection.Open()
                Dim command As New SqlCommand(sqlString, oneConnection)
                command.Parameters.AddWithValue("@retcode", jobParams.JOB_RETCODE)
                command.Parameters.AddWithValue("@state", jobParams.JOB_STATE)
                command.Parameters.AddWithValue("@closedate", jobParams.JOB_CLOSEDATE)
                command.Parameters.AddWithValue("@closetime", jobParams.JOB_CLOSETIME)
                command.Parameters.AddWithValue("@jobid", jobParams.JOB_ID)
                command.ExecuteNonQuery()
                oneConnection.Close()
            Catch ex As Exception
            Finally
                Try
                    oneConnection.Close()
                Catch ex As Exception
                End Try
            End Try
        End Using

        ' Verschicken von Email bei fehler
        If jobOk = False Then
            Dim sendInfoFlag As String = String.Empty
            _database.GetConfigValue("SENDINFOIFFALSE", "GLOBAL", sendInfoFlag, "")
            ' Only the exact value "1" sends a mail.
            If sendInfoFlag = "1" Then
                SendInfo(jobParams)
            End If
        End If

        ' Löschen des Verzeichnisses des Jobs
        ' Kennwert Debug: Verzeichnisse werden nicht gelöscht
        Dim debugFlag As String = String.Empty
        _database.GetConfigValue("DEBUG", "GLOBAL", debugFlag, "")
        If debugFlag <> "1" Then
            ' JOB_WORKDIR is Nothing or empty for rows closed before CreateJobDir succeeded.
            ' DirectoryInfo throws on such a path, and DeleteJobDir catches that and returns
            ' False.
            DeleteJobDir(jobParams.JOB_WORKDIR)
        End If
    End Sub

    ''' <summary>
    ''' Löscht das Unterverzeichnis des Jobs bei fertigstellung und die
    ''' darin enthaltenen Dateien
    ''' </summary>
    ''' <param name="jobDir">verzeichnis was gelöscht weden soll</param>
    ''' <returns></returns>
    Private Function DeleteJobDir(ByVal jobDir As String) As Boolean
        ' Every file in the tree gets Normal attributes first, because a recursive Delete fails on
        ' read-only files. Returns True also when the folder does not exist, and False on any
        ' error.
        Try
            Dim dirInfo As New DirectoryInfo(jobDir)
            If dirInfo.Exists Then
                For Each oneFile In dirInfo.GetFiles("*", SearchOption.AllDirectories)
                    oneFile.Attributes = FileAttributes.Normal
                Next
                dirInfo.Delete(True)
            End If
            Return True
        Catch ex As Exception
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Creates workDir plus jobId, or the first free variant with " (n)" appended, and returns the
    ''' path with a trailing backslash through jobDir. Example: if "...\JOB\42" exists, "...\JOB\42
    ''' (1)" is tried next. After "(100)" is also taken, jobDir stays empty and the result is False.
    ''' </summary>
    Private Function CreateJobDir(ByVal workDir As String, ByVal jobId As String, ByRef jobDir As String) As Boolean
        Dim workingDir As String = workDir
        Dim dirInfo As DirectoryInfo
        Dim postID As Long = 0
        Dim id As String = ""

        jobDir = ""
        If Right(workingDir, 1) <> "\" Then workingDir &= "\"
        workingDir &= jobId     ' add JOBID

        Do While True
            dirInfo = New DirectoryInfo(workingDir & id)
            If dirInfo.Exists = False Then
                dirInfo.Create()
                jobDir = workingDir & id & "\"
                Exit Do
            End If

            ' Endlose Schleife verhindern
            If postID = 100 Then Exit Do

            postID += 1
            id = String.Format(" ({0})", postID)
        Loop

        Return Not String.IsNullOrEmpty(jobDir)
    End Function

    ''' <summary>
    ''' Abarbeitung des Jobs ist abgeschlossen
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Job_Completed(ByVal sender As Object,
                              ByVal e As QuateTor.CompletedEventArgs) Handles Job.Completed
        ' Closes the row, as failed when the job was cancelled or reported an error, and copies
        ' static variables back into the persisted store. It then parks the job for disposal and
        ' restores the default log id. Last it exits when a close is pending, completes a pending
        ' stop, or turns polling back on.
        If e.Cancelled Or e.Error IsNot Nothing Then
            CloseJob(_jobParams, False)
            ServerErrors += 1
            ' Logged through the job's run context after CloseJob, so the message goes into the
            ' job's own log.
            Job.RunContext.Log(LogLevel.Error, String.Format(My.Resources.Language.Error_ExecuteJob, _jobParams.JOB_NAME))
        Else
            CloseJob(_jobParams, True)
        End If


        ' persistente QuateTor-Variablen aktualisieren
        Dim variables = From v In QuateTorSettings.VariableGetList() Where v.Static Select v.Key
        For Each sKey In variables
            Dim value = Job.RunContext.Variable.[Get](sKey)
            If value IsNot Nothing Then
                ' aktuellen Wert in die persistenten QuateTor-Variablen übernehmen
                QuateTorSettings.Variable(sKey) = value.ToString
            Else
                ' sollte eigentlich nicht mehr vorkommen, leeren für den Fall
                QuateTorSettings.Variable(sKey) = ""
            End If
        Next

        ' Ende des Jobs in der GUI ausgeben
        Job.RunContext.Log(LogLevel.Information, "")

        ' Freigeben des Jobs
        _jobToDispose = Job
        ' Clearing the field lets polling resume; the object itself is disposed on a later tick in
        ' Timer_Tick.
        Job = Nothing

        If Not RunsAsService Then
            InvalidateRequerySuggested()
        End If

        Utils.FlushLog()
        Utils.LogFileId = "File_Log"


        ProgressJob = 0
        ProgressColor = _progressColorWait

        ' Server wurde während der Abarbeitung beendet
        If True = _close Then
            ' _close was set by StopServerOnExit, so the window is closed now and polling stays
            ' off.
            MenuExitCommand.Execute(Nothing)
            Return
        End If

        ' Compared as True = _stopped, so Nothing counts as not stopped. A StopServer call made
        ' during the job shuts the timers down here.
        If True = _stopped Then
            TimerLookForJobs.Stop()
            JobTimer.IsEnabled = False
            Message = My.Resources.Language.Msg_Status_Stop
        Else
            ' Timer JobAbrufen
            TimerLookForJobs.IsEnabled = True
        End If
    End Sub

    ''' <summary>
    ''' Zwischenspeichern der Benutzervariablen für den JobServer zwischen den Schritten
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Job_JobList(ByVal sender As Object,
                            ByVal e As JobListEventArgs) Handles Job.JobList
        ' WORKDIR is added first, then each persisted variable is added or overwritten. A
        ' persisted variable named WORKDIR would therefore replace the job folder.
        e.VariablesUser.Add("WORKDIR", _jobParams.JOB_WORKDIR)

        For Each v In QuateTorSettings.VariableGetList()
            If Not e.VariablesUser.ContainsKey(v.Key) Then
                e.VariablesUser.Add(v.Key, v.Value)
            Else
                e.VariablesUser(v.Key) = v.Value
            End If
        Next
    End Sub

    ''' <summary>
    ''' Aktuelle Fortschrittsanzeige aufgrund der Steps setzen
    ''' </summary>
    ''' <param name="sender">Absender</param>
    ''' <param name="e">Paramter</param>
    Private Sub Job_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles Job.ProgressChanged
        ' Kept within 0..100: for example -5 becomes 0, 42 stays 42 and 150 becomes 100.
        If e.ProgressPercentage <= 0 Then ' kein Fortschritt
            ProgressJob = 0
        ElseIf e.ProgressPercentage <= 100 Then ' Progress zwischen 0 und 100%
            ProgressJob = e.ProgressPercentage
        Else ' Progress größer 100%
            ProgressJob = 100
        End If
    End Sub

    ''' <summary>
    ''' Lesen der Laufoptionen aus den Einstellungen
    ''' </summary>
    Private Sub ReadOptions()
        ' Migration der Optionen, siehe
        ' http://stackoverflow.com/questions/1798820/vb-net-upgrade-application-settings
        If My.Settings.UpdateRequired Then
            ' Runs only while UpdateRequired is set. The cleared flag is saved the next time
            ' WriteOptions calls My.Settings.Save.
            My.Settings.Upgrade()
            My.Settings.UpdateRequired = False
        End If
        ' Loads the stored language into the options that the constructor then uses to set the
        ' thread cultures.
        Options.Environment.General.Language = My.Settings.Language
    End Sub

    ''' <summary>
    ''' Schreiben der Optionen
    ''' </summary>
    Public Sub WriteOptions()
        ' schreiben der Sprache
        My.Settings.Language = Options.Environment.General.Language

        ' Einstellungen speichern
        My.Settings.Save()
    End Sub

    Public Function GetListofQuateTorTimer() As List(Of QuateTor.JobTimer.QuateTorTimer)
        ' A separate TimerList is built on each call, so it reads current data without touching
        ' the list that JobTimer_Tick uses.
        Dim timerList As New QuateTor.JobTimer.TimerList(_database, _Machine)
        Return timerList.GetTimerList(True, Nothing)
    End Function

    Public Sub JobTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles JobTimer.Tick
        Me.JobTimer.IsEnabled = False ' stoppt den prüfunggang, da er länger als ein intervall dauert

        ' Dereferences _jobTimerlist, so this must not run before StartServerOnce or
        ' OptionsChanged has built the list.
        _jobTimerlist.Tick(Now)

        Me.JobTimer.IsEnabled = True ' Timer wieder starten
    End Sub

    ''' <summary>
    ''' Versturg: Sendet Informationen per Mail
    ''' </summary>
    ''' <returns></returns>
    ''' <param name="jobparams">Jobdaten</param>
    ''' <remarks></remarks>
    Private Function SendInfo(ByVal jobparams As JobParam) As Boolean
        ' Builds a failure mail. The subject carries the job id; the body holds id, return code,
        ' name, numbered parameters and the last 50 lines of the job log. It is sent to
        ' MAIL_ADMINADDRESS using the GLOBAL config entries. jobDir stays empty, so every mail log
        ' line goes to WORKDIR\JobServer.Log.
        Dim jobName As String = "GLOBAL"
        Dim jobDir As String = String.Empty

        Try
            ' Ermittelt wo der Log steht
            Dim logDataPath As String = GetLog(jobparams.JOB_WORKDIR)

            ' init der MailMessage
            Dim mailSubject As String = String.Format(My.Resources.Language.Send_Subject, jobparams.JOB_ID)
            Dim mailText As StringBuilder = New StringBuilder()

            ' ------------------------------------------
            ' reading last 50 Lines from log
            Dim logLines As List(Of String) = ReadLinesAtEnd(logDataPath, 50)
            With mailText
                .AppendLine(String.Format(My.Resources.Language.Send_Job, jobparams.JOB_ID))
                .AppendLine(String.Format(My.Resources.Language.Send_RetCode, jobparams.JOB_RETCODE))
                .AppendLine(String.Format(My.Resources.Language.Send_JobName, jobparams.JOB_NAME))
                Dim counter = 0
                For Each jParameter In BuildParameterList(jobparams.JOB_PARAMETER)
                    counter += 1
                    .AppendLine(String.Format(My.Resources.Language.Send_Parameter, counter.ToString, jParameter.ToString))
                Next
                .AppendLine(String.Empty)
                .AppendLine(My.Resources.Language.Send_LastLine)
                For Each line In logLines
                    .AppendLine(line)
                Next
            End With

            ' ------------------------------------------
            ' lesen der E-Mail-Empfänger-Adresse:
            Dim mailRecipient As String = ""
            ' A missing address is only logged and SendMail still runs. If the address is empty,
            ' MailMessage rejects it, and SendMail logs that and returns False.
            If Not _database.GetConfigValue("MAIL_ADMINADDRESS", jobName, mailRecipient, "") Then
                WriteEmailLog(My.Resources.Language.Send_NoMailAdress, 1, jobDir)
            End If

            ' ------------------------------------------
            ' Senden der Email
            Return SendMail(mailSubject, mailText.ToString, mailRecipient, False, jobName, 1, jobDir, logDataPath)

        Catch ex As Exception
            ' Fehlermeldung in Logdatei
            WriteEmailLog(ex.Message, 1, jobDir)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Read the last X lines of a logfile
    ''' </summary>
    ''' <param name="filename">Document to read from</param>
    ''' <param name="linesToRead">Read the last x lines</param>
    ''' <returns>list of lines or a error message</returns>
    Private Function ReadLinesAtEnd(ByVal filename As String, ByVal linesToRead As Integer) As List(Of String)
        ' Returns at most the last linesToRead lines, read with the system default encoding.
        ' Example: 120 lines with 50 requested skips 70; 30 lines are returned whole. A missing
        ' file or read error yields one message line.
        Dim lines As List(Of String) = New List(Of String)
        Try
            If File.Exists(filename) Then

                Dim allLines() As String = IO.File.ReadAllLines(filename, System.Text.Encoding.Default)
                ' is document is smaler
                If allLines.Length < linesToRead Then
                    lines = allLines.ToList
                Else
                    Dim skipCount As Long = allLines.Length - linesToRead
                    lines = allLines.ToList.Skip(CInt(skipCount)).ToList()
                End If
            Else
                lines.Add(String.Format("Logfile '{0}' not found.", filename))
            End If
        Catch ex As Exception
            lines.Add(String.Format("Error reading logfile '{0}': {1}", filename, ex.Message))
        End Try
        Return lines
    End Function

    ''' <summary>
    ''' Sendet Email
    ''' </summary>
    ''' <returns></returns>
    ''' <param name="mailSubject">Mailbetreff</param>
    ''' <param name="mailBody">Mailnachricht</param>
    ''' <param name="mailRecipient">Empfänger</param>
    ''' <param name="mailIsHtml">HTML-Format</param>
    ''' <param name="jobName">Name des Jobs</param>
    ''' <param name="tabCount">Einrückzeichenanzahl im Log</param>
    ''' <param name="jobDir">Jobverzeichnis</param>
    ''' <param name="logfile"></param>
    ''' <remarks></remarks>
    Private Function SendMail(ByVal mailSubject As String, ByVal mailBody As String,
                              ByVal mailRecipient As String, ByVal mailIsHtml As Boolean,
                              ByVal jobName As String, ByVal tabCount As Long, ByVal jobDir As String,
                              ByVal logfile As String) As Boolean
        ' Reads the sender and the server, both required, for the given config job name; if either
        ' is missing it logs and returns False. User and password are optional, the port defaults
        ' to "25", and the SSL flag defaults to "0", where any other value turns SSL on. It logs
        ' the settings, attaches the log file if present and sends. Exceptions, including a
        ' non-numeric port in CInt, are logged and give False.
        Dim client As SmtpClient = Nothing
        Dim mail As MailMessage = Nothing

        Dim mailSender As String = ""
        Dim smtpServer As String = ""
        Dim smtpUser As String = ""
        Dim smtpPwd As String = ""
        Dim smtpPort As String = ""
        Dim smtpSsl As String = ""

        ' Init der Email
        WriteEmailLog("Start ", tabCount, jobDir)

        ' lesen der Absenderadresse:
        _database.GetConfigValue("MAIL_SENDER", jobName, mailSender, "")
        If mailSender = "" Then
            WriteEmailLog("Fehler: Absenderadresse konnte nicht ermittelt werden!", tabCount, jobDir)
            Return False
        End If

        ' lesen des Servers:
        _database.GetConfigValue("MAIL_SMTP", jobName, smtpServer, "")
        If smtpServer = "" Then
            WriteEmailLog("Fehler: SMTP-Servername konnte nicht ermittelt werden!", tabCount, jobDir)
            Return False
        End If

        ' lesen Username, Password
        _database.GetConfigValue("MAIL_SMTP_USER", jobName, smtpUser, "")
        _database.GetConfigValue("MAIL_SMTP_PWD", jobName, smtpPwd, "")

        ' lesen von Port und SSL
        _database.GetConfigValue("MAIL_SMTP_PORT", jobName, smtpPort, "25")
        _database.GetConfigValue("MAIL_SMTP_SSL", jobName, smtpSsl, "0")

        ' Info in Logfile
        WriteEmailLog("E-Mailabsender: " & mailSender, tabCount, jobDir)
        WriteEmailLog("E-Mailempfänger: " & mailRecipient, tabCount, jobDir)
        WriteEmailLog("E-Mailbetreff: " & mailSubject, tabCount, jobDir)
        WriteEmailLog("SMTP Server: " & smtpServer, tabCount, jobDir)
        WriteEmailLog("SMTP User: " & smtpUser, tabCount, jobDir)

        ' Init und Senden von Email:
        Try
            ' Generieren der Nachricht
            mail = New MailMessage(mailSender, mailRecipient) With {
                    .Subject = mailSubject,
                    .IsBodyHtml = mailIsHtml,
                    .Body = mailBody
                }

            ' hinzufügen der Logdatei (aktuelles Verzeichnis)
            If File.Exists(logfile) Then
                ' The attachment's MIME dates copy the file's creation, last-write and last-access
                ' times.
                Dim mailAttachment As Attachment = New Attachment(logfile, "application/octet-stream")
                Dim disposition As System.Net.Mime.ContentDisposition = mailAttachment.ContentDisposition
                disposition.CreationDate = File.GetCreationTime(logfile)
                disposition.ModificationDate = File.GetLastWriteTime(logfile)
                disposition.ReadDate = File.GetLastAccessTime(logfile)
                mail.Attachments.Add(mailAttachment)
            End If

            ' NetworkCredential Object initialisieren und aufsetzen:
            client = New SmtpClient(smtpServer, CInt(smtpPort)) With {
                    .DeliveryMethod = SmtpDeliveryMethod.Network,
                    .Credentials = New System.Net.NetworkCredential(smtpUser, smtpPwd),
                    .EnableSsl = Not smtpSsl.Equals("0")
                }

            'eMail versenden
            client.Send(mail)
        Catch e As Exception
            ' Fehler Meldung
            WriteEmailLog("Fehler beim Emailversand: " & e.Message, tabCount, jobDir)
            Return False
        Finally
            ' Disposing the message also disposes its attachment, which releases the log file.
            If mail IsNot Nothing Then mail.Dispose()
            If client IsNot Nothing Then client.Dispose()
        End Try

        WriteEmailLog("Ende - OK ", tabCount, jobDir)
        Return True
    End Function

    ''' <summary>
    ''' Schreibt in das Logfile
    ''' </summary>
    ''' <param name="msg"></param>
    ''' <param name="tabCount"></param>
    ''' <param name="jobDir"></param>
    ''' <returns></returns>
    Private Function WriteEmailLog(ByVal msg As String, ByVal tabCount As Long, ByVal jobDir As String) As Boolean
        ' Appends one line: the timestamp, five spaces per tabCount, then the message. With an
        ' empty jobDir the file is WORKDIR\JobServer.Log. Otherwise it is WORKDIR\log\ plus the
        ' last folder name of jobDir plus ".log", the message is prefixed with the calling method,
        ' and with LOGTODATABASE "1" it also goes to JOBLOG. Returns False when WORKDIR cannot be
        ' read or on any error.
        Dim log As String = ""
        Dim logDir As String = ""
        Dim date2 As String = Format(Now, "dd.MM.yyyy HH:mm:ss").ToString()
        Dim logOption As String = ""

        Try
            If _database.GetConfigValue("WORKDIR", "GLOBAL", logDir, "") = False Then Return False
            If logDir.EndsWith("\") = False Then logDir &= "\"
            If jobDir = "" Then
                log = logDir & "JobServer.Log"
            Else
                logDir &= "\log\"
                If jobDir.EndsWith("\") Then
                    jobDir = jobDir.Substring(0, jobDir.Length - 1)
                End If
                ' Example: "D:\Data\JOB\42\" loses its trailing backslash, InStrRev finds the last
                ' remaining one, and Right keeps "42", so the file is "42.log".
                log = logDir & Right(jobDir, jobDir.Length - InStrRev(jobDir, "\")) & ".log"

                ' get variables from CODE and METHOD
                msg = GetCalledMethodName() + msg

                ' log to database
                If (_database.GetConfigValue("LOGTODATABASE", "GLOBAL", logOption, "")) Then
                    If (logOption = "1") Then
                        ' The log name without extension is passed as the integer job id. A name
                        ' that is not numeric, such as "42 (1)", makes the conversion throw, which
                        ' ends the whole call with False before the file is written.
                        If (Write2DbLog(Path.GetFileNameWithoutExtension(log), msg) = False) Then
                            ' log to database failed, do nothing for now
                        End If
                    End If
                End If
            End If

            ' FileMode.Append creates the file when it does not exist yet.
            Dim logStream As FileStream = New FileStream(log, FileMode.Append)
            Dim sw As New StreamWriter(logStream)
            ' Example: tabCount 1 puts five spaces between the timestamp and the message.
            msg = date2 & Space(5 * tabCount) & msg
            sw.WriteLine(msg)
            sw.Close()

            Return True
        Catch
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Get the Methodname and Classname for log 
    ''' </summary>
    ''' <returns>Name of executing method</returns>
    Private Function GetCalledMethodName() As String
        Dim name As String = ""
        Try
            ' Frame 2 skips this method and WriteEmailLog, so it names WriteEmailLog's caller,
            ' e.g. 'SendMail (QuateTorServerLib) '. Any failure gives an empty prefix.
            Dim st As StackFrame = New StackFrame(2, False)
            Dim methodName As String = st.GetMethod().Name
            Dim className As String = st.GetMethod().DeclaringType.Name
            name = methodName + " (" + className + ") "
        Catch
        End Try
        Return name
    End Function

    ''' <summary>
    ''' insert a message into saved jod in database
    ''' </summary>
    ''' <param name="jobId">jobID as int</param>
    ''' <param name="msg">logmessage (varchar)</param>
    ''' <returns></returns>
    Private Function Write2DbLog(ByVal jobId As Integer, ByVal msg As String) As Boolean
        ' True only when exactly one row was inserted; a failed open or insert gives False, and a
        ' null message is stored as empty text.
        Using oneConnection As SqlConnection = _database.GetNewConnection()
            Try
                oneConnection.Open()
                Dim sqlString As String = "INSERT INTO JOBLOG( JOB_ID, JOB_LOGMSG) VALUES(@jobid, @msg)"
                Dim command As New SqlCommand(sqlString, oneConnection)
                command.Parameters.AddWithValue("@jobid", jobId)
                command.Parameters.AddWithValue("@msg", If(msg, String.Empty))
                If command.ExecuteNonQuery() <> 1 Then Return False
            Catch ex As Exception
                Return False
            Finally
                Try
                    oneConnection.Close()
                Catch ex As Exception
                End Try
            End Try
        End Using
        Return True
    End Function

    ''' <summary>
    ''' holt pfad mit log
    ''' </summary>
    ''' <param name="jobDir">verzeichnis mit jobdatei</param>
    ''' <returns>string pfad zur log-datei</returns>
    Private Function GetLog(ByVal jobDir As String) As String
        ' Returns empty when WORKDIR cannot be read; ReadLinesAtEnd reports an empty path as not
        ' found, and SendMail attaches nothing. With no jobDir the path is WORKDIR\JobServer.Log.
        ' Otherwise the current job's .dpslog, named by its LogFileId in the shared log folder, is
        ' preferred. With no job or no such file, WORKDIR\log\ plus the job folder's name plus
        ' ".log" is used.
        Dim logDir As String = String.Empty
        If Not _database.GetConfigValue("WORKDIR", "GLOBAL", logDir, "") Then Return String.Empty
        Dim log As String = String.Empty
        If jobDir = "" Then
            log = Path.Combine(logDir, "JobServer.Log")
        Else
            ' New file path (as of QuateTor 2.0.1.13041)
            If Job IsNot Nothing Then
                log = Path.Combine(
                    Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
                    "SOLROTIA Software", "QuateTor Server", "log",
                    Job.LogFileId & ".dpslog"
                )
            End If
            If String.IsNullOrEmpty(log) OrElse Not File.Exists(log) Then
                ' Fallback (old behaviour up to 2.0.1.13040)
                logDir = Path.Combine(logDir, "log")
                log = Path.Combine(logDir, New DirectoryInfo(jobDir).Name & ".log")
            End If
        End If
        Return log
    End Function

End Class
