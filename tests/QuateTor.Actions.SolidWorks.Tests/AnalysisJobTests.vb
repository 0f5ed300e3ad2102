Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml.Linq
Imports Microsoft.Win32
Imports SOLROTIA.FrameWork.Common
Imports Xunit
Imports Sw = SolidWorks.Interop.sldworks

''' <summary>
''' Snapshots, the BOM export to the temp tables, the design check and the import options. The SQL
''' Server replacement is started once in-process, with the server database (MetaData, ParentChild)
''' made by the framework's Database.Create; the snapshot table is made by the action itself.
''' </summary>
Public Class AnalysisJobTests

    ''' <summary>
    ''' Built once, on first use of the class, by StartServer; the value has the "host,port" form
    ''' that SqlClient accepts as a Data Source, and every query and database step in these tests
    ''' points at it.
    ''' </summary>
    Private Shared ReadOnly Server As String = StartServer()

    ''' <summary>
    ''' Starts the in-process TDS server on port 0, so that it takes a free port, and keeps its data
    ''' in a fresh temp folder, then creates the QuateTor database with the server tool's tables
    ''' (MetaData, ParentChild) before any test runs.
    ''' </summary>
    Private Shared Function StartServer() As String
        Dim tds As New Global.SqlServer.TdsServer(0, Folder())
        tds.Start()
        Dim result = "127.0.0.1," & tds.Port
        Dim ex As Exception = Nothing
        ' Create reports failure through a non-zero result plus the out exception; throwing it
        ' here fails the type initializer, so every test of the class fails at its first use of
        ' Server.
        If DPSTools.Database.Create(result, "QuateTor", False, "sa", "x", DPSTools.Database.SolrotiaTool.Server, ex) <> 0 Then Throw ex
        Return result
    End Function

    ''' <summary>
    ''' Each call makes its own folder, "sw-" plus the GUID's 32 hex digits ("N" format), so tests
    ''' never share documents, reports or snapshots.
    ''' </summary>
    Private Shared Function Folder() As String
        Dim dir = Path.Combine(Path.GetTempPath(), "sw-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ''' <summary>
    ''' Runs any SQL through the adapter, which opens and closes the connection itself; ALTER TABLE
    ''' statements go through here too and simply leave the returned table empty.
    ''' </summary>
    Private Shared Function Query(sql As String) As DataTable
        Dim dt As New DataTable
        Using da As New SqlDataAdapter(sql, $"Data Source={Server};User ID=sa;Password=x;Initial Catalog=QuateTor")
            da.Fill(dt)
        End Using
        Return dt
    End Function

    ''' <summary>
    ''' Puts the German-named connection properties first and the caller's pairs after them, e.g.
    ''' Db("Snapshot", "Tabelle", "SnapshotOld") yields ten connection values followed by the two
    ''' table values.
    ''' </summary>
    Private Shared Function Db(type As String, ParamArray props As Object()) As XElement
        Return JobRun.Sw(type, New Object() {"Server", Server, "Datenbank", "QuateTor", "WindowsAuthentifizierung", "False", "Benutzer", "sa", "Kennwort", "x"}.Concat(props).ToArray())
    End Function

    <Fact>
    Public Sub SnapshotsOfConfigurationsAndSheets()
        Dim dir = Folder()
        Dim part = Path.Combine(dir, "Snap.SLDPRT"), drw = Path.Combine(dir, "Snap.SLDDRW")
        ' Two configurations with A active, and the mass, the center of mass and the failing
        ' feature that the snapshot rows are checked against below; the third coordinate 3 becomes
        ' Massenmittelpunkt_Z.
        Call <Document Type="1" ActiveConfiguration="A" Mass="2.5" CenterOfMass="1 2 3">
                 <Configuration Name="A"/><Configuration Name="B"/><Feature Name="Cut1" Type="Cut" Error="1"/>
             </Document>.Save(part)
        Call <Document Type="3"><Sheet Name="S1"/><Sheet Name="S2"/></Document>.Save(drw)
        ' a.png is saved before the pixel is set, so b.png differs from it in exactly one pixel,
        ' at (1,1).
        Dim a = Path.Combine(dir, "a.png"), b = Path.Combine(dir, "b.png")
        Using bmp As New Drawing.Bitmap(8, 8)
            bmp.Save(a, Drawing.Imaging.ImageFormat.Png)
            bmp.SetPixel(1, 1, Drawing.Color.Red)
            bmp.Save(b, Drawing.Imaging.ImageFormat.Png)
        End Using
        ' Order matters: the part is snapshotted and saved while it is open, then the drawing is
        ' opened and its sheets compared before SnapshotDrawing; the result picture's name carries
        ' the sheet name S2, the only sheet expected to count a drawing error.
        Dim run As New JobRun(JobRun.Sw("OpenSWX", "AddIns", "False"), JobRun.Sw("OpenDoc", "FilePath", part),
                              Db("Snapshot"), JobRun.Sw("SaveDoc"), JobRun.Sw("OpenDoc", "FilePath", drw),
                              JobRun.Sw("ComparePicture", "Picture1", a, "Picture2", b, "ResultPicture", Path.Combine(dir, "diff-S2.tif")),
                              Db("SnapshotDrawing"), JobRun.Sw("CloseSWX", "StopAllSolidWorks", "True"))
        Assert.Null(run.Completed?.Error)
        ' Sorting by document name puts Snap.SLDDRW before Snap.SLDPRT, so rows 0 and 1 are the
        ' sheets S1 and S2 and rows 2 and 3 are the configurations A and B.
        Dim rows = Query("SELECT * FROM Snapshot WHERE DokumentPfad = '" & dir & "' ORDER BY Dokument, Konfiguration").Rows.Cast(Of DataRow).ToArray()
        Assert.Equal({"S1", "S2", "A", "B"}, rows.Select(Function(r) CStr(r("Konfiguration"))))
        Assert.Equal({0.0, 1.0}, {CDbl(rows(0)("Zeichnungsfehler")), CDbl(rows(1)("Zeichnungsfehler"))})
        Assert.Equal(2.5, CDbl(rows(3)("Masse")))
        Assert.Equal(3.0, CDbl(rows(3)("Massenmittelpunkt_Z")))
        Assert.Equal({1.0, 1.0}, {CDbl(rows(0)("SW_SP")), CDbl(rows(3)("SW_SP"))})
        Assert.Equal(1, CInt(rows(2)("WhatsWrong")))
        Assert.Contains("(ERROR)", CStr(rows(2)("WhatsWrongText")))
        ' All configurations were measured; the active one is shown again afterwards.
        Assert.Equal("A", XElement.Load(part).@ActiveConfiguration)
    End Sub

    <Fact>
    Public Sub SnapshotAddsEveryMissingColumnToAnOlderTable()
        Dim part = Path.Combine(Folder(), "Old.SLDPRT")
        Call <Document Type="1"><Configuration Name="A"/></Document>.Save(part)
        ' A lambda, so that the very same job can run once to create SnapshotOld and once more
        ' against the altered table.
        Dim snap = Function() New JobRun(JobRun.Sw("OpenSWX", "AddIns", "False"), JobRun.Sw("OpenDoc", "FilePath", part),
                                         Db("Snapshot", "Tabelle", "SnapshotOld"), JobRun.Sw("CloseSWX", "StopAllSolidWorks", "True"))
        Assert.Null(snap().Completed?.Error)
        ' Both columns are dropped from the table the first run made, and the second run must add
        ' them back.
        Query("ALTER TABLE SnapshotOld DROP COLUMN Konfiguration")
        Query("ALTER TABLE SnapshotOld DROP COLUMN JobLaufGUID")
        Assert.Null(snap().Completed?.Error)
        ' The first run's row lost its Konfiguration value when the column was dropped, so exactly
        ' one row, the second run's, has both values.
        Assert.Equal(1, Query("SELECT * FROM SnapshotOld WHERE Konfiguration = 'A' AND JobLaufGUID IS NOT NULL").Rows.Count)
    End Sub

    <Fact>
    Public Sub BomOfAnAssemblyToTheTempTables()
        Dim dir = Folder()
        Dim asm = Path.Combine(dir, "Bom.SLDASM"), template = Path.Combine(dir, "bom.sldbomtbt")
        Call <Document Type="2">
                 <Property Name="Project" Type="30" Value="P-7"/><Configuration Name="Default"/>
                 <Component Name="Frame-1" Path="Frame.SLDASM"><Component Name="Bolt-1" Path="Bolt.SLDPRT"/></Component>
                 <Component Name="Nut-1" Path="Nut.SLDPRT"/><Component Name="Nut-2" Path="Nut.SLDPRT"/>
             </Document>.Save(asm)
        ' The template only has to exist; its content is never checked.
        File.WriteAllText(template, "")
        Dim datasource = JobRun.Step("QuateTor.Actions.Database", "Datasource", "Connector", "MicrosoftSqlServer", "Server", Server, "Database", "QuateTor",
                                     "IntegratedSecurity", "False", "User", "sa", "Password", "x", "Datasource", "%DS%")
        ' The first export gets every option and sets PID; the second names only the datasource,
        ' so it must find an existing table.
        Dim run As New JobRun(datasource, JobRun.Sw("OpenSWX", "AddIns", "False"), JobRun.Sw("OpenDoc", "FilePath", asm),
                              JobRun.Sw("BomTableToTempDb", "Datasource", "%DS%", "CreateBomTable", "Always", "BomTableTemplate", template,
                                        "BomType", "IndentedNumberingTypeDetailed", "MainAssemblyProperties", "Project",
                                        "MetaDataAlias", "PART NUMBER" & vbCrLf & "ITEM NO.", "ParentChildAlias", "QTY.", "ProcessId", "%PID%"),
                              JobRun.Sw("BomTableToTempDb", "Datasource", "%DS%"))
        ' The second export asks for an existing table: the first one's was removed after reading.
        Assert.False(run.Job.ActionItems(run.Job.ActionItems.Count - 1).Succeed)
        ' Index 3 is the first BOM export, after Datasource, OpenSWX and OpenDoc.
        Assert.True(run.Job.ActionItems(3).Succeed)
        CType(run.Var("SOLIDWORKS"), Sw.SldWorks).ExitApp()
        Dim id = CStr(run.Var("PID"))
        Dim meta = Query($"SELECT DPSGUID, Attribute01, Attribute02 FROM MetaData WHERE GUID = '{id}'").Rows.Cast(Of DataRow).ToArray()
        ' The first row holds the main assembly's Project property; Nut-1 and Nut-2 collapse into
        ' a single Nut row.
        Assert.Equal({"P-7", "Frame", "Bolt", "Nut"}, meta.Select(Function(r) CStr(r("Attribute01"))))
        ' Item numbers of the component rows in tree order: Frame 1, its Bolt 1.1, Nut 2.
        Assert.Equal({"1", "1.1", "2"}, meta.Skip(1).Select(Function(r) CStr(r("Attribute02"))))
        Dim links = Query($"SELECT DPSGUIDParent, DPSGUIDChild, Attribute01 FROM ParentChild WHERE GUID = '{id}'").Rows.Cast(Of DataRow).ToArray()
        Dim guidOf = Function(i As Integer) CStr(meta(i)("DPSGUID"))
        ' Links with their QTY.: main to Frame 1, Frame to Bolt 1, and main to Nut 2 for the two
        ' instances.
        Assert.Equal({(guidOf(0), guidOf(1), "1"), (guidOf(1), guidOf(2), "1"), (guidOf(0), guidOf(3), "2")},
                     links.Select(Function(r) (CStr(r(0)), CStr(r(1)), CStr(r(2)))))
    End Sub

    <Fact>
    Public Sub DesignCheckCountsAndCorrectsAndKeepsItsReport()
        Dim dir = Folder()
        Dim part = Path.Combine(dir, "Check.SLDPRT"), standard = Path.Combine(dir, "std.xml"), report = Path.Combine(dir, "report")
        ' The part carries only Author, so Number (Critical), Material (High) and Finish (Low) are
        ' missing against the standard.
        Call <Document Type="1"><Property Name="Author" Type="30" Value="me"/><Configuration Name="Default"/></Document>.Save(part)
        Call <Standard>
                 <Property Name="Author" Severity="High"/><Property Name="Material" Severity="High" Value="Steel"/>
                 <Property Name="Number" Severity="Critical"/><Property Name="Finish" Severity="Low"/>
             </Standard>.Save(standard)
        ' Started directly so that GetOpenSwx attaches to a running host, and without the
        ' design-check add-in for the first run.
        Dim host As New Sw.SldWorksClass()
        Dim noAddin As New JobRun(JobRun.Sw("GetOpenSwx"), JobRun.Sw("OpenDoc", "FilePath", part),
                                  JobRun.Sw("DesignChecker", "StandardFile", standard, "ReportDirectory", report))
        Assert.NotNull(noAddin.Completed?.Error)
        host.LoadAddIn(GetType(Global.SWDesignChecker.SWDesignCheck).Assembly.Location)
        Dim check = Function(autoCorrect As Boolean) New JobRun(JobRun.Sw("GetOpenSwx"), JobRun.Sw("OpenDoc", "FilePath", part),
                                  JobRun.Sw("DesignChecker", "StandardFile", standard, "ReportDirectory", report, "AutoCorrect", autoCorrect,
                                            "ErrorCountCritical", "%C%", "ErrorCountHigh", "%H%", "ErrorCountLow", "%L%", "ErrorCountTotal", "%T%"))
        Dim corrected = check(True)
        Assert.Null(corrected.Completed?.Error)
        ' Critical 1 (Number), High 0 because Author is present and Material has a Value
        ' AutoCorrect can set, Low 1 (Finish), total 2.
        Assert.Equal({1, 0, 1, 2}, {CInt(corrected.Var("C")), CInt(corrected.Var("H")), CInt(corrected.Var("L")), CInt(corrected.Var("T"))})
        Assert.True(File.Exists(Path.Combine(report, "Check.xml")))
        ' The report is never overwritten: a second check ends the job with an error.
        Assert.NotNull(check(False).Completed?.Error)
        host.ExitApp()
    End Sub

    ''' <summary>The design-check add-in registered as the host's installer does: the host started with add-ins has
    ''' it loaded; started without, the check loads it by its ProgId. Either way the report is written.</summary>
    <Fact>
    Public Sub DesignCheckOfAHostStartedWithOrWithoutAddins()
        Dim dir = Folder()
        Dim part = Path.Combine(dir, "Check.SLDPRT"), standard = Path.Combine(dir, "std.xml")
        Call <Document Type="1"><Configuration Name="Default"/></Document>.Save(part)
        Call <Standard><Property Name="Number" Severity="Critical"/></Standard>.Save(standard)
        ' "B" formats the GUID in braces, the form used in the CLSID and AddIns registry paths.
        Dim addin = GetType(Global.SWDesignChecker.SWDesignCheck), clsid = addin.GUID.ToString("B"), progId = "SWDesignChecker.SWDesignCheck.2024"
        Dim check = Function(addIns As Boolean) New JobRun(JobRun.Sw("OpenSWX", "AddIns", addIns), JobRun.Sw("OpenDoc", "FilePath", part),
                                                           JobRun.Sw("DesignChecker", "StandardFile", standard, "ReportDirectory", Path.Combine(dir, addIns.ToString())),
                                                           JobRun.Sw("CloseSWX", "StopAllSolidWorks", "True"))
        Registry.ClassesRoot.CreateSubKey($"CLSID\{clsid}\InprocServer32").SetValue("CodeBase", New Uri(addin.Assembly.Location).AbsoluteUri)
        ' Lists the add-in under the host's AddIns key, which the run with AddIns True is expected
        ' to load from.
        Registry.LocalMachine.CreateSubKey("SOFTWARE\SolidWorks\AddIns\" & clsid).SetValue("", 0)
        Try
            Assert.Null(check(True).Completed?.Error)
            ' The ProgId is registered only now, before the run that starts the host without
            ' add-ins and has to load the checker by ProgId.
            Registry.ClassesRoot.CreateSubKey(progId & "\CLSID").SetValue("", clsid)
            Assert.Null(check(False).Completed?.Error)
            Assert.True(File.Exists(Path.Combine(dir, "True", "Check.xml")) AndAlso File.Exists(Path.Combine(dir, "False", "Check.xml")))
        Finally
            ' False lets cleanup pass when a key is missing, e.g. the ProgId key if the first
            ' check failed before it was written.
            Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\SolidWorks\AddIns\" & clsid, False)
            Registry.ClassesRoot.DeleteSubKeyTree(progId, False)
            Registry.ClassesRoot.DeleteSubKeyTree("CLSID\" & clsid, False)
        End Try
    End Sub

    <Fact>
    Public Sub ImportOptionsSetTheHostPreferences()
        Dim run As New JobRun(JobRun.Sw("OpenSWX", "AddIns", "False"),
                              JobRun.Sw("ImportOptions", "UseBrep", "True", "ImportSolidSurface", "False", "CustomizedImportTolerance", "True", "CustomToleranceValue", "0.5"))
        Dim host = CType(run.Var("SOLIDWORKS"), Sw.SldWorks)
        Assert.Null(run.Completed?.Error)
        Assert.Equal({3, 1}, {host.GetUserPreferenceIntegerValue(12), host.GetUserPreferenceIntegerValue(141)})
        Assert.True(host.GetUserPreferenceToggle(162))
        ' The entered 0.5 is expected back as 0.0005, a thousandth of the value, compared to 10
        ' decimal places.
        Assert.Equal(0.0005, host.GetUserPreferenceDoubleValue(58), 10)
        host.ExitApp()
        ' A tolerance that is not a number has to end the job with an error.
        Dim bad As New JobRun(JobRun.Sw("OpenSWX", "AddIns", "False"),
                              JobRun.Sw("ImportOptions", "CustomizedImportTolerance", "True", "CustomToleranceValue", "fine"))
        Assert.NotNull(bad.Completed?.Error)
        CType(bad.Var("SOLIDWORKS"), Sw.SldWorks).ExitApp()
        ' The default tolerance on a machine whose culture groups digits with ".".
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        ' Under de-DE "." groups digits, so reading the default tolerance with the thread's
        ' culture would give a different value; the Finally restores the culture for later tests.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Dim de As JobRun
        Try
            de = New JobRun(JobRun.Sw("OpenSWX", "AddIns", "False"), JobRun.Sw("ImportOptions", "CustomizedImportTolerance", "True"))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        ' With no CustomToleranceValue given, the default is expected to read back as 0.000001.
        Assert.Equal(0.000001, CType(de.Var("SOLIDWORKS"), Sw.SldWorks).GetUserPreferenceDoubleValue(58), 10)
        CType(de.Var("SOLIDWORKS"), Sw.SldWorks).ExitApp()
    End Sub

End Class
