Imports System.IO
Imports Xunit
Imports QuateTor.Actions.SWOOD.Tests.SwoodJob

''' <summary>The SWOOD XML imports into MetaData and ParentChild, and the SWOODHelper.xml readers.</summary>
Public Class ImportTests

    Private Shared Function Data(file As String) As String
        Return Path.Combine(DataDir, file)
    End Function

    ''' <summary>The old import: PROJEKT and its POS. elements become rows under a new task id, by the default alias list
    ''' (181 names: the SWOOD tables' attribute columns); a POS. in a POS. is its child.</summary>
    <Fact>
    Public Sub SwoodXmlImportOldWritesProjectAndPositions()
        Dim run As New SwoodJob(TempDir(), DatasourceStep(),
            Sw("SWOOD_XML_Import", "XmlFile", Data("swood-report.xml"), "Datasource", "%DS%", "DpsTaskId", "%TASK%"))
        Assert.Null(run.Error)
        Dim task = CStr(run.Var("TASK"))
        Dim md = Rows("MetaData", task)
        Assert.Equal({"Auftrag", "Boden", "Schrank", "Seite"}, md.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Attribute01"))).OrderBy(Function(s) s).ToArray)
        Assert.Equal(2, Rows("ParentChild", task).Rows.Count)
    End Sub

    ''' <summary>The SWOODHelper import: order, parts and their edges, each by its table link; EVAL() values stay empty.</summary>
    <Fact>
    Public Sub SwoodXmlImport2WritesPartsAndEdges()
        Dim run As New SwoodJob(TempDir(), DatasourceStep(),
            Sw("SwoodXmlImport2", "SwoodHelperXmlFile", Data("SWOODHelper.xml"), "XmlFile", Data("swood-bom.xml"), "SolrotiaTaskId", "T2", "Datasource", "%DS%"))
        Assert.Null(run.Error)
        Dim md = Rows("MetaData", "T2")
        Assert.Equal(5, md.Rows.Count)
        Dim seite = md.Select("Attribute01='Seite'").Single
        Assert.Equal({"BT", "720", ""}, {seite("Attribute04"), seite("Attribute06"), If(seite("Attribute14"), "").ToString})
        Dim kante = md.Select("Attribute15='ABS-2'").Single
        Dim link = Rows("ParentChild", "T2").Rows.Cast(Of DataRow).Single
        Assert.Equal({seite("DPSGUID"), kante("DPSGUID"), "<SWOOD-XML>"}, {link("DPSGUIDParent"), link("DPSGUIDChild"), link("Attribute01")})
    End Sub

    ''' <summary>A BOM as SOLROTIA XML goes into a task and comes back out nested as it went in.</summary>
    <Fact>
    Public Sub BomXmlImportAndExportRoundTrip()
        Dim dir = TempDir()
        Dim run As New SwoodJob(dir, DatasourceStep(),
            Sw("BomXmlImport2", "SwoodHelperXmlFile", Data("SWOODHelper.xml"), "XmlFile", Data("swx-bom.xml"), "SolrotiaTaskId", "T3", "Datasource", "%DS%"),
            Sw("BomXmlExport2", "SwoodHelperXmlFile", Data("SWOODHelper.xml"), "XmlFile", Path.Combine(dir, "out.xml"), "SolrotiaTaskId", "T3", "Datasource", "%DS%"))
        Assert.Null(run.Error)
        Dim root = XDocument.Load(Path.Combine(dir, "out.xml")).Root
        Dim main = root.Elements("Dokument").Single
        Assert.Equal("Schrank", main.Attribute("Dateiname").Value)
        Assert.Equal({"Seite:1:2", "Boden:2:1"}, main.Elements("Dokument").Select(Function(d) $"{d.@Dateiname}:{d.@Position}:{d.@Menge}").ToArray)
    End Sub

    ''' <summary>The options under DPS/Optionen become the datasource and SWOODHelper_ variables.</summary>
    <Fact>
    Public Sub ReadOptionsSetsVariables()
        Dim run As New SwoodJob(TempDir(), Sw("ReadOptions", "SwoodHelperXmlFile", Data("SWOODHelper.xml")))
        Assert.Null(run.Error)
        Dim ds = CType(run.Var("SWOODHelper_Datenquelle"), Dictionary(Of String, Object))
        Assert.Equal({"127.0.0.1,1433", "Swood", "False"}, {ds("Server"), ds("Database"), ds("IntegratedSecurity").ToString})
        Assert.Equal("/tmp/swood", run.Var("SWOODHelper_PathSWOODTemp"))
        Assert.Equal(1, run.Var("SWOODHelper_NumbersIdenticalPartNumberType"))
        Dim bad As New SwoodJob(TempDir(), Sw("ReadOptions", "SwoodHelperXmlFile", Data("swx-bom.xml")))
        Assert.Contains("DPS", bad.Error.Message)
    End Sub

End Class
