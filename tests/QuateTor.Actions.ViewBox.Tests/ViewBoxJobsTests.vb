Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports ViewBox
Imports QuateTor.Actions.ViewBox.Tests.JobRun

Public Class ViewBoxJobsTests

    Public Sub New()
        ' xUnit creates a new instance for every test, so Init runs each time but sets the
        ' database up only on the first call.
        ViewBoxDb.Init()
    End Sub

    <Fact>
    Public Sub InfoJobs()
        Dim g = ViewBoxDb.Parts.Guid
        ' ClassAreaGuid and LinkAreaGuid both name the Parts class, the second in lowercase, and
        ' the class is still found. Because Parts links to itself, the connected class's link
        ' table is ViewBox_Connected.
        Dim run As New JobRun(Act("ViewBoxInfo", "ClassGuid", g, "ClassName", "%N%", "ClassDatasourceView", "%VR%", "ClassDatasourceViewWrite", "%VW%",
                                  "ClassDatasourceIndex", "%I%", "ConnectedClassesGuids", "%CC%", "ClassAreaGuid", g, "LinkAreaGuid", g.ToLower,
                                  "ConnectedClassName", "%CN%", "ConnectedClassTableWrite", "%TW%"),
                              Act("ViewBoxDatasourceInfo", "Informations", "%INFO%"))
        Assert.Null(run.Error)
        Assert.Equal({"Parts", "vParts", "Parts", "DPSGUID", "Structure", "ViewBox_Connected"}, {"%N%", "%VR%", "%VW%", "%I%", "%CN%", "%TW%"}.Select(Function(v) run.Var(v)))
        ' The class's only link points back to itself, so the list holds just its own GUID.
        Assert.Equal({g}, run.Var("%CC%"))
        Dim info = CType(run.Var("%INFO%"), IViewBoxInfo)
        Dim cls = info.Classes.Single(Function(c) c.Name = "Parts")
        Assert.Equal("vParts", cls.ViewRead)
        ' The link's class is the same object as the class that owns it, not a second instance.
        Assert.Same(cls, cls.ConnectedClasses.Single().Class)
        Assert.Equal("Die Klasse 'X' wurde nicht gefunden.", New JobRun(Act("ViewBoxInfo", "ClassGuid", "X", "ClassName", "%N%")).Error)
    End Sub

    <Fact>
    Public Sub SqlJob()
        Dim folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        ' The statement file holds %TRIGGER%, which is filled with the job's trigger, Steel. Bolt
        ' and Nut are the steel parts, and they come back in name order.
        IO.File.WriteAllText(Path.Combine(folder, "steel.sql"), "SELECT Name FROM vParts WHERE Material='%TRIGGER%' ORDER BY Name")
        ' The job is saved into folder and loaded from there, since steel.sql is given as a name
        ' relative to it. The trigger is set on the loaded job before it runs.
        Dim file = Save(folder, Act("ViewBoxSql", "Datasource", "Class", "ClassGuid", ViewBoxDb.Parts.Guid, "SqlStatement", "steel.sql", "Datatable", "%T%"),
                                Act("ViewBoxSql", "SqlStatement", "SELECT COUNT(*) FROM ViewBox_Classes", "Datatable", "%C%"),
                                Act("ViewBoxSql", "SqlStatement", "missing.sql"))
        Dim job = QuateTor.JobFile.Load(file, False)
        job.Async = False
        job.Trigger = "Steel"
        Dim err As Exception = Nothing
        AddHandler job.Completed, Sub(s, e) err = e.Error
        job.Run()
        Assert.Equal({"Bolt", "Nut"}, CType(job.RunContext.Variable.Get("T"), DataTable).Rows.Cast(Of DataRow).Select(Function(r) r(0)))
        ' Parts is the only class stored, so the count is 1.
        Assert.Equal(1, CInt(CType(job.RunContext.Variable.Get("C"), DataTable).Rows(0)(0)))
        Assert.Equal("Die SQL-Datei 'missing.sql' wurde nicht gefunden.", err.Message)
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub ReturnJob()
        Dim run As New JobRun(Act("ViewBoxReturn", "RefreshLinkArea", True, "CloseViewBox", True))
        ' Each property set to True adds its flag, so the return value combines both with Or.
        Assert.Equal(ActionExecuteEnum.RefreshLinkArea Or ActionExecuteEnum.CloseViewBox, run.Var("ViewBox_ActionExecuteReturn"))
    End Sub

    ''' <summary>A task's staged rows: a new part E and a new name for D go into Parts, the link D-E of the
    ''' source into the class's link to itself; the old link D-A of the task's parent D is deleted.</summary>
    <Fact>
    Public Sub UpdateMetaAndParentChildJob()
        Dim g = ViewBoxDb.Parts.Guid
        ' The staged tables carry the task id in GUID. DPSGUID is the staging id that the links in
        ' PcSrc refer to, and DPSKeyID is the part's key in Parts.
        ViewBoxDb.Sql("CREATE TABLE MetaSrc (GUID nvarchar(50), DPSGUID nvarchar(50), DPSKeyID nvarchar(50), Name nvarchar(100), Material nvarchar(50))")
        ViewBoxDb.Sql("CREATE TABLE PcSrc (GUID nvarchar(50), DPSGUIDParent nvarchar(50), DPSGUIDChild nvarchar(50))")
        ' Only task T1's rows are applied: m1 renames D to Disc, m2 inserts E, and F of task T2
        ' stays out.
        ViewBoxDb.Sql("INSERT INTO MetaSrc VALUES ('T1','m1','D','Disc',NULL), ('T1','m2','E','Eye bolt','Alu'), ('T2','m3','F','Other',NULL)")
        ' The staged link m1 to m2 is translated through DPSKeyID into D to E.
        ViewBoxDb.Sql("INSERT INTO PcSrc VALUES ('T1','m1','m2')")
        ViewBoxDb.Sql($"INSERT INTO ViewBox_Connected (GUID, GUID_1, DPSGUID_1, GUID_2, DPSGUID_2, Equal) VALUES ('old','{g}','D','{g}','A',0)")
        Dim run As New JobRun(Act("UpdateMetaAndParentChild", "MetaDataTableSource", "MetaSrc", "ParentChildTableSource", "PcSrc", "ClassGuid", g, "DpsTaskId", "T1"))
        Assert.Null(run.Error)
        Assert.Equal({"D Disc", "E Eye bolt"}, ViewBoxDb.Rows("SELECT DPSGUID, Name FROM Parts WHERE DPSGUID IN ('D','E','F') ORDER BY DPSGUID").Rows.Cast(Of DataRow).Select(Function(r) r(0) & " " & r(1)))
        ' The query reads every link from D within the class, so a remaining D-A row would show up
        ' as a second entry.
        Assert.Equal({"D E 0"}, ViewBoxDb.Rows($"SELECT * FROM ViewBox_Connected WHERE GUID_1='{g}' AND GUID_2='{g}' AND DPSGUID_1='D'").Rows.Cast(Of DataRow).Select(Function(r) r("DPSGUID_1") & " " & r("DPSGUID_2") & " " & r("Equal")))
        ' Without DpsTaskId, the step ends with an error.
        Assert.Equal("Es wurde keine DPS-Task-ID angegeben.", New JobRun(Act("UpdateMetaAndParentChild", "MetaDataTableSource", "MetaSrc", "ParentChildTableSource", "PcSrc", "ClassGuid", g)).Error)
    End Sub

    ''' <summary>A key id with a quote: its link is stored like any other.</summary>
    <Fact>
    Public Sub UpdateParentChildKeyWithQuote()
        Dim g = ViewBoxDb.Parts.Guid
        ViewBoxDb.Sql("CREATE TABLE MetaQ (GUID nvarchar(50), DPSGUID nvarchar(50), DPSKeyID nvarchar(50), Name nvarchar(100))")
        ViewBoxDb.Sql("CREATE TABLE PcQ (GUID nvarchar(50), DPSGUIDParent nvarchar(50), DPSGUIDChild nvarchar(50))")
        ' The quote is doubled only inside the SQL literals; the stored key is O'Ring.
        ViewBoxDb.Sql("INSERT INTO MetaQ VALUES ('T9','q1','O''Ring','O-ring'), ('T9','q2','G','Gasket')")
        ViewBoxDb.Sql("INSERT INTO PcQ VALUES ('T9','q1','q2')")
        Dim run As New JobRun(Act("UpdateMetaAndParentChild", "MetaDataTableSource", "MetaQ", "ParentChildTableSource", "PcQ", "ClassGuid", g, "DpsTaskId", "T9"))
        Assert.Null(run.Error)
        Assert.Equal({"G"}, ViewBoxDb.Rows($"SELECT DPSGUID_2 FROM ViewBox_Connected WHERE GUID_1='{g}' AND DPSGUID_1='O''Ring'").Rows.Cast(Of DataRow).Select(Function(r) r(0)))
    End Sub

    ''' <summary>A staged part without a key id can't be written into Parts: the job ends with the write's error.</summary>
    <Fact>
    Public Sub UpdateMetaWriteErrorReported()
        ViewBoxDb.Sql("CREATE TABLE MetaN (GUID nvarchar(50), DPSGUID nvarchar(50), DPSKeyID nvarchar(50), Name nvarchar(100))")
        ViewBoxDb.Sql("CREATE TABLE PcN (GUID nvarchar(50), DPSGUIDParent nvarchar(50), DPSGUIDChild nvarchar(50))")
        ViewBoxDb.Sql("INSERT INTO MetaN VALUES ('T5','n1',NULL,'Nameless')")
        ' DPSGUID in Parts is a NOT NULL primary key, so a part with a NULL key id cannot be
        ' inserted.
        Assert.NotNull(New JobRun(Act("UpdateMetaAndParentChild", "MetaDataTableSource", "MetaN", "ParentChildTableSource", "PcN", "ClassGuid", ViewBoxDb.Parts.Guid, "DpsTaskId", "T5")).Error)
        ' Nothing from the failed write remains in Parts.
        Assert.Empty(ViewBoxDb.Rows("SELECT * FROM Parts WHERE Name='Nameless'").Rows)
    End Sub

    ''' <summary>The editor dialog changes the record of the class area: its Name is written through the class's write view.</summary>
    <Fact>
    Public Sub EditorJob()
        ' The editor's arguments reach it as the job's parameter list. The list holding C matches
        ' the Parts row C, whose name Plate the dialog shows.
        Dim args As New List(Of Object) From {ViewBoxDb.Parts.Guid, "", New List(Of String) From {"C"}, New List(Of String), "0", "0", "x.exe"}
        ' The job runs on a pool thread because the editor dialog blocks until it is closed, while
        ' the test thread drives the dialog.
        Dim runner = Threading.Tasks.Task.Run(Function() New JobRun(args, Act("ViewBoxEditor", "Editor", "Edit")))
        Dim form As Form = Nothing
        ' Polls up to 200 times at 100 ms, about 20 seconds, until the form exists and has a
        ' window handle, which Invoke needs.
        For i = 1 To 200
            form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType().Name = "ViewBoxEditorForm")
            If form IsNot Nothing AndAlso form.IsHandleCreated Then Exit For
            Threading.Thread.Sleep(100)
        Next
        ' Invoke runs the edits on the form's own UI thread.
        form.Invoke(Sub()
                        Dim grid = CType(form.Controls.Find("dgvData", True)(0), DataGridView)
                        Dim row = CType(grid.DataSource, DataTable).Rows.Cast(Of DataRow).Single(Function(r) CStr(r("DisplayName")) = "Name")
                        Assert.Equal("Plate", row("Value"))
                        row("Value") = "Cover plate"
                        CType(form.Controls.Find("OK_Button", True)(0), Button).PerformClick()
                    End Sub)
        ' Result waits for the job, which ends once OK has closed the dialog.
        Dim run = runner.Result
        Assert.Null(run.Error)
        Assert.Equal(ActionExecuteEnum.ExecuteOnMaster, run.Var("ViewBox_ActionExecuteReturn"))
        ' The new name is read back from Parts, the class's write view.
        Assert.Equal("Cover plate", ViewBoxDb.Rows("SELECT Name FROM Parts WHERE DPSGUID='C'").Rows(0)(0))
        ' An unknown class Y ends the job with the editor's error.
        Assert.Equal("viewbox editor failed: Die Klasse 'Y' existiert nicht.", New JobRun(New List(Of Object) From {"Y", "", Nothing, Nothing, "0", "0"}, Act("ViewBoxEditor")).Error)
    End Sub

End Class
