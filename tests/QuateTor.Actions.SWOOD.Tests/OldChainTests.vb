Imports System.IO
Imports Xunit
Imports QuateTor.Actions.SWOOD.Tests.SwoodJob

''' <summary>
''' The old chain as one job: a SOLIDWORKS BOM and a SWOOD report imported, merged by alias lists,
''' pre-processed by the OW.xml control file and written by each post-processor.
''' </summary>
Public Class OldChain
    Public ReadOnly Dir As String = TempDir()
    Friend ReadOnly Run As SwoodJob

    ''' <summary>The MetaData names of the SWOOD report, Attribute01.. in this order (as OW.xml maps them).</summary>
    Friend Shared ReadOnly SwoodAlias As String = String.Join(vbCrLf, {"Dateiname", "Konfigurationsname", "Zuschnittselement", "DateitypSWX",
        "Stuecklistentyp", "Stuecklistenexplorer", "PANummer", "PNummer", "BMenge", "BMengeVon", "Beschreibung", "Artikelnummer", "Laenge", "Breite",
        "Dicke", "Tiefe", "Hoehe", "BreiteLaenge", "TiefeBreite", "HoeheDicke", "KantenVorBelag", "KantenEckeVL", "KantenEckeVR", "KantenEckeHL",
        "KantenEckeHR", "Zeilentyp", "ZeilentypId", "Artikel", "FertigLaenge", "FertigBreite", "FertigDicke", "Reihenfolge", "PJNummer"})

    Public Sub New()
        ' OW.xml holds the output nodes; its Standardparameter is written here: the MetaData columns in the
        ' order of the alias list, the ParentChild columns where the BOM import and StdPre put them.
        Dim ow = Path.Combine(Dir, "OW.xml")
        Dim control = XDocument.Load(Path.Combine(DataDir, "OW.xml"))
        Dim param = Function(name As String, table As String, i As Integer) New XElement("parameter", New XAttribute("NAME", name), New XAttribute("TABELLE", table), New XAttribute("FELD", $"Attribute{i + 1:00}"))
        control.Root.AddFirst(New XElement("Standardparameter",
            SwoodAlias.Replace("Konfigurationsname", "Konfiguration").Split({vbCrLf}, StringSplitOptions.None).Select(Function(n, i) param(n, "MetaData", i)),
            "Dateiname Konfiguration Zuschnittselement - Position Menge Zeilentyp PositionAusgabe PositionPosNr PositionLfdNr MengeAusgabe TeilzeileNeu GesamtMenge".Split(" "c).
                Select(Function(n, i) param(n, "ParentChild", i)).Where(Function(p) p.@NAME <> "-")))
        control.Save(ow)
        Directory.CreateDirectory(Path.Combine(Dir, "pm"))
        Dim post = Function(type As String, fileProp As String, file As String)
                       Return Sw(type, "DpsTaskId", "O", "XmlFile", ow, "Datasource", "%DS%", fileProp, Path.Combine(Dir, file))
                   End Function
        Run = New SwoodJob(Dir, DatasourceStep(),
            Sw("BomXmlImport2", "SwoodHelperXmlFile", Path.Combine(DataDir, "SWOODHelper.xml"), "XmlFile", Path.Combine(DataDir, "swx-bom.xml"), "SolrotiaTaskId", "O-SWX", "Datasource", "%DS%"),
            Sw("SWOOD_XML_Import", "XmlFile", Path.Combine(DataDir, "swood-report-flat.xml"), "MetaDataAlias", SwoodAlias, "Datasource", "%DS%", "DpsTaskId", "%SWOOD%"),
            Sw("BomMerge", "UseAliasSets", False, "SolrotiaTaskId1", "O-SWX", "MetaDataAlias1", "Dateiname" & vbCrLf & "Konfigurationsname" & vbCrLf & "Zuschnittselement",
               "SolrotiaTaskId2", "%SWOOD%", "MetaDataAlias2", SwoodAlias, "SolrotiaTaskId", "O", "Datasource", "%DS%"),
            Sw("StdPre", "SolrotiaTaskId", "O", "XmlFile", ow, "Datasource", "%DS%"),
            post("OsdPost", "StkFile", "order.stk"),
            post("ControllerMESPost", "ExportFile", "mes.xml"),
            Sw("ProductionManagerPost", "DpsTaskId", "O", "XmlFile", ow, "Datasource", "%DS%", "ExportPath", Path.Combine(Dir, "pm"), "ZipFile", Path.Combine(Dir, "pm.zip")),
            post("AmsPost", "ExportFile", "ams.xml"),
            post("ValmetraPost", "ExportFile", "order.c2h"),
            post("StandardPost", "ExportFile", "std.xml"))
    End Sub
End Class

Public Class OldChainTests
    Implements IClassFixture(Of OldChain)

    Private ReadOnly C As OldChain

    Public Sub New(chain As OldChain)
        C = chain
    End Sub

    Private Function Out(file As String) As String
        Assert.Null(C.Run.Error)
        Return Path.Combine(C.Dir, file)
    End Function

    ''' <summary>The SWOOD values reach the SOLIDWORKS rows by Dateiname, Konfigurationsname and Zuschnittselement;
    ''' StdPre numbers the positions, adds a part line below each and works out the quantities.</summary>
    <Fact>
    Public Sub MergeAndPreprocess()
        Out("")
        Dim seite = Rows("MetaData", "O").Select("Attribute01='Seite'")
        Assert.Equal(2, seite.Length)
        Assert.All(seite, Sub(r) Assert.Equal({"Seitenwand", "720", "720", "560", "19"}, {r("Attribute11"), r("Attribute13"), r("Attribute18"), r("Attribute19"), r("Attribute20")}))
        Dim pc = Rows("ParentChild", "O").Rows.Cast(Of DataRow).Select(Function(r) $"{r("Attribute07")}:{r("Attribute08")}:{r("Attribute11")}:{r("Attribute13")}")
        Assert.Equal({"P:1:2:2", "P:2:1:1", "PA:::", "T:1.1:1:2", "T:2.1:1:1"}, pc.OrderBy(Function(x) x).ToArray)
    End Sub

    ''' <summary>Second-level quantity of a part two levels below a position: its Menge times all levels above (4 × 3 × 2),
    ''' whatever the order in which the rows are worked through.</summary>
    <Fact>
    Public Sub StdPreSecondLevelQuantityOfNestedPart()
        Out("")
        Using cn As New SqlClient.SqlConnection($"Data Source={Server};User ID=sa;Password=x;Initial Catalog={SwoodJob.Database}")
            cn.Open()
            For Each r In {"-:m:Schrank:2::", "m:a:Korpus:2:1:2", "a:b:Seitenteil:2:1.1:3", "b:c:Platte:1:1.1.1:4"}.Select(Function(x) x.Split(":"c))
                Using cmd As New SqlClient.SqlCommand("INSERT INTO MetaData (GUID, DPSGUID, Attribute01, Attribute04) VALUES ('Q', @p1, @p2, @p3);" & If(r(0) = "-", "",
                        "INSERT INTO ParentChild (GUID, DPSGUIDParent, DPSGUIDChild, Attribute01, Attribute05, Attribute06) VALUES ('Q', @p0, @p1, @p2, @p4, @p5)"), cn)
                    For i = 0 To 5 : cmd.Parameters.AddWithValue("@p" & i, r(i)) : Next
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
        Dim run As New SwoodJob(TempDir(), DatasourceStep(), Sw("StdPre", "SolrotiaTaskId", "Q", "XmlFile", Path.Combine(C.Dir, "OW.xml"), "Datasource", "%DS%",
                                                            "QuantityType", "StructuralQuantitySecondLevel", "PartLines", False))
        Assert.Null(run.Error)
        Assert.Equal("1.1.1:24", Rows("ParentChild", "Q").Select("Attribute01='Platte'").Select(Function(r) $"{r("Attribute08")}:{r("Attribute11")}").Single)
    End Sub

    ''' <summary>A key that alias set 2 lacks (Zuschnittselement, there named Zuschnitt) counts as empty on the SWOOD side:
    ''' the merge runs and the assembly row, whose key is empty, gets its SWOOD Beschreibung (one column later in the merge).</summary>
    <Fact>
    Public Sub MergeWithKeyOnlyInSet1()
        Out("")
        Dim run As New SwoodJob(TempDir(), DatasourceStep(),
            Sw("BomMerge", "UseAliasSets", False, "SolrotiaTaskId1", "O-SWX", "MetaDataAlias1", "Dateiname" & vbCrLf & "Konfigurationsname" & vbCrLf & "Zuschnittselement",
               "SolrotiaTaskId2", C.Run.Var("SWOOD"), "MetaDataAlias2", OldChain.SwoodAlias.Replace("Zuschnittselement", "Zuschnitt"), "SolrotiaTaskId", "O-K", "Datasource", "%DS%"))
        Assert.Null(run.Error)
        Assert.Equal("Unterschrank", Rows("MetaData", "O-K").Select("Attribute01='Schrank'").Single()("Attribute12"))
    End Sub

    <Fact>
    Public Sub OsdPostWritesStk()
        Dim stk = File.ReadAllText(Out("order.stk")).Replace(vbCr, "")
        Assert.StartsWith("//Version//" & vbLf & "#version" & vbLf & "XXL", stk.TrimStart(ChrW(&HFEFF)))
        Assert.Contains("//Teiledaten//" & vbLf & "#teilenr" & vbLf & "1" & vbLf & "#text" & vbLf & "Boden" & vbLf & "#laenge" & vbLf & "562", stk)
        Assert.EndsWith("//Projektinfo//" & vbLf & "#info" & vbLf & "SWOOD" & vbLf, stk)
    End Sub

    ''' <summary>One order row a position; a part with total quantity 2 gives two BOM lines below its level-2 line.</summary>
    <Fact>
    Public Sub ControllerMesWritesOrder()
        Dim rows = XDocument.Load(Out("mes.xml")).Root.Element("Header").Element("OrderRows").Elements("Row")
        Assert.Equal({"Seitenwand:3", "Boden:2"}, rows.Select(Function(r) $"{r.Element("Description").Value}:{r.Element("Bom").Elements("BomLine").Count}").ToArray)
    End Sub

    <Fact>
    Public Sub ProductionManagerZipsProject()
        Using zip = IO.Compression.ZipFile.OpenRead(Out("pm.zip")), s = zip.GetEntry("project.xml").Open()
            Dim ns As XNamespace = "http://schemas.datacontract.org/2004/07/HomagGroup.ProductionManager.Core.Logic.Import"
            Dim items = XDocument.Load(s).Descendants(ns + "param").Where(Function(p) p.@name = "OrderItemNumber").Select(Function(p) p.@value)
            Assert.Equal({"1", "1.1", "2", "2.1"}, items.ToArray)
        End Using
    End Sub

    <Fact>
    Public Sub AmsPostWritesTransaction()
        Dim docs = XDocument.Load(Out("ams.xml")).Descendants("document")
        Assert.Equal({"Schrank:", "Seite:1", "Seite:1.1", "Boden:2", "Boden:2.1"},
                     docs.Select(Function(d) $"{d.@pdmweid}:{d.Element("configuration").Elements("attribute").First(Function(a) a.@name = "Position").@value}").ToArray)
    End Sub

    <Fact>
    Public Sub ValmetraPostWritesC2h()
        Assert.Equal({"""P"",""1"",""Seitenwand"",""2""", """T"",""1"",""Seitenwand"",""1"",""720"",""560"",""19"",""Spanplatte""",
                      """P"",""2"",""Boden"",""1""", """T"",""1"",""Boden"",""1"",""562"",""560"",""19"",""Spanplatte"""},
                     File.ReadAllLines(Out("order.c2h")).Select(Function(l) l.TrimStart(ChrW(&HFEFF))).Where(Function(l) l.Length > 0).ToArray)
    End Sub

    <Fact>
    Public Sub StandardPostWritesBom()
        Dim order = XDocument.Load(Out("std.xml")).Root.Element("ProductionOrder")
        Assert.Equal({"1:1.1:720", "2:2.1:562"}, order.Elements("Position").Select(Function(p)
            Dim c = p.Element("Component").Elements("property")
            Return $"{p.Element("property").@value}:{c.First.@value}:{c.First(Function(x) x.@name = "Laenge").@value}"
        End Function).ToArray)
    End Sub

End Class
