Imports System.IO
Imports System.Xml.Linq
Imports QuateTor.JobWorks.Events
Imports QuateTor.JobWorks.Events.EventHub
Imports SOLROTIA.FrameWork.EventHub
Imports Xunit
Imports Sw = SolidWorks.Interop.sldworks
Imports SwConst = SolidWorks.Interop.swconst

''' <summary>
''' The add-in with the host stand-in: connected as the host connects it, a configured job runs on a
''' document event and the task pane holds the add-in; the document events and the command group it builds.
''' </summary>
Public Class AddinTests
    Implements ISubscriber(Of GlobalEventHubs.PartSaveNotification)

    Private ReadOnly _saved As New List(Of GlobalEventHubs.PartSaveNotification)

    Private Sub Receive(subject As GlobalEventHubs.PartSaveNotification) Implements ISubscriber(Of GlobalEventHubs.PartSaveNotification).Receive
        _saved.Add(subject)
    End Sub

    ''' <summary>The shared settings folder that the user's settings name (the add-in reads them once per process, so
    ''' the tests share it); the engine is found where the installer put it.</summary>
    Private Shared ReadOnly SettingsFolder As String = MakeSettingsFolder()

    Private Shared Function MakeSettingsFolder() As String
        Dim dir = Path.Combine(Path.GetTempPath(), "jw-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim local = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "SOLROTIA", "JobWorks", "Settings.config")
        Directory.CreateDirectory(Path.GetDirectoryName(local))
        Call <Settings><SettingsPath><%= dir %></SettingsPath></Settings>.Save(local)
        Using New QuateTor.Interop.Job(True, AppDomain.CurrentDomain.BaseDirectory)
        End Using
        Return dir
    End Function

    ''' <summary>Answers the add-in's dialogs as a user: starts the trial it offers, closes the about box (keeping its text).</summary>
    Private Shared Sub Answer(dialogs As List(Of String))
        For Each f In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).Where(Function(x) x.Visible).ToArray()
            Dim yes = f.Controls.OfType(Of Windows.Forms.Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Yes")
            dialogs.Add(String.Join(" ", f.Controls.Cast(Of Windows.Forms.Control).Select(Function(c) c.Text)))
            If yes IsNot Nothing Then yes.PerformClick() Else f.Close()
        Next
    End Sub

    <Fact>
    Public Sub ConnectedAddinRunsThePartSaveJob()
        Dim dir = SettingsFolder
        ' The event job of saved parts, configured as the settings dialog does: it stamps the part with the trigger.
        Call <SOLROTIAJob Version="7">
                 <Action><ID>1</ID><Parent></Parent><Title>Stamp</Title><Enabled>True</Enabled><AssemblyName>QuateTor.Actions.SolidWorks</AssemblyName><ActionType>WriteProperty</ActionType>
                     <Properties><Name>Stamp</Name><Val>%TRIGGER%</Val><Typ>Text</Typ></Properties></Action>
             </SOLROTIAJob>.Save(Path.Combine(dir, "stamp.dpsjob"))
        Call New PartDocumenEventJobs(Nothing) With {.SaveDocumentJob = "stamp.dpsjob"}.Save()
        Call New AssemblyDocumenEventJobs(Nothing) With {.SaveDocumentJob = "stamp.dpsjob"}.Save()
        Dim part = Path.Combine(dir, "P.SLDPRT"), asm = Path.Combine(dir, "A.SLDASM")
        Call <Document Type="1"><Configuration Name="Default"/></Document>.Save(part)
        Call <Document Type="2"><Configuration Name="Default"/></Document>.Save(asm)

        Dim dialogs As New List(Of String)
        Using timer As New Windows.Forms.Timer With {.Interval = 300, .Enabled = True}
            AddHandler timer.Tick, Sub(s, e) Answer(dialogs)
            Dim host As New Sw.SldWorksClass()
            Dim addin As New Global.QuateTor.JobWorks.SwAddin()
            Assert.True(addin.ConnectToSW(host, 7))
            ' The trial was asked for and refused (about box): the add-in goes on with its limited functions.
            Assert.Equal("Yes No", dialogs(0))
            ' The host created the task pane's control by its ProgId; the add-in handed over itself and the jobs it loaded.
            Dim pane = Assert.IsType(Of Global.QuateTor.JobWorks.UI.TaskPaneViewHost)(host.TaskpaneViews.Single().Control)
            Dim field = Function(o As Object, name As String) o.GetType().GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(o)
            Assert.Same(addin, field(pane, "_swAddin"))
            Assert.NotNull(field(pane, "_jobs"))
            Assert.Same(field(addin, "__jobs"), field(pane, "_jobs"))
            ' Shown in the host, the pane would hold the WPF view; Mono has no WPF and the pane says so, in readable text.
            pane.CreateControl()
            Dim notice = pane.Controls.OfType(Of Windows.Forms.Label).Single()
            Assert.Contains("WindowsFormsIntegration", notice.Text)
            Assert.Equal(Drawing.SystemColors.ControlText, notice.ForeColor)
            Dim errors, warnings As Integer
            For Each file In {part, asm}
                Assert.True(host.OpenDoc6(file, 0, 1, "", errors, warnings).Save3(1, errors, warnings))
            Next
            Assert.Contains(XElement.Load(part).Elements("Property"), Function(p) p.@Name = "Stamp" AndAlso p.@Value = "SOLIDWORKS")
            ' Event jobs of assemblies are a full function.
            Assert.Empty(XElement.Load(asm).Elements("Property"))
            ' The host stand-in is no COM object: the add-in's last step, releasing it, refuses it.
            Assert.Throws(Of ArgumentException)(Function() addin.DisconnectFromSW())
            Assert.Null(host.TaskpaneViews.Single().Control)
            host.ExitApp()
        End Using
    End Sub

    ''' <summary>The open-document job of parts runs on the part just opened; the new-document job fails, and its
    ''' error reaches the user as a message owned by the host's window.</summary>
    <Fact>
    Public Sub OpenJobRunsOnTheOpenedPartAndAFailedJobIsShown()
        Dim dir = SettingsFolder
        Call <SOLROTIAJob Version="7">
                 <Action><ID>1</ID><Parent></Parent><Title>Stamp</Title><Enabled>True</Enabled><AssemblyName>QuateTor.Actions.SolidWorks</AssemblyName><ActionType>WriteProperty</ActionType>
                     <Properties><Name>Opened</Name><Val>%TRIGGER%</Val><Typ>Text</Typ></Properties></Action>
             </SOLROTIAJob>.Save(Path.Combine(dir, "opened.dpsjob"))
        Call <SOLROTIAJob Version="7">
                 <Action><ID>1</ID><Parent></Parent><Title>Fail</Title><Enabled>True</Enabled><AssemblyName>QuateTor.Actions.Common</AssemblyName><ActionType>ThrowError</ActionType>
                     <Properties><Message>broken</Message></Properties></Action>
             </SOLROTIAJob>.Save(Path.Combine(dir, "broken.dpsjob"))
        Call New PartDocumenEventJobs(Nothing) With {.OpenDocumentJob = "opened.dpsjob", .NewDocumentJob = "broken.dpsjob"}.Save()
        Dim part = Path.Combine(dir, "Opened.SLDPRT")
        Call <Document Type="1"><Configuration Name="Default"/></Document>.Save(part)

        Dim dialogs As New List(Of String), titles As New List(Of String)
        Using timer As New Windows.Forms.Timer With {.Interval = 300, .Enabled = True}
            AddHandler timer.Tick, Sub(s, e)
                                       titles.AddRange(Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).Where(Function(x) x.Visible).Select(Function(x) x.Text))
                                       Answer(dialogs)
                                   End Sub
            Dim host As New Sw.SldWorksClass()
            Dim addin As New Global.QuateTor.JobWorks.SwAddin()
            Assert.True(addin.ConnectToSW(host, 7))
            titles.Clear()
            Dim errors, warnings As Integer
            Dim doc = host.OpenDoc6(part, 0, 1, "", errors, warnings)
            Dim value As String = "", resolved As String = ""
            Assert.True(doc.Extension.CustomPropertyManager("").Get4("Opened", False, value, resolved))
            Assert.Equal("SOLIDWORKS", value)
            host.NewDocument("part.prtdot", 0, 0, 0)
            Assert.Equal("Run context error caption", titles.Last())
            Assert.Throws(Of ArgumentException)(Function() addin.DisconnectFromSW())
            host.ExitApp()
        End Using
    End Sub

    <Fact>
    Public Sub PartSaveReachesTheHubUntilDetached()
        Dim part = Path.Combine(Path.GetTempPath(), "jw-" & Guid.NewGuid().ToString("N") & ".SLDPRT")
        Call <Document Type="1"><Configuration Name="Default"/></Document>.Save(part)
        Dim host As New Sw.SldWorksClass()
        Dim errors, warnings As Integer
        Dim doc = host.OpenDoc6(part, 1, 1, "", errors, warnings)
        Dim handler As New PartEventHandler(doc)
        GlobalEventHubs.EventHub.Subscribe(Of GlobalEventHubs.PartSaveNotification)(Me)
        Assert.True(doc.Save3(1, errors, warnings))
        handler.DetachEvents()
        doc.Save3(1, errors, warnings)
        GlobalEventHubs.EventHub.Unsubscribe(Of GlobalEventHubs.PartSaveNotification)(Me)
        Assert.Equal(part, _saved.Single().FileName)
        Assert.Same(doc, _saved.Single().Model)
        host.ExitApp()
    End Sub

    ''' <summary>Jobs run one after another in place: a job that fails ends the sequence and is not run again.</summary>
    <Fact>
    Public Sub FailedJobOfASequenceRunsOnce()
        Dim dir = SettingsFolder
        Dim runs = Path.Combine(dir, "runs.txt")
        Call <SOLROTIAJob Version="7">
                 <Action><ID>1</ID><Parent></Parent><Title>Note</Title><Enabled>True</Enabled><AssemblyName>QuateTor.Actions.Common</AssemblyName><ActionType>WriteFile</ActionType>
                     <Properties><FilePath><%= runs %></FilePath><Text>run</Text><Append>True</Append><LineBreak>True</LineBreak></Properties></Action>
                 <Action><ID>2</ID><Parent></Parent><Title>Fail</Title><Enabled>True</Enabled><AssemblyName>QuateTor.Actions.Common</AssemblyName><ActionType>ThrowError</ActionType>
                     <Properties><Message>broken</Message></Properties></Action>
             </SOLROTIAJob>.Save(Path.Combine(dir, "fails.dpsjob"))
        Dim jobs = Enumerable.Range(0, 2).Select(Function(i)
                                                      Dim j As New QuateTor.Interop.Job(True, "")
                                                      j.Load(Path.Combine(dir, "fails.dpsjob"), False)
                                                      Return j
                                                  End Function).ToList()
        Dim host As New Sw.SldWorksClass()
        Dim context As New Global.QuateTor.JobWorks.Jobs.RunContext(host, Nothing, jobs, False)
        Assert.Equal({"run"}, File.ReadAllLines(runs))
        host.ExitApp()
    End Sub

    <Fact>
    Public Sub CommandGroupGetsItsTabsAndIds()
        Dim host As New Sw.SldWorksClass()
        Dim group As New UiManager.CmdGroup(5) With {.Title = "JobWorks"}
        group.Items.Add(New UiManager.CmdItem(1) With {.Name = "Stamp", .CallbackFunctionName = "RunJob(1)", .CommandTabDocTypeOption = {SwConst.swDocumentTypes_e.swDocPART}})
        group.Items.Add(UiManager.CmdItem.Spacer(SwConst.swCommandItemType_e.swMenuItem))
        group.Activate(host, 3)
        Dim manager = CType(host.GetCommandManager(3), Sw.ICommandManager)
        Assert.NotNull(manager.GetCommandTab(SwConst.swDocumentTypes_e.swDocPART, "JobWorks"))
        Dim ids As Object = Nothing
        Assert.True(manager.GetGroupDataFromRegistry(5, ids))
        Assert.Equal({1}, CType(ids, Integer()))
        group.Remove(host, 3)
        Assert.Equal(0, manager.RemoveCommandGroup2(5, True))
    End Sub

End Class
