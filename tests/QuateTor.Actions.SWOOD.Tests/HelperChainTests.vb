Imports System.IO
Imports Xunit
Imports QuateTor.Actions.SWOOD.Tests.SwoodJob

''' <summary>The SWOODHelper.xml family as one job: SOLIDWORKS BOM and SWOOD XML imported, merged, pre- and post-processed.</summary>
Public Class HelperChainTests

    Private Shared Function Data(file As String) As String
        Return Path.Combine(DataDir, file)
    End Function

    Private Shared Function Chain(dir As String, helper As String, task As String) As SwoodJob
        Return New SwoodJob(dir, DatasourceStep(),
            Sw("BomXmlImport2", "SwoodHelperXmlFile", helper, "XmlFile", Data("swx-bom.xml"), "SolrotiaTaskId", task & "-SWX", "Datasource", "%DS%"),
            Sw("SwoodXmlImport2", "SwoodHelperXmlFile", helper, "XmlFile", Data("swood-bom.xml"), "SolrotiaTaskId", task & "-SWOOD", "Datasource", "%DS%"),
            Sw("BomMerge2", "SwoodHelperXmlFile", helper, "SolrotiaTaskIdSwx", task & "-SWX", "SolrotiaTaskIdSwood", task & "-SWOOD", "SolrotiaTaskId", task, "Datasource", "%DS%"),
            Sw("StdPre2", "XmlFile", helper, "DpsTaskId", task, "Datasource", "%DS%"),
            [Step]("QuateTor.Actions.Common", "SetVariable", "Name", "%SimulationExportFile%", "Value", Path.Combine(dir, "order")),
            Sw("ValmetraPost2", "SwoodHelperXmlFile", helper, "DpsTaskId", task, "Datasource", "%DS%"))
    End Function

    <Fact>
    Public Sub MergePreprocessAndValmetra()
        Dim dir = TempDir()
        Dim run = Chain(dir, Data("SWOODHelper.xml"), "H")
        Assert.Null(run.Error)
        ' The pre-processor numbered the SOLIDWORKS positions and added a part line below each.
        Dim pc = Rows("ParentChild", "H")
        Assert.Equal({"P:1", "P:2", "PA:", "T:1", "T:2", "TK:"}, pc.Rows.Cast(Of DataRow).Select(Function(r) $"{r("Attribute07")}:{r("Attribute09")}").OrderBy(Function(x) x).ToArray)
        ' The Valmetra file holds each position and its part with the SWOOD dimensions.
        Assert.Equal({"""P"",""1"",""Seitenwand"",""2""", """T"",""1"",""Seitenwand"",""1"",""720"",""560"",""19"",""Spanplatte""",
                      """P"",""2"",""Boden"",""1""", """T"",""1"",""Boden"",""1"",""562"",""560"",""19"",""Spanplatte"""},
                     File.ReadAllLines(Path.Combine(dir, "order.c2h")).Where(Function(l) l.Length > 0).ToArray)
    End Sub

    ''' <summary>A part text of two adjacent placeholders gets both values; a material with an inch mark keeps its field.</summary>
    <Fact>
    Public Sub ValmetraAdjacentPlaceholdersAndQuote()
        Dim dir = TempDir()
        Dim control = XDocument.Load(Data("SWOODHelper.xml"))
        Dim part = control.Root.Element("Valmetra").Descendants("Teiledaten").First.Element("Parameter").Elements("Parameter")
        part.First(Function(p) p.@NAME = "Teiletext").@BT = "%Bauteil.Beschreibung%%Bauteil.Dicke%"
        part.First(Function(p) p.@NAME = "Material").@BT = "Spanplatte 3/4"""
        control.Save(Path.Combine(dir, "SWOODHelper.xml"))
        Dim run = Chain(dir, Path.Combine(dir, "SWOODHelper.xml"), "V")
        Assert.Null(run.Error)
        Assert.Contains("""T"",""1"",""Seitenwand19"",""1"",""720"",""560"",""19"",""Spanplatte 3/4""""""", File.ReadAllLines(Path.Combine(dir, "order.c2h")))
    End Sub

End Class
