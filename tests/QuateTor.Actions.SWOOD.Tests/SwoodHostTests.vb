Imports System.IO
Imports Microsoft.Win32
Imports SolidWorks.Interop.sldworks
Imports Xunit
Imports QuateTor.Actions.SWOOD.Tests.SwoodJob

''' <summary>The actions that work with the SWOOD add-in in the CAD host: the SWOOD report and the material
''' library through the SWOOD import helper.</summary>
Public Class SwoodHostTests

    Private Shared ReadOnly AddinFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "EFICAD.SWOOD.Interop.API.dll")

    ''' <summary>The SWOOD CAD add-in as its installer registers it: ProgId, CLSID, the add-in's file (its stand-in).</summary>
    Shared Sub New()
        Const clsid = "{3a0d8174-9e68-409d-b355-1607d3663304}"
        Registry.ClassesRoot.CreateSubKey("EFIBOISSWCAD.EFIBOISSWCADAddIn\CLSID").SetValue("", clsid)
        Registry.ClassesRoot.CreateSubKey($"CLSID\{clsid}\InprocServer32").SetValue("CodeBase", New Uri(AddinFile).AbsoluteUri)
    End Sub

    ''' <summary>The host with the assembly open finds the SWOOD add-in loaded, and the report of the assembly
    ''' (a POS. for each component) lands in Docs of the export folder; without the add-in the step fails.</summary>
    <Fact>
    Public Sub CreateReportWritesTheReport()
        Dim dir = TempDir()
        Dim asm = Path.Combine(dir, "Schrank.SLDASM")
        File.WriteAllText(asm, $"<Document Type=""2""><Configuration Name=""Standard""/><Component Name=""Seite-1"" Path=""{Path.Combine(dir, "Seite.SLDPRT")}"" Configuration=""Standard""/></Document>")
        Dim report = Function(loadAddin As Boolean, openDoc As Boolean)
                         Dim host As New SldWorksClass
                         If loadAddin Then host.LoadAddIn(AddinFile)
                         If openDoc Then host.OpenDoc6(asm, 2, 0, "", 0, 0)
                         Try
                             Return New SwoodJob(dir, [Step]("QuateTor.Actions.SolidWorks", "GetOpenSwx", "SolidWorks", "%SW%"),
                                                 Sw("CreateReport", "SolidWorks", "SW", "UserInteraction", False, "ExportPath", Path.Combine(dir, "report"), "Feedback", "%FB%"))
                         Finally
                             host.ExitApp()
                         End Try
                     End Function
        Dim run = report(True, True)
        Assert.Null(run.Error)
        Assert.Equal(1, run.Var("FB"))
        Dim xml = XElement.Load(Path.Combine(dir, "report", "Docs", "Schrank.xml"))
        Assert.Equal({"Schrank:Standard", "Seite:Standard"}, xml.Descendants("Dateiname").Select(Function(e) $"{e.Value}:{e.ElementsAfterSelf.First.Value}").ToArray)
        Assert.NotNull(report(False, True).Error)
        ' With no document open the report fails: Feedback stays 0.
        Assert.Equal(0, report(True, False).Var("FB"))
    End Sub

    ''' <summary>BomImport: the report of the open assembly (its message box answered OK), the SWOOD import and the BOM table
    ''' into the task; the SWOOD row of the same Attribute01/02 (the assembly) overwrites all attributes of its BOM row.</summary>
    <Fact>
    Public Sub BomImportJoinsTheReportIntoTheBom()
        Dim dir = TempDir()
        Dim asm = Path.Combine(dir, "Schrank.SLDASM"), template = Path.Combine(dir, "bom.sldbomtbt")
        File.WriteAllText(asm, $"<Document Type=""2""><Property Name=""Name"" Type=""30"" Value=""Schrank""/><Property Name=""Konfiguration"" Type=""30"" Value=""Standard""/>
            <Property Name=""Kunde"" Type=""30"" Value=""Meier""/><Configuration Name=""Standard""/><Component Name=""Seite-1"" Path=""{Path.Combine(dir, "Seite.SLDPRT")}"" Configuration=""Standard""/></Document>")
        File.WriteAllText(template, "")
        Dim host As New SldWorksClass
        host.LoadAddIn(AddinFile)
        host.OpenDoc6(asm, 2, 0, "", 0, 0)
        Dim box As String = Nothing
        Answer(Sub(f)
                   box = f.Text
                   CType(f.AcceptButton, Windows.Forms.Button).PerformClick()
               End Sub)
        Dim run As New SwoodJob(dir, DatasourceStep(),
            Sw("BomImport", "ReportPath", Path.Combine(dir, "report"), "SwoodMetaDataAlias", "Dateiname" & vbCrLf & "Konfigurationsname", "CreateBomTable", "Always",
               "BomTableTemplate", template, "BomTableMainAssemblyProperties", "Name" & vbCrLf & "Konfiguration" & vbCrLf & "Kunde",
               "BomTableMetaDataAlias", "PART NUMBER" & vbCrLf & "ITEM NO." & vbCrLf & "QTY.", "BomTableParentChildAlias", "QTY.", "Datasource", "%DS%", "DpsTaskId", "%TASK%"))
        host.ExitApp()
        Assert.Null(run.Error)
        Assert.Equal("Create report", box)
        Assert.Equal({"Schrank:Standard:", "Seite:1:1"}, Rows("MetaData", CStr(run.Var("TASK"))).Rows.Cast(Of DataRow).Select(Function(r) $"{r("Attribute01")}:{r("Attribute02")}:{r("Attribute03")}").ToArray)
    End Sub

    ''' <summary>MaterialImport reads the SWOOD library (helper, mode 1) into rows by the alias sets;
    ''' MaterialExport writes the rows back as the library (helper, mode 0): Overwrite keeps only what the rows hold.</summary>
    <Fact>
    Public Sub MaterialImportAndExport()
        Dim dir = TempDir()
        Dim library = Path.Combine(dir, "Materials.xml")
        File.Copy(Path.Combine(DataDir, "swood-materials.xml"), library)
        Environment.SetEnvironmentVariable("SWOOD_MATERIAL_LIBRARY", library)
        Dim run As New SwoodJob(dir, DatasourceStep(), [Step]("QuateTor.Actions.Import_Export", "AliasSets", "AliasSetFile", Path.Combine(DataDir, "material-aliases.csv")),
                                Sw("MaterialImport", "DpsTaskId", "MAT", "Datasource", "%DS%"),
                                Sw("MaterialExport", "DpsTaskId", "MAT", "Datasource", "%DS%"))
        Assert.Null(run.Error)
        Assert.Equal({"HPL 0.8:Laminate", "Spanplatte 19:MainPanel"}, Rows("MetaData", "MAT").Select("Attribute01='Material'", "Attribute02").Select(Function(r) $"{r("Attribute02")}:{r("Attribute06")}").ToArray)
        Dim ns As XNamespace = "http://www.eficad.com//SWOODMat"
        Dim root = XElement.Load(library)
        Assert.Equal({"Spanplatte 19:19", "HPL 0.8:0.8"}, root.Descendants(ns + "Material").Select(Function(m) $"{m.@Name}:{m.@Thickness}").ToArray)
        Assert.Empty(root.Elements(ns + "EdgeBands"))
    End Sub

    ''' <summary>The second version writes the rows back by the same alias sets (XmlUtils.Export) into the library.</summary>
    <Fact>
    Public Sub MaterialExportV2WritesTheLibraryByAliasSets()
        Dim dir = TempDir()
        Dim library = Path.Combine(dir, "Materials.xml")
        File.Copy(Path.Combine(DataDir, "swood-materials.xml"), library)
        Environment.SetEnvironmentVariable("SWOOD_MATERIAL_LIBRARY", library)
        Dim run As New SwoodJob(dir, DatasourceStep(), [Step]("QuateTor.Actions.Import_Export", "AliasSets", "AliasSetFile", Path.Combine(DataDir, "material-aliases.csv")),
                                Sw("MaterialImport", "DpsTaskId", "MAT2", "Datasource", "%DS%"),
                                Sw("MaterialExportV2", "DpsTaskId", "MAT2", "Datasource", "%DS%"))
        Assert.Null(run.Error)
        Dim ns As XNamespace = "http://www.eficad.com//SWOODMat"
        Dim root = XElement.Load(library)
        Assert.Equal({"Spanplatte 19:MainPanel:19", "HPL 0.8:Laminate:0.8"}, root.Element(ns + "Materials").Elements(ns + "Material").Select(Function(m) $"{m.@Name}:{m.@MaterialType}:{m.@Thickness}").ToArray)
        Assert.Empty(root.Elements(ns + "EdgeBands"))
    End Sub

    ''' <summary>When the helper cannot write the library (its folder is a file), both exports fail instead of reporting success.</summary>
    <Fact>
    Public Sub MaterialExportFailsWhenTheHelperFails()
        Dim aliasSets = [Step]("QuateTor.Actions.Import_Export", "AliasSets", "AliasSetFile", Path.Combine(DataDir, "material-aliases.csv"))
        Environment.SetEnvironmentVariable("SWOOD_MATERIAL_LIBRARY", Path.Combine(DataDir, "swood-materials.xml"))
        Assert.Null(New SwoodJob(TempDir(), DatasourceStep(), aliasSets, Sw("MaterialImport", "DpsTaskId", "MAT3", "Datasource", "%DS%")).Error)
        Environment.SetEnvironmentVariable("SWOOD_MATERIAL_LIBRARY", Path.Combine(DataDir, "swood-materials.xml", "Materials.xml"))
        For Each export In {"MaterialExport", "MaterialExportV2"}
            Assert.NotNull(New SwoodJob(TempDir(), DatasourceStep(), aliasSets, Sw(export, "DpsTaskId", "MAT3", "Datasource", "%DS%")).Error)
        Next
    End Sub

End Class
