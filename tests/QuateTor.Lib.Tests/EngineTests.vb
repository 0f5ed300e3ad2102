Imports System.IO
Imports System.Threading
Imports QuateTor
Imports Xunit

''' <summary>
''' Names out/TestActions (the test plug-in QuateTor.Actions.EngineTest) in an Actions\*.config file
''' before the catalogue is built, as an installed program does, and removes the file at the end.
''' </summary>
Public Class EngineFixture
    Implements IDisposable
    ''' <summary>
    ''' The file sits in the shared application-data Actions folder, where the catalogue looks for
    ''' *.config files. Its name is used only by these tests, so Dispose deletes nothing else.
    ''' </summary>
    Public ReadOnly ConfigFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SOLROTIA Software", "QuateTor", "Actions", "QuateTor.Lib.Tests.config")
    ''' <summary>
    ''' Scratch folder for every job file the tests write. WriteAllText replaces a file of the same
    ''' name, so a rerun starts from the same content.
    ''' </summary>
    Public ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "QuateTor.Lib.Tests")

    ''' <summary>
    ''' xUnit builds this fixture once, before the first test of EngineTests runs, so the config
    ''' file already exists when a test first reads QuateTorConfiguration.ActionList.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(Path.GetDirectoryName(ConfigFile))
        ' The appSettings key Path points the catalogue at the TestActions folder beside the
        ' library's binaries. The SetText, Fail, Wait and Licensed actions used below are found
        ' there.
        File.WriteAllText(ConfigFile, $"<configuration><appSettings><add key=""Path"" value=""{Path.Combine(QuateTorConfiguration.BinDirectory, "TestActions")}"" /></appSettings></configuration>")
        Directory.CreateDirectory(Dir)
    End Sub

    ''' <summary>
    ''' Runs once, after the last test of the class.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(ConfigFile)
    End Sub
End Class

Public Class EngineTests
    Implements IClassFixture(Of EngineFixture)

    Private ReadOnly _dir As String

    Public Sub New(fixture As EngineFixture)
        _dir = fixture.Dir
    End Sub

    ''' <summary>
    ''' Builds one job step as XML. ActionGuid is the Guid of the catalogue action whose type name
    ''' equals type; when none matches, the ?. yields Nothing and the element stays empty. extra
    ''' lands between Title and AssemblyName and carries flags such as IgnoreError, Enabled or
    ''' UseTimeout. An empty parent makes a top-level step.
    ''' </summary>
    Private Shared Function [Step](id As String, title As String, type As String, props As String, Optional extra As String = "", Optional parent As String = "") As String
        Dim guid = QuateTorConfiguration.ActionList.Actions.FirstOrDefault(Function(a) a.ActionType.Name = type)?.Guid
        Return $"<Action><ID>{id}</ID><Parent>{parent}</Parent><Title>{title}</Title>{extra}<AssemblyName></AssemblyName><ActionType>{type}</ActionType><ActionGuid>{guid}</ActionGuid><Properties>{props}</Properties></Action>"
    End Function

    ''' <summary>
    ''' Wraps the steps, in the given order, in a job document whose Version attribute selects how
    ''' it is read, and returns the full path for JobFile.Load.
    ''' </summary>
    Private Function WriteJob(name As String, version As String, ParamArray steps() As String) As String
        Dim file = Path.Combine(_dir, name)
        IO.File.WriteAllText(file, $"<?xml version=""1.0"" encoding=""UTF-8""?><SOLROTIAJob Culture=""en-US"" Version=""{version}"">{String.Join("", steps)}</SOLROTIAJob>")
        Return file
    End Function

    ''' <summary>
    ''' The handler must be attached before Run, or the Completed event is missed. Async = False
    ''' makes Run finish on the calling thread, so result is already set when Run returns; the
    ''' asynchronous default is used in the pause test.
    ''' </summary>
    Private Shared Function RunSync(job As Job) As CompletedEventArgs
        Dim result As CompletedEventArgs = Nothing
        AddHandler job.Completed, Sub(s, e) result = e
        job.Async = False
        job.Run()
        Return result
    End Function

    <Fact>
    Public Sub RunJob_StepsVariablesParametersAndLog()
        ' Step 3 names an assembly and type the catalogue does not know, so it cannot load a real
        ' action. Steps 2 and 5 fail; only step 2 ignores its error.
        Dim file = WriteJob("run.dpsjob", "7",
            [Step]("1", "Set A", "SetText", "<Name>%A%</Name><Value>%TRIGGER%!</Value>"),
            [Step]("2", "Ignored failure", "Fail", "<Message>bad %A%</Message>", "<IgnoreError>True</IgnoreError>"),
            "<Action><ID>3</ID><Parent></Parent><Title>Lost</Title><AssemblyName>QuateTor.Actions.Nowhere</AssemblyName><ActionType>Gone</ActionType></Action>",
            [Step]("4", "Set B", "SetText", "<Name>%B%</Name><Value>%A% %ERROR%</Value>"),
            [Step]("5", "Stop here", "Fail", "<Message>stop</Message>"),
            [Step]("6", "Set C", "SetText", "<Name>%C%</Name><Value>never</Value>"))
        ' The unknown step is replaced by a DummyAction rather than making the load fail, and
        ' HasNotLoadedActions reports it.
        Dim job = JobFile.Load(file, False)
        Assert.IsType(Of DummyAction)(job.ActionItems(2).ActionInstance)
        Assert.True(job.HasNotLoadedActions())
        ' Trigger, parameter and log id are set before the run, so they are written to the log and
        ' can be read back by LoadLog.
        job.Trigger = "T1"
        job.Parameter.Add("p1")
        job.LogFileId = job.GetNewLogFileId()

        Dim e = RunSync(job)

        ' Trace: step 1 sets A to "T1" & "!" = "T1!". Step 2 fails with "bad T1!", but the run
        ' goes on, and %ERROR% now holds that message. Step 4 sets B to "T1! bad T1!". Step 5
        ' stops the run, so step 6 never sets C. Get accepts the name with or without % signs.
        Dim v = job.RunContext.Variable
        Assert.Equal("T1!", v.Get("A"))
        Assert.Equal("T1! bad T1!", v.Get("%B%"))
        Assert.Null(v.Get("C"))
        Assert.Equal("stop", e.Error.Message)
        ' A failure ignored through IgnoreError still counts as not succeeded, as do the dummy
        ' step, the stopping step and the step that never ran.
        Assert.Equal({True, False, False, True, False, False}, job.ActionItems.Select(Function(ai) ai.Succeed).ToArray)
        Assert.Equal("bad T1!", job.ActionItems(1).Message)
        ' The log file name is the LogFileId plus " ERROR.dpslog", because this run ended with an
        ' error.
        Dim log = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SOLROTIA Software", "QuateTor", "Log", job.LogFileId & " ERROR.dpslog")
        Dim text = IO.File.ReadAllText(log)
        Assert.Contains("Trigger: T1", text)
        ' A step appears in the log as its title, two spaces, then # and its ID.
        Assert.Contains("Set B  #4", text)
        Assert.Contains("bad T1!", text)
        Dim jp = JobFile.LoadLog(log)
        Assert.Equal("T1", jp.Trigger)
        Assert.Equal("p1", jp.Parameter(0))
        job.Dispose()
    End Sub

    <Fact>
    Public Sub SaveAndLoad_RoundTripAndMigration()
        ' Step 2 is the disabled child of step 1, so the round trip also covers Parent, Enabled
        ' and IgnoreError.
        Dim file = WriteJob("save.dpsjob", "7",
            [Step]("1", "Folder", "SetText", "<Name>%A%</Name><Value>x</Value>"),
            [Step]("2", "Child", "Fail", "<Message>m</Message>", "<Enabled>False</Enabled><IgnoreError>True</IgnoreError>", "1"))
        Dim job = JobFile.Load(file, False)
        ' The call is late-bound through Object because ActionInstance is not typed as SetText.
        ' Secret is a password property, so this checks that it survives saving.
        CType(job.ActionItems(0).ActionInstance, Object).Secret = "pw"
        job.SaveOptions.ManualTrigger = "mt"
        job.SaveOptions.ManualParameter.Add("mp")
        Dim saved = Path.Combine(_dir, "saved.dpsjob")
        JobFile.Save(job, saved)
        Dim again = JobFile.Load(saved, False)
        ' Gives both jobs the same JobFile value, so the XML comparison below covers only what
        ' went through Save and Load.
        again.JobFile = job.JobFile
        Assert.Equal(JobFile.SaveXml(job), JobFile.SaveXml(again))
        Assert.Equal("pw", CType(again.ActionItems(0).ActionInstance, Object).Secret)
        Assert.Equal("1", again.ActionItems(1).Parent)

        ' Version 4: a pure variable property is stored without its % signs.
        Dim old = JobFile.Load(WriteJob("old.dpsjob", "4", [Step]("1", "Old", "SetText", "<Name>A</Name><Value>v</Value>")), False)
        ' Name carries Variable(True). On a version-4 file the bare "A" is read back as "%A%".
        Assert.Equal("%A%", CType(old.ActionItems(0).ActionInstance, Object).Name)
    End Sub

    <Fact>
    Public Sub Catalogue_FindsPluginsWithResourceTitlesAndCategories()
        ' SetText's category "<3>Test\Values" yields two category entries, Values under Test.
        ' "<3>" becomes Test's Position 3, and the title key "SetText_Title" is shown as the
        ' resource text "Set text".
        Dim actions = QuateTorConfiguration.ActionList.Actions
        Dim setText = actions.Single(Function(a) a.ActionType.Name = "SetText")
        Assert.Equal("Set text", setText.Title)
        Dim values = actions.Single(Function(a) a.ID = setText.Parent)
        Dim test = actions.Single(Function(a) a.ID = values.Parent)
        Assert.Equal({"Values", "Test"}, {values.Title, test.Title})
        Assert.Equal(3, test.Position)
        ' Fail's category "<3>Test" has no second level, so Fail hangs directly under the same
        ' Test entry.
        Assert.Equal(test.ID, actions.Single(Function(a) a.ActionType.Name = "Fail").Parent)
        Assert.Equal("Run job file", actions.Single(Function(a) a.ActionType Is GetType(JobInJob)).Title)
        ' The SetText assembly carries no License attribute, so it is accepted.
        Assert.True(setText.License.Ok)
    End Sub

    <Fact>
    Public Sub Licence_PluginWithLicenceAttributeIsRefused()
        ' The Licensed assembly carries a License attribute, so its catalogue entry is refused;
        ' License.Name is made from the assembly's name and version.
        Dim licensed = QuateTorConfiguration.ActionList.Actions.Single(Function(a) a.ActionType.Name = "Licensed")
        Assert.False(licensed.License.Ok)
        Assert.Equal("DPS QuateTor.Actions.EngineTestLicensed 1.0", licensed.License.Name)
        Dim job = JobFile.Load(WriteJob("licence.dpsjob", "7",
            [Step]("1", "Set A", "SetText", "<Name>%A%</Name><Value>a</Value>"),
            [Step]("2", "Licensed", "Licensed", "")), False)
        Dim e = RunSync(job)
        Assert.Contains("has no license", e.Error.Message)
        ' A is still unset even though Set A comes first. The licence check stops the job before
        ' any step runs, not when the Licensed step is reached.
        Assert.Null(job.RunContext.Variable.Get("A"))
        Assert.Null(job.RunContext.Variable.Get("LICENSED"))
    End Sub

    <Fact>
    Public Sub JobInJob_RunsAnotherJobFile()
        ' The return value is not needed: the main job refers to this file by the bare name
        ' sub.dpsjob, which sits in the same folder.
        WriteJob("sub.dpsjob", "7", [Step]("1", "Sub step", "SetText", "<Name>%S%</Name><Value>%TRIGGER%</Value>"))
        Dim jij = QuateTorConfiguration.ActionList.Actions.Single(Function(a) a.ActionType Is GetType(JobInJob))
        ' JobInJob is part of the library itself, so its AssemblyName is written out instead of
        ' being left empty as Step does. Step 2 points at a file that does not exist.
        Dim file = WriteJob("main.dpsjob", "7",
            $"<Action><ID>1</ID><Parent></Parent><Title>Run sub</Title><AssemblyName>QuateTor.Lib</AssemblyName><ActionType>JobInJob</ActionType><ActionGuid>{jij.Guid}</ActionGuid><Properties><FilePath>sub.dpsjob</FilePath><Parameter>%TRIGGER%</Parameter><Result>%R%</Result></Properties></Action>",
            $"<Action><ID>2</ID><Parent></Parent><Title>Missing sub</Title><AssemblyName>QuateTor.Lib</AssemblyName><ActionType>JobInJob</ActionType><ActionGuid>{jij.Guid}</ActionGuid><Properties><FilePath>none.dpsjob</FilePath></Properties></Action>")
        Dim job = JobFile.Load(file, False)
        job.Trigger = "go"
        job.LogFileId = job.GetNewLogFileId()
        Dim e = RunSync(job)
        ' R receives a List(Of Object) with one entry, "go", which is the main job's trigger
        ' passed on through Parameter.
        Assert.Equal({"go"}, CType(job.RunContext.Variable.Get("R"), List(Of Object)).ToArray)
        Assert.True(job.ActionItems(0).Succeed)
        ' The missing sub job fails the main job, and the message names the file that was not
        ' found.
        Assert.Contains("none.dpsjob", e.Error.Message)
        Dim text = IO.File.ReadAllText(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SOLROTIA Software", "QuateTor", "Log", job.LogFileId & " ERROR.dpslog"))
        ' The sub job's step titles are written into the main job's log.
        Assert.Contains("Sub step", text)
    End Sub

    <Fact>
    Public Sub RunControl_PauseSingleStepStopAndTimeout()
        ' W1's 300 ms gives the test time to call Pause while W1 is still running. The 10 ms steps
        ' keep the rest of the run short.
        Dim file = WriteJob("control.dpsjob", "7",
            [Step]("1", "W1", "Wait", "<Milliseconds>300</Milliseconds>"),
            [Step]("2", "W2", "Wait", "<Milliseconds>10</Milliseconds>"),
            [Step]("3", "W3", "Wait", "<Milliseconds>10</Milliseconds>"),
            [Step]("4", "W4", "Wait", "<Milliseconds>10</Milliseconds>"))
        Dim job = JobFile.Load(file, False)
        Dim started As New List(Of String)
        ' An AutoResetEvent resets after each WaitOne, so each pause must signal it again.
        Dim paused As New AutoResetEvent(False)
        Dim done As New ManualResetEvent(False)
        Dim result As CompletedEventArgs = Nothing
        AddHandler job.BeforeActionStart, Sub(s, e) started.Add(e.ActionItem.Title)
        AddHandler job.JobPaused, Sub(s, e) paused.Set()
        AddHandler job.Completed, Sub(s, e)
                                      result = e
                                      done.Set()
                                  End Sub
        job.Run()                                   ' Async: on a BackgroundWorker
        ' Waits until W1 has been announced, or at most 5 s.
        SpinWait.SpinUntil(Function() started.Count = 1, 5000)
        job.Pause()                                 ' takes effect before W2
        Assert.True(paused.WaitOne(5000))
        ' W2 has been announced through BeforeActionStart but is held, so the pause falls between
        ' a step's announcement and its run.
        Assert.Equal({"W1", "W2"}, started.ToArray)
        job.SingleStep()                            ' W2 runs, pauses again before W3
        Assert.True(paused.WaitOne(5000))
        Assert.Equal({"W1", "W2", "W3"}, started.ToArray)
        job.Stop(False)
        Assert.True(done.WaitOne(5000))
        Assert.True(result.Cancelled)               ' the announced W3 still runs, W4 not
        Assert.Equal({"W1", "W2", "W3"}, started.ToArray)
        ' ActionItems(3) is W4, which never ran.
        Assert.False(job.ActionItems(3).Succeed)

        ' A step with UseTimeout is aborted after GlobalTimeout seconds.
        Dim slow = JobFile.Load(WriteJob("slow.dpsjob", "7", [Step]("1", "Slow", "Wait", "<Milliseconds>20000</Milliseconds>", "<UseTimeout>True</UseTimeout>")), False)
        ' GlobalTimeout is in seconds. The 20 s Wait is cut off after about 1 s, well under the 10
        ' s bound, and the error quotes the step's title.
        slow.GlobalTimeout = 1
        Dim sw = Stopwatch.StartNew()
        Dim r = RunSync(slow)
        Assert.True(sw.ElapsedMilliseconds < 10000)
        Assert.Contains("'Slow'", r.Error.Message)
    End Sub

    <Fact>
    Public Sub Settings_PasswordWithUmlautsIsReadBackAsSet()
        ' The previous password is stored here and set back at the end, so other code sees the
        ' value it had before.
        Dim old = QuateTorSettings.DbPassword
        QuateTorSettings.DbPassword = "Pässwört"
        Assert.Equal("Pässwört", QuateTorSettings.DbPassword)
        QuateTorSettings.DbPassword = old
    End Sub

End Class
