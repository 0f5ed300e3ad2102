Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports SOLROTIA.FrameWork.Common.SOLROTIATools
Imports Xunit

''' <summary>
''' The job server as the service runs it: its licence check refuses, and behind it (as once licensed)
''' QuateTorServerLib's own polling claims the queued JOBLIST rows, runs their jobs and closes them, and
''' its job timer queues a timed job; a failed job is mailed; the options dialog saves the settings. SQL Server is the stand-in, in-process on a free port.
''' </summary>
Public Class ServerTests
    Implements IDisposable

    Private Const Instance As String = "ServerTests"
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "server-tests-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _sql As New Global.SqlServer.TdsServer(0, Path.Combine(_dir, "data"))
    ' The server's own way to its settings file, <instance>.config.
    Private ReadOnly _config As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SOLROTIA Software\QuateTor Server", Instance & ".config")

    Public Sub New()
        _sql.Start()
        Directory.CreateDirectory(Path.GetDirectoryName(_config))
        File.WriteAllText(_config, $"<?xml version=""1.0"" encoding=""utf-8""?><configuration><appSettings><add key=""Server"" value=""127.0.0.1,{_sql.Port}"" /><add key=""Database"" value=""Jobs"" /><add key=""User"" value=""sa"" /><add key=""Password"" value="""" /><add key=""License"" value="""" /></appSettings></configuration>")
        Dim ex As Exception = Nothing
        Assert.Equal(Database.Result.OK, Database.Create($"127.0.0.1,{_sql.Port}", "Jobs", False, "sa", "", Database.SolrotiaTool.Server, ex))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _sql.Stop()
        SqlConnection.ClearAllPools()
        File.Delete(_config)
        Try
            Directory.Delete(_dir, True)
        Catch
        End Try
    End Sub

    Private Function Query(sql As String) As DataTable
        Using cn As New SqlConnection($"Data Source=127.0.0.1,{_sql.Port};User ID=sa;Password=;Initial Catalog=Jobs"), da As New SqlDataAdapter(sql, cn)
            Dim dt As New DataTable
            da.Fill(dt)
            Return dt
        End Using
    End Function

    ''' <summary>A job writing "trigger parameter" lines, one per job parameter, to out.txt; with fail, a step that throws.</summary>
    Private Sub Job(name As String, Optional fail As Boolean = False)
        Dim steps = "<Action><ID>1</ID><Parent></Parent><Title>Each</Title><Enabled>True</Enabled><IgnoreError>False</IgnoreError><AssemblyName>QuateTor.Actions.Common</AssemblyName><ActionType>ForEachList</ActionType><ActionGuid>{67AFFEBA-22BB-4D7B-936D-ECCE76C3DB9E}</ActionGuid><Properties><Liste>%PARAMETER%</Liste><Variable>%P%</Variable></Properties></Action>" &
            $"<Action><ID>2</ID><Parent>1</Parent><Title>Write</Title><Enabled>True</Enabled><IgnoreError>False</IgnoreError><AssemblyName>QuateTor.Actions.Common</AssemblyName><ActionType>WriteFile</ActionType><ActionGuid>{{6426B5EC-DA7D-469E-9CD3-63A91269747B}}</ActionGuid><Properties><FilePath>{Path.Combine(_dir, "out.txt")}</FilePath><Text>%TRIGGER% %P%</Text><Append>True</Append><LineBreak>True</LineBreak></Properties></Action>"
        If fail Then steps = "<Action><ID>3</ID><Parent></Parent><Title>Fail</Title><Enabled>True</Enabled><IgnoreError>False</IgnoreError><AssemblyName>QuateTor.Actions.Common</AssemblyName><ActionType>ThrowError</ActionType><ActionGuid>{76B06198-314F-4D6A-AA22-057EBDE72ADE}</ActionGuid><Properties><Message>broken</Message></Properties></Action>"
        File.WriteAllText(Path.Combine(_dir, "jobs", name & ".dpsjob"), $"<?xml version=""1.0"" encoding=""UTF-8""?><SOLROTIAJob JobName="""" Culture=""en-US"" Version=""7"">{steps}</SOLROTIAJob>")
    End Sub

    ''' <summary>Queues three jobs and a due timer, sees the licence check refuse, then starts the server behind it.</summary>
    Private Function StartServer(Optional interval As String = "500") As QuateTor.QuateTorServerLib
        Directory.CreateDirectory(Path.Combine(_dir, "jobs"))
        Job("Stamp") : Job("Timed") : Job("Broken", True)
        ' The global values as the options dialog writes them.
        Dim db As New QuateTor.QuateTorDatabase(New QuateTor.QuateTorServerSettings(Instance))
        db.SetConfigValue("WORKDIR", "GLOBAL", Path.Combine(_dir, "work"))
        db.SetConfigValue("JOBPATH", "GLOBAL", Path.Combine(_dir, "jobs"))
        db.SetConfigValue("TIMERINTERVALL", "GLOBAL", interval)
        ' A timer due every minute since 2020 for Timed, as the timer editor saves it.
        db.SetConfigValue("TIMER", "Timed", "<QuateTorTimer><Timer Starttime=""01/01/2020 00:00:00"" Every=""1"" Repeat=""3"" Parameter=""&lt;:tick:&gt;"" Machine="""" /></QuateTorTimer>")
        Query("INSERT INTO JOBLIST (JOB_TYP, JOB_NAME, JOB_PARAMETER, JOB_FROMUSER, JOB_STATE, JOB_PRIORITY) VALUES ('CUST', 'Stamp', '<:one:><:two:>', 'me', 0, 5), ('CUST', 'Broken', '', 'me', 0, 1), ('CUST', 'Missing', '', 'me', 0, 1)")

        Dim server As New QuateTor.QuateTorServerLib(Instance, True)
        Dim licensed = GetType(QuateTor.QuateTorServerLib).GetMethod("IsLicenseValid", BindingFlags.NonPublic Or BindingFlags.Instance)
        Assert.False(CBool(licensed.Invoke(server, Nothing)))

        ' Behind the check, as Service.OnStart goes on once licensed.
        Assert.True(server.StartServerOnce())
        Return server
    End Function

    Private Shared Sub StopServer(server As QuateTor.QuateTorServerLib)
        For Each timerName In {"TimerLookForJobs", "JobTimer"}
            CType(GetType(QuateTor.QuateTorServerLib).GetProperty(timerName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(server), QuateTor.ServerTimer).Stop()
        Next
    End Sub

    <Fact>
    Public Sub TimerQueuesItsDueJobForAnyMachine()
        Dim server = StartServer()
        StopServer(server)
        Dim timed = Query("SELECT JOB_TYP, JOB_PARAMETER, JOB_PRIORITY, JOB_FROMMACHINE FROM JOBLIST WHERE JOB_NAME = 'Timed' AND JOB_FROMUSER = 'QuateTorServerTimer'")
        Assert.Equal("CUST <:tick:> 999 ", String.Join(" ", timed.Rows.Cast(Of DataRow).Single().ItemArray))
    End Sub

    ''' <summary>Waits until the four jobs of StartServer (or count jobs) are closed, then stops the server.</summary>
    Private Function WaitForJobs(server As QuateTor.QuateTorServerLib, Optional count As Integer = 4) As DataTable
        Dim rows As DataTable = Nothing
        For i = 1 To 150
            rows = Query("SELECT JOB_NAME, JOB_FROMUSER, JOB_STATE, JOB_RETCODE FROM JOBLIST ORDER BY JOB_ID")
            If rows.Rows.Count = count AndAlso rows.Rows.Cast(Of DataRow).All(Function(r) r("JOB_STATE").ToString = "2") Then Exit For
            Threading.Thread.Sleep(200)
        Next
        StopServer(server)
        Return rows
    End Function

    <Fact>
    Public Sub QueuedAndTimedJobsArePickedUpRunAndClosed()
        Dim rows = WaitForJobs(StartServer())

        Dim states = rows.Rows.Cast(Of DataRow).Select(Function(r) $"{r("JOB_NAME")} {r("JOB_FROMUSER")} {r("JOB_STATE")} {r("JOB_RETCODE")}").ToList()
        Assert.Equal({"Stamp me 2 True", "Broken me 2 False", "Missing me 2 False", "Timed QuateTorServerTimer 2 True"}, states)
        ' The timer's row, queued before the first poll with priority 999, is claimed first (ORDER BY JOB_PRIORITY DESC).
        Assert.Equal({"JOBBOXDB tick", "JOBBOXDB one", "JOBBOXDB two"}, File.ReadAllLines(Path.Combine(_dir, "out.txt")))
        ' Each job's work folder WORKDIR/JOB/<id> is gone after the job.
        Assert.Empty(Directory.GetFileSystemEntries(Path.Combine(_dir, "work", "JOB")))
    End Sub

    <Fact>
    Public Sub FailedJobIsMailedToTheAdmin()
        Dim smtp As New SmtpListener()
        ' The mail settings as global values, the server pointed at the listener.
        Dim db As New QuateTor.QuateTorDatabase(New QuateTor.QuateTorServerSettings(Instance))
        db.SetConfigValue("SENDINFOIFFALSE", "GLOBAL", "1")
        db.SetConfigValue("MAIL_ADMINADDRESS", "GLOBAL", "admin@example.org")
        db.SetConfigValue("MAIL_SENDER", "GLOBAL", "server@example.org")
        db.SetConfigValue("MAIL_SMTP", "GLOBAL", "127.0.0.1")
        db.SetConfigValue("MAIL_SMTP_PORT", "GLOBAL", smtp.Port.ToString())
        ' The server's own logging, from its QuateTor.Server.exe.config (the test runner reads the engine's NLog.config).
        NLog.LogManager.Configuration = New NLog.Config.XmlLoggingConfiguration(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "QuateTor.Server.exe.config"))
        Dim server = StartServer()
        smtp.Wait(30000)
        WaitForJobs(server)
        Dim brokenId = Query("SELECT JOB_ID FROM JOBLIST WHERE JOB_NAME = 'Broken'").Rows(0)(0)
        Assert.Equal({"admin@example.org"}, smtp.Recipients)
        Dim mail = smtp.Data.ToString()
        Assert.Contains($"Subject: QuateTor Server: Fehler im Job {brokenId}", mail)
        ' The job's log, found where the server's logging writes it, goes with the mail.
        Assert.Contains($"name={brokenId}.dpslog", mail)
    End Sub

    ''' <summary>The options dialog, opened as the start window opens it: its global page is read from the database, edited and saved with OK.</summary>
    <Fact>
    Public Sub OptionsFormSavesTheSettings()
        Directory.CreateDirectory(Path.Combine(_dir, "jobs"))
        Using form As New QuateTor.OptionsForm(New QuateTor.QuateTorServerSettings(Instance), Environment.MachineName)
            form.Show()
            Dim control = Function(name As String) form.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
            Dim tree = CType(control("tvOptions"), TreeView)
            tree.SelectedNode = tree.Nodes("nodeRuntime").Nodes("nodeRuntimeGlobal")
            CType(control("txtJobpath"), TextBox).Text = Path.Combine(_dir, "jobs")
            CType(control("txtTimerintervall"), NumericUpDown).Value = 2
            CType(control("txtGlobalTimeout"), TextBox).Text = "90"
            CType(control("cmdOK"), Button).PerformClick()
            Assert.Equal(DialogResult.OK, form.DialogResult)
        End Using
        Dim settings As New QuateTor.QuateTorServerSettings(Instance)
        Assert.Equal(90, settings.GlobalTimeout)
        Dim interval = "", jobPath = ""
        Dim db As New QuateTor.QuateTorDatabase(settings)
        db.GetConfigValue("TIMERINTERVALL", "GLOBAL", interval, "")
        db.GetConfigValue("JOBPATH", "GLOBAL", jobPath, "")
        Assert.Equal({"2000", Path.Combine(_dir, "jobs")}, {interval, jobPath})
        ' A second showing that only ticks Debug on the global page writes DEBUG as well.
        Using form As New QuateTor.OptionsForm(New QuateTor.QuateTorServerSettings(Instance), Environment.MachineName)
            form.Show()
            Dim control = Function(name As String) form.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
            Dim tree = CType(control("tvOptions"), TreeView)
            tree.SelectedNode = tree.Nodes("nodeRuntime").Nodes("nodeRuntimeGlobal")
            CType(control("chkDebug"), CheckBox).Checked = True
            CType(control("cmdOK"), Button).PerformClick()
        End Using
        Dim debug = ""
        db.GetConfigValue("DEBUG", "GLOBAL", debug, "")
        Assert.Equal("1", debug)
        settings.Password = "Pässwört" : settings.Save()
        Assert.Equal("Pässwört", New QuateTor.QuateTorServerSettings(Instance).Password)
    End Sub

    ''' <summary>A click on the name or value header of the variables grid, handled as the .NET grid reports it (row -1;
    ''' Mono's grid reports no cell click for a header), leaves the dialog working.</summary>
    <Fact>
    Public Sub OptionsFormVariablesHeaderClickDoesNotThrow()
        Using form As New QuateTor.OptionsForm(New QuateTor.QuateTorServerSettings(Instance), Environment.MachineName)
            form.Show()
            Dim tree = CType(form.GetType().GetProperty("tvOptions", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), TreeView)
            tree.SelectedNode = tree.Nodes("nodeRuntime").Nodes("nodeRuntimeLocal")
            Dim grid = CType(form.GetType().GetProperty("dgvVariables", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), DataGridView)
            Dim click = form.GetType().GetMethod("dgvVariables_CellClick", BindingFlags.NonPublic Or BindingFlags.Instance)
            click.Invoke(form, {grid, New DataGridViewCellEventArgs(0, -1)})
            click.Invoke(form, {grid, New DataGridViewCellEventArgs(1, -1)})
        End Using
    End Sub

    ''' <summary>Window mode: the start offers the trial, which has run out, then the register dialog; the
    ''' Register menu command opens it again. Each time the key typed in is refused and no licence is stored.</summary>
    <Fact>
    Public Sub RegisterDialogRefusesTheKeyAtStartAndFromTheMenu()
        Dim seen As New List(Of String)
        Using t As New Timer With {.Interval = 200, .Enabled = True}
            AddHandler t.Tick, Sub()
                                   For Each d In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).ToList()
                                       Dim box = d.Controls.OfType(Of TextBox).FirstOrDefault()
                                       If box IsNot Nothing Then box.Text = "KEY-1234"
                                       seen.Add(d.Text & If(box IsNot Nothing, " (key)", ""))
                                       Dim yes = d.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Yes")
                                       If yes IsNot Nothing Then yes.PerformClick() Else CType(d.AcceptButton, Button).PerformClick()
                                   Next
                               End Sub
            ' The start window (WPF) doesn't run here: the server is made as the service does and set to window mode.
            Dim server As New QuateTor.QuateTorServerLib(Instance, True)
            GetType(QuateTor.QuateTorServerLib).GetField("_RunsAsService", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(server, False)
            Dim licensed = GetType(QuateTor.QuateTorServerLib).GetMethod("IsLicenseValid", BindingFlags.NonPublic Or BindingFlags.Instance)
            Assert.False(CBool(licensed.Invoke(server, Nothing)))
            server.MenuRegisterCommand.Execute(Nothing)
        End Using
        ' The trial question, then twice the key asked for and refused.
        Assert.Equal({"Register (key)", "Register", "Register (key)", "Register"}, seen.Skip(1))
        Assert.Equal("", New QuateTor.QuateTorServerSettings(Instance).License)
    End Sub

    ''' <summary>The job Timed in the job folder, and the database that names that folder, as the timer tests need them.</summary>
    Private Function TimedJobDatabase() As QuateTor.QuateTorDatabase
        Directory.CreateDirectory(Path.Combine(_dir, "jobs"))
        Job("Timed")
        Dim db As New QuateTor.QuateTorDatabase(New QuateTor.QuateTorServerSettings(Instance))
        db.SetConfigValue("JOBPATH", "GLOBAL", Path.Combine(_dir, "jobs"))
        Return db
    End Function

    ''' <summary>A daily timer queues its job at its minute, not before, and not again while that row waits.</summary>
    <Fact>
    Public Sub DailyTimerQueuesItsJobAtItsTime()
        Dim db = TimedJobDatabase()
        db.SetConfigValue("TIMER", "Timed", "<QuateTorTimer><Timer Starttime=""01/01/2020 06:30:00"" Every=""1"" Repeat=""1"" Parameter="""" Machine="""" /></QuateTorTimer>")
        Dim timers As New QuateTor.JobTimer.TimerList(db, Environment.MachineName)
        Dim queued = Function() Query("SELECT JOB_GETDATE, JOB_GETTIME FROM JOBLIST WHERE JOB_NAME = 'Timed'").Rows.Cast(Of DataRow).Select(Function(r) $"{r(0)} {r(1)}").ToArray()
        timers.Tick(#3/4/2024 6:29:59 AM#)
        Assert.Empty(queued())
        timers.Tick(#3/4/2024 6:30:20 AM#)
        timers.Tick(#3/4/2024 6:30:40 AM#)
        Assert.Equal({"04.03.2024 06:30"}, queued())
    End Sub

    ''' <summary>A job whose actions do not load is closed as failed and the server goes on with the next; a poll
    ''' interval not divisible by ten still polls.</summary>
    <Fact>
    Public Sub JobWithActionsThatDoNotLoadIsClosedAndTheNextOneRuns()
        Directory.CreateDirectory(Path.Combine(_dir, "jobs"))
        File.WriteAllText(Path.Combine(_dir, "jobs", "Unknown.dpsjob"), "<SOLROTIAJob Version=""7""><Action><ID>1</ID><Parent></Parent><Title>X</Title><AssemblyName>QuateTor.Actions.None</AssemblyName><ActionType>None</ActionType><Properties /></Action></SOLROTIAJob>")
        Query("INSERT INTO JOBLIST (JOB_TYP, JOB_NAME, JOB_PARAMETER, JOB_FROMUSER, JOB_STATE, JOB_PRIORITY) VALUES ('CUST', 'Unknown', '', 'me', 0, 9)")
        Dim rows = WaitForJobs(StartServer("555"), 5)
        Assert.Equal({"Unknown 2 False", "Stamp 2 True", "Broken 2 False", "Missing 2 False", "Timed 2 True"}, rows.Rows.Cast(Of DataRow).Select(Function(r) $"{r("JOB_NAME")} {r("JOB_STATE")} {r("JOB_RETCODE")}"))
    End Sub

    ''' <summary>A timer with a weekday window, saved as the timer editor saves it, queues its job inside the window.</summary>
    <Fact>
    Public Sub TimerWithAWeekdayWindowQueuesItsJob()
        Dim db = TimedJobDatabase()
        Dim timers As New QuateTor.JobTimer.TimerList(db, Environment.MachineName)
        Dim timer As New QuateTor.JobTimer.QuateTorTimer("Timed", "", True) With {.Starttime = #1/1/2020 6:30:00 AM#, .Every = 1, .Repeat = QuateTor.JobTimer.QuateTorTimer.RepeatEnum.Daily}
        timer.DayList.Add(New QuateTor.JobTimer.StartEnd(QuateTor.JobTimer.StartEnd.DayEnum.Mo, #6:00:00 AM#, #7:00:00 AM#))
        timers.WriteNewTimer(timer)
        timers.Tick(#3/4/2024 6:30:20 AM#)
        Assert.Equal(1, Query("SELECT * FROM JOBLIST WHERE JOB_NAME = 'Timed'").Rows.Count)
    End Sub

    ''' <summary>A timer of interval 0 whose start lies outside its weekday windows never comes due, and the tick ends.</summary>
    <Fact>
    Public Sub TimerWithoutAnyDueRunDoesNotHangTheTick()
        Dim db = TimedJobDatabase()
        db.SetConfigValue("TIMER", "Timed", "<QuateTorTimer><Timer Starttime=""03/05/2024 10:00:00"" Every=""0"" Repeat=""1"" Parameter="""" Machine="""" /><Timeframes><Timeframe Weekday=""1"" StartTime=""01/01/2024 06:00:00"" EndTime=""01/01/2024 07:00:00"" /></Timeframes></QuateTorTimer>")
        Dim timers As New QuateTor.JobTimer.TimerList(db, Environment.MachineName)
        Assert.True(Task.Run(Sub() timers.Tick(#3/4/2024 6:30:20 AM#)).Wait(10000))
        Assert.Empty(Query("SELECT * FROM JOBLIST WHERE JOB_NAME = 'Timed'").Rows)
    End Sub

End Class
