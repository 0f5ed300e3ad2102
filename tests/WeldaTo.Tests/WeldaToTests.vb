Imports System.IO
Imports EPDM.Interop.epdm
Imports SOLROTIA.FrameWork.Common.SOLROTIATools
Imports WeldaTo
Imports Xunit

''' <summary>
''' The add-in hosted as the vault client hosts it: the vault stand-in on a temporary vault (user
''' anna in group Designers, a workflow), the job rows on the SQL Server stand-in's JOBLIST table.
''' Message boxes and the settings dialogs are answered by a timer on the test's thread.
''' </summary>
Public Class WeldaToTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own temporary folder for the server's data, the vaults and the
    ''' added files.
    ''' </summary>
    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "weldato-tests-" & Guid.NewGuid.ToString("N"))
    ''' <summary>
    ''' The server is created with port 0 and its actual port is read from Port when the Server
    ''' connection string is built.
    ''' </summary>
    Private ReadOnly _server As New Global.SqlServer.TdsServer(0, Path.Combine(_folder, "data"))
    Private ReadOnly _vault As New EdmVault5
    Private ReadOnly _parts As IEdmFolder5
    ''' <summary>
    ''' Text of each message box Tick closes, plus "unanswered" entries; the tests expect it empty
    ''' or holding exact texts.
    ''' </summary>
    Private ReadOnly _messages As New List(Of String)
    ''' <summary>
    ''' Steps run first in, first out, and only when the topmost form has the head's name, so they
    ''' must be queued in the order their dialogs open.
    ''' </summary>
    Private ReadOnly _steps As New Queue(Of Tuple(Of String, Action(Of Form)))
    ''' <summary>
    ''' A Windows Forms timer, so Tick and each step run on the test's UI thread, every 100 ms.
    ''' </summary>
    Private WithEvents _timer As New Timer With {.Interval = 100}
    ''' <summary>
    ''' Ticks in a row with a form open and no step run; past 100 of them, about 10 s, the form is
    ''' closed.
    ''' </summary>
    Private _idle As Integer

    Public Sub New()
        _server.Start()
        Dim ex As Exception = Nothing
        ' Database.Create reports failure through its result and ex; throwing ex stops the setup.
        If Database.Create(Server, "QuateTor", False, "sa", "x", Database.SolrotiaTool.Server, ex) <> Database.Result.OK Then Throw ex
        Dim vaults = Path.Combine(_folder, "vaults")
        Directory.CreateDirectory(Path.Combine(vaults, "Test.vault"))
        Directory.CreateDirectory(Path.Combine(vaults, "Test"))
        ' The vault definition: two users, two groups with members, one workflow with three states
        ' in order and a transition between each pair of consecutive states.
        File.WriteAllLines(Path.Combine(vaults, "Test.vault", "Admin.txt"), {
            "User;anna;Anna;AN;;", "User;bob;Bob;BO;;", "Group;Viewers;bob", "Group;Designers;anna",
            "Workflow;Release;In Work,Review,Released",
            "Transition;Submit;Release;In Work;Review", "Transition;Approve;Release;Review;Released"})
        ' PDM_VAULTS is set for the whole process and points at the vaults folder before Login.
        Environment.SetEnvironmentVariable("PDM_VAULTS", vaults)
        _vault.Login("anna", "", "Test")
        ' Parts is the folder whose ID the triggers use as RootFolder.
        _parts = _vault.RootFolder.CreateFolderPath("Parts", 0)
        _timer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The timer stops before the server so no tick acts while it shuts down; ClearAllPools
        ' drops pooled connections to the stopped server.
        _timer.Stop()
        _server.Stop()
        SqlClient.SqlConnection.ClearAllPools()
    End Sub

    Private ReadOnly Property Server As String
        Get
            ' "host,port" is the form SqlClient takes for a server on a given port.
            Return "127.0.0.1," & _server.Port
        End Get
    End Property

    ''' <summary>Closes message boxes (keeping their text) and runs the next step on the dialog it names.</summary>
    Private Sub Tick(sender As Object, e As EventArgs) Handles _timer.Tick
        ' The last entry of OpenForms is the one opened most recently, taken as the topmost.
        Dim top = Application.OpenForms.Cast(Of Form).LastOrDefault
        If top Is Nothing Then Return
        ' Message boxes are found by type name; their text comes from the private field
        ' msgbox_text when it exists, else from the window title.
        If top.GetType.Name.Contains("MessageBox") Then
            Dim text = top.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            _messages.Add(If(text Is Nothing, top.Text, CStr(text.GetValue(top))))
            top.Close()
        ElseIf _steps.Count > 0 AndAlso top.Name = _steps.Peek.Item1 AndAlso top.Visible Then
            ' Run after this tick: a click may show a modal dialog, answered by later ticks.
            Dim action = _steps.Dequeue.Item2
            top.BeginInvoke(Sub() action(top))
            _idle = 0
        Else
            ' A dialog that no step answers is closed after 10 s, so that the test fails, not hangs.
            _idle += 1
            ' Reached on the 101st idle tick, about 10 s at 100 ms.
            If _idle > 100 Then
                _messages.Add("unanswered " & top.Name)
                top.Close()
            End If
        End If
    End Sub

    ''' <summary>What to do on the named dialog when it is shown.</summary>
    Private Sub [Step](form As String, action As Action(Of Form))
        _steps.Enqueue(Tuple.Create(form, action))
    End Sub

    Private Shared Function Ctl(Of T As Control)(form As Form, name As String) As T
        ' Find searches nested controls; Single throws if the name is missing or found twice.
        Return CType(form.Controls.Find(name, True).Single, T)
    End Function

    Private Function AddFile(folder As IEdmFolder5, name As String) As IEdmFile5
        ' The file's content is its own name; it is written into the test folder, added to the
        ' vault folder and then fetched there by name.
        Dim source = Path.Combine(_folder, name)
        File.WriteAllText(source, name)
        folder.AddFile(0, source)
        Return folder.GetFile(name)
    End Function

    Private Function JobRows() As DataTable
        ' ORDER BY JOB_ID returns rows in the order they were written, which the tests compare
        ' position by position.
        Return New clsDatabaseConnection(JobDb.GetConnectionString, clsDatabaseConnection.eConnectionType.SQL).Select_Entitys("SELECT JOB_TYP, JOB_NAME, JOB_PARAMETER, JOB_FROMUSER, JOB_FROMMACHINE, JOB_STATE, JOB_PRIORITY FROM JOBLIST ORDER BY JOB_ID", True)
    End Function

    Private ReadOnly Property JobDb As clsSetting_Database
        Get
            ' A new setting on each call; its Name "JobDB" is what each trigger's SQLSetting
            ' refers to.
            Return New clsSetting_Database With {.Name = "JobDB", .Server = Server, .Database = "QuateTor", .Loginname = "sa", .Password = "x"}
        End Get
    End Property

    Private Function UserId(name As String) As Integer
        Return CType(_vault.CreateUtility(EdmUtility.EdmUtil_UserMgr), IEdmUserMgr5).GetUser(name).ID
    End Function

    ''' <summary>One trigger of each kind, saved in the vault dictionary as the settings dialog saves them.</summary>
    Private Sub SaveTriggers()
        Dim master As New clsSettingsMaster(_vault)
        master.DatabaseAdd(JobDb)
        Dim wf = CType(_vault.CreateUtility(EdmUtility.EdmUtil_WorkflowMgr), IEdmWorkflowMgr6)
        ' The first workflow from the first position is Release; GetNextState advances pos, giving
        ' In Work and then Review.
        Dim release = wf.GetNextWorkflow(wf.GetFirstWorkflowPosition)
        Dim pos = release.GetFirstStatePosition
        Dim inWork = release.GetNextState(pos), review = release.GetNextState(pos)
        Dim anna = New List(Of Integer) From {UserId("anna")}
        Dim designers = New List(Of Integer) From {CType(_vault.CreateUtility(EdmUtility.EdmUtil_UserMgr), IEdmUserMgr5).GetUserGroup("Designers").ID}
        ' Post_Add covers TXT and pdf in Parts for one user, with priority 5 and machine name;
        ' check-in and menu cover txt from folder 1 for the Designers group; the transition covers
        ' In Work to Review in Parts; the button is named Print.
        For Each s In {
            New clsSetting With {.TriggerType = clsSettingsMaster.eTrigger.Post_Add, .JobName = "AddJob", .FileExtensions = "TXT;pdf", .RootFolder = _parts.ID, .DefinedUserIDs = anna, .Priority = 5, .WriteMachineName = True},
            New clsSetting With {.TriggerType = clsSettingsMaster.eTrigger.Post_Checkin, .JobName = "CheckinJob", .FileExtensions = "txt", .RootFolder = 1, .DefinedGroupIDs = designers},
            New clsSetting With {.TriggerType = clsSettingsMaster.eTrigger.Post_Transition, .JobName = "StateJob", .FileExtensions = "txt", .RootFolder = _parts.ID,
                .Transitions = {New clsTransition With {.WorkflowID = release.ID, .TargetWorkflowID = release.ID, .SourceStateID = inWork.ID, .TargetStateID = review.ID}}.ToList},
            New clsSetting With {.TriggerType = clsSettingsMaster.eTrigger.Button, .Triggername = "Print", .JobName = "ButtonJob", .DefinedUserIDs = anna},
            New clsSetting With {.TriggerType = clsSettingsMaster.eTrigger.Menue, .MenueText = "Send to QuateTor", .JobName = "MenuJob", .FileExtensions = "txt", .RootFolder = 1, .DefinedGroupIDs = designers}}
            ' Every trigger points to the one database setting added above.
            s.SQLSetting = "JobDB"
            master.SettingAdd(s)
        Next
        master.Save()
    End Sub

    Private Shared Function Cmd(type As EdmCmdType, vault As Object, Optional id As Integer = 0, Optional comment As String = Nothing) As EdmCmd
        ' id is the menu command number, comment carries the button's tag; the vault object is the
        ' session whose user the add-in reads.
        Return New EdmCmd With {.meCmdType = type, .mpoVault = vault, .mlCmdID = id, .mbsComment = comment}
    End Function

    <Fact>
    Public Sub HostLoadsTheAddinAndItsHooksWriteJobRows()
        SaveTriggers()
        Dim addin As IEdmAddIn5 = New ClsAddin
        Dim info As New EdmAddInInfo, cmdMgr As New EdmCmdMgr
        ' GetAddInInfo fills the add-in's name and registers its menu commands and hooks with
        ' cmdMgr.
        addin.GetAddInInfo(info, _vault, cmdMgr)
        Assert.Equal("SOLROTIA Quatetor Connector 2", info.mbsAddInName)
        ' Command 888 opens the settings; 800 comes from the menu trigger, since the logged-in
        ' user is in the Designers group.
        Assert.Equal({"888 Settings", "800 Send to QuateTor"}, cmdMgr.Commands.Select(Function(c) c.Item1 & " " & c.Item2))
        Assert.Equal(New EdmCmdType() {EdmCmdType.EdmCmd_PostAdd, EdmCmdType.EdmCmd_PostUnlock, EdmCmdType.EdmCmd_PostState, EdmCmdType.EdmCmd_UIButton}, cmdMgr.Hooks.ToArray)

        ' The vault client's events on a file in Parts: added, checked in, Submit, card button, menu.
        Dim f = AddFile(_parts, "a.txt")
        Dim p = f.GetLocalPath(_parts.ID)
        ' The same data serves the add and the check-in; the file is "a.txt", so the listed "TXT"
        ' matches it whatever the case.
        Dim data = {New EdmCmdData With {.mlObjectID1 = f.ID, .mlObjectID2 = _parts.ID, .mbsStrData1 = p}}
        addin.OnCmd(Cmd(EdmCmdType.EdmCmd_PostAdd, _vault), data)
        addin.OnCmd(Cmd(EdmCmdType.EdmCmd_PostUnlock, _vault), data)
        ' The file is moved to Review first; the PostState data then gives states 1 to 2, In Work
        ' to Review, the configured transition.
        f.ChangeState("Review", _parts.ID, "", 0)
        addin.OnCmd(Cmd(EdmCmdType.EdmCmd_PostState, _vault), {New EdmCmdData With {.mlObjectID1 = f.ID, .mlObjectID2 = _parts.ID, .mlObjectID3 = 1, .mlLongData1 = 1, .mlLongData2 = 2, .mbsStrData1 = p, .mbsStrData2 = "Review"}})
        ' The comment names the button Print between markers, matching the button trigger's
        ' Triggername.
        addin.OnCmd(Cmd(EdmCmdType.EdmCmd_UIButton, _vault, comment:="SOLROTIA_QuatetorConnector<:Print:>"), {New EdmCmdData With {.mlObjectID1 = f.ID, .mlObjectID2 = _parts.ID, .mbsStrData2 = p}})
        ' For the menu command the folder ID goes in mlObjectID3, not mlObjectID2.
        addin.OnCmd(Cmd(EdmCmdType.EdmCmd_Menu, _vault, 800), {New EdmCmdData With {.mlObjectID1 = f.ID, .mlObjectID3 = _parts.ID, .mbsStrData1 = p}})

        Assert.Empty(_messages)
        Dim rows = JobRows().Rows.Cast(Of DataRow).ToList
        ' Common opening of every job parameter: file ID, 1 and Parts folder ID; five fields
        ' follow, the path second, and only the state and menu jobs fill the first.
        Dim id = $"<:{f.ID}:><:1:><:{_parts.ID}:>"
        Assert.Equal({"AddJob", "CheckinJob", "StateJob", "ButtonJob", "MenuJob"}, rows.Select(Function(r) r("JOB_NAME")))
        Assert.Equal({id & $"<::><:{p}:><::><::><::>", id & $"<::><:{p}:><::><::><::>", id & $"<:1:><:{p}:><:Review:><:1:><:2:>",
                      id & $"<::><:{p}:><::><::><::>", id & $"<:0:><:{p}:><::><::><::>"}, rows.Select(Function(r) r("JOB_PARAMETER")))
        ' Every row has type CUST, the logged-in user as sender and state 0.
        Assert.All(rows, Sub(r) Assert.Equal({"CUST", "anna", "0"}, {r("JOB_TYP"), r("JOB_FROMUSER"), CStr(r("JOB_STATE"))}))
        ' Only AddJob set WriteMachineName, so only its row holds the machine name; the others are
        ' DBNull, mapped to Nothing.
        Assert.Equal({Environment.MachineName, Nothing, Nothing, Nothing, Nothing}, rows.Select(Function(r) If(IsDBNull(r("JOB_FROMMACHINE")), Nothing, r("JOB_FROMMACHINE"))))
        ' Only AddJob set Priority; the others are written with 0.
        Assert.Equal({5, 0, 0, 0, 0}, rows.Select(Function(r) CInt(r("JOB_PRIORITY"))))
    End Sub

    <Fact>
    Public Sub EventsOutsideTheirTriggersWriteNoRows()
        SaveTriggers()
        Dim addin As IEdmAddIn5 = New ClsAddin
        addin.GetAddInInfo(New EdmAddInInfo, _vault, New EdmCmdMgr)
        ' b.txt lies in the root, outside Parts; c.doc lies in Parts but its extension is not
        ' listed.
        Dim inRoot = AddFile(_vault.RootFolder, "b.txt"), other = AddFile(_parts, "c.doc")
        For Each f In {inRoot, other}
            Dim p = f.GetLocalPath(f.GetNextFolder(f.GetFirstFolderPosition).ID)
            ' Add: outside Parts or not a listed extension; state change Review -> Released; unknown button.
            addin.OnCmd(Cmd(EdmCmdType.EdmCmd_PostAdd, _vault), {New EdmCmdData With {.mlObjectID1 = f.ID, .mbsStrData1 = p}})
            ' States 2 to 3, Review to Released, is not the configured In Work to Review.
            addin.OnCmd(Cmd(EdmCmdType.EdmCmd_PostState, _vault), {New EdmCmdData With {.mlObjectID1 = f.ID, .mlLongData1 = 2, .mlLongData2 = 3, .mbsStrData1 = p}})
        Next
        ' A wrong button name, then the right name with a wrong prefix: neither matches.
        addin.OnCmd(Cmd(EdmCmdType.EdmCmd_UIButton, _vault, comment:="SOLROTIA_QuatetorConnector<:Other:>"), {New EdmCmdData With {.mlObjectID1 = other.ID, .mbsStrData2 = other.GetLocalPath(_parts.ID)}})
        addin.OnCmd(Cmd(EdmCmdType.EdmCmd_UIButton, _vault, comment:="Other<:Print:>"), {New EdmCmdData With {.mlObjectID1 = other.ID, .mbsStrData2 = other.GetLocalPath(_parts.ID)}})
        Assert.Empty(JobRows().Rows)
        Assert.Empty(_messages)

        ' bob is neither listed nor a Designer: no menu entry for him, and his check-ins write nothing.
        Dim bob As New EdmVault5
        bob.Login("bob", "", "Test")
        Dim cmdMgr As New EdmCmdMgr
        addin = New ClsAddin
        addin.GetAddInInfo(New EdmAddInInfo, bob, cmdMgr)
        ' Only the settings command: the menu entry needs a listed user or a Designers member.
        Assert.Equal({888}, cmdMgr.Commands.Select(Function(c) c.Item1))
        ' The path is given a .txt extension so the extension matches; only the user keeps the
        ' check-in from writing a row.
        addin.OnCmd(Cmd(EdmCmdType.EdmCmd_PostUnlock, bob), {New EdmCmdData With {.mlObjectID1 = other.ID, .mbsStrData1 = other.GetLocalPath(_parts.ID).Replace(".doc", ".txt")}})
        Assert.Empty(JobRows().Rows)
        ' A user named ADMIN sees every menu entry.
        Dim admin As New EdmVault5
        ' A session whose user name is Admin.
        admin.Login("Admin", "", "Test")
        cmdMgr = New EdmCmdMgr
        Call New ClsAddin().GetAddInInfo(New EdmAddInInfo, admin, cmdMgr)
        Assert.Equal({888, 800}, cmdMgr.Commands.Select(Function(c) c.Item1))
    End Sub

    <Fact>
    Public Sub SettingsDialogsEditDatabaseAndTriggerAndTestTheConnection()
        ' Each step runs through BeginInvoke; a click that opens a modal dialog blocks inside the
        ' step while later ticks run the dialog's own step, so these three are queued in the order
        ' the dialogs open.
        [Step]("frmSettings", Sub(f)
                                  Ctl(Of TabControl)(f, "TabControl1").SelectedIndex = 1
                                  Ctl(Of Button)(f, "cmdNewDatabase").PerformClick()
                                  Ctl(Of TabControl)(f, "TabControl1").SelectedIndex = 0
                                  Ctl(Of Button)(f, "cmdNew").PerformClick()
                                  Ctl(Of Button)(f, "cmdSave").PerformClick()
                              End Sub)
        [Step]("frmDatabaseSetting", Sub(f)
                                         Ctl(Of TextBox)(f, "txtDBSettingName").Text = "JobDB"
                                         Ctl(Of TextBox)(f, "txtSQLServer").Text = Server
                                         Ctl(Of ComboBox)(f, "cboDatabase").Text = "master"
                                         Ctl(Of TextBox)(f, "txtLoginname").Text = "sa"
                                         Ctl(Of TextBox)(f, "txtSQLPassword").Text = "x"
                                         ' A database without the job table, then the server's database.
                                         Ctl(Of Button)(f, "cmdTest").PerformClick()
                                         Ctl(Of ComboBox)(f, "cboDatabase").Text = "QuateTor"
                                         ' The first test uses master, which lacks the job table,
                                         ' and fails; this one succeeds, giving the two messages
                                         ' checked below.
                                         Ctl(Of Button)(f, "cmdTest").PerformClick()
                                         Ctl(Of Button)(f, "cmdOK").PerformClick()
                                     End Sub)
        [Step]("frmTriggerSetting", Sub(f)
                                        Ctl(Of TextBox)(f, "txtJobName").Text = "StateJob"
                                        ' SelectedValue is set as a Long holding the trigger enum
                                        ' value.
                                        Ctl(Of ComboBox)(f, "cboTriggerType").SelectedValue = CLng(clsSettingsMaster.eTrigger.Post_Transition)
                                        Ctl(Of ComboBox)(f, "cboSQLServer").SelectedIndex = 0
                                        Ctl(Of TextBox)(f, "txtExtensions").Text = "txt"
                                        Ctl(Of ComboBox)(f, "cboWorkflow").SelectedIndex = 0
                                        ' Index 1 is the second state, Review; cmdAdd adds its one
                                        ' outgoing transition, Review to Released.
                                        Ctl(Of ComboBox)(f, "cboSource").SelectedIndex = 1
                                        Ctl(Of Button)(f, "cmdAdd").PerformClick()
                                        Ctl(Of Button)(f, "cmdOk").PerformClick()
                                    End Sub)
        ' The vault client's Settings command.
        Dim addin As IEdmAddIn5 = New ClsAddin
        ' Command 888 opens frmSettings modally; OnCmd returns once the steps have closed it.
        addin.OnCmd(Cmd(EdmCmdType.EdmCmd_Menu, _vault, 888), {New EdmCmdData})

        ' An empty queue shows every dialog opened and was answered.
        Assert.Empty(_steps)
        Assert.Equal({"The connection to the database failed.", "The connection to the database succeeded."}, _messages)
        Dim saved As New clsSettingsMaster(_vault)
        Dim db = Assert.Single(saved.Databases)
        Assert.Equal(JobDb.GetConnectionString, db.GetConnectionString)
        Dim trigger = Assert.Single(saved.Settings)
        ' TriggerType reads 20 as a string and RootFolder 1.
        Assert.Equal({"StateJob", "JobDB", "txt", "20", "1"}, {trigger.JobName, trigger.SQLSetting, trigger.FileExtensions, CStr(trigger.TriggerType), CStr(trigger.RootFolder)})
        ' Review (2) -> Released (3), the one transition out of Review.
        Dim t = Assert.Single(trigger.Transitions)
        Assert.Equal({2L, 3L, 1L}, {t.SourceStateID, t.TargetStateID, t.WorkflowID})
    End Sub

    <Fact>
    Public Sub UnreadableStoredSettingsLeaveEmptyListsThatSave()
        ' Both stored entries hold markup the settings cannot read.
        Dim dic = _vault.GetDictionary("WeldaTo", True)
        dic.StringSetAt("WeldaTo_Settings", "<old/>")
        dic.StringSetAt("WeldaTo_Databases", "<old/>")
        ' Reading them leaves both lists empty, so the one database and the one trigger added here
        ' are all that Save writes.
        Dim master As New clsSettingsMaster(_vault)
        master.DatabaseAdd(JobDb)
        master.SettingAdd(New clsSetting With {.JobName = "AddJob"})
        master.Save()
        Dim saved As New clsSettingsMaster(_vault)
        Assert.Equal("JobDB", Assert.Single(saved.Databases).Name)
        Assert.Equal("AddJob", Assert.Single(saved.Settings).JobName)
    End Sub

    ''' <summary>A list holding a type the serializer does not know cannot be written: the error reaches the caller.</summary>
    <Fact>
    Public Sub XmlFileSerializationErrorReachesTheCaller()
        ' A List(Of Object) holding a clsSetting cannot be serialized; the
        ' InvalidOperationException must reach the caller.
        Assert.Throws(Of InvalidOperationException)(Sub() Call New clsObject_Converter().Object_to_XMLFile(New List(Of Object) From {New clsSetting}, Path.Combine(_folder, "list.xml")))
    End Sub

End Class
