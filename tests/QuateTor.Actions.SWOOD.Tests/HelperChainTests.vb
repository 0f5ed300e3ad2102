Imports System.IO
Imports Xunit
Imports QuateTor.Actions.SWOOD.Tests.SwoodJob

''' <summary>The SWOODHelper.xml family as one job: SOLIDWORKS BOM and SWOOD XML imported, merged, pre- and post-processed.</summary>
Public Class HelperChainTests

    Private Shared Function Data(file As String) As String
        Return Path.Combine(DataDir, file)
    End Function

    <Fact>
    Public Sub MergePreprocessAndValmetra()
        Dim dir = TempDir()
        Dim helper = Data("SWOODHelper.xml")
        Dim run As New SwoodJob(dir, DatasourceStep(),
            Sw("BomXmlImport2", "SwoodHelperXmlFile", helper, "XmlFile", Data("swx-bom.xml"), "SolrotiaTaskId", "H-SWX", "Datasource", "%DS%"),
            Sw("SwoodXmlImport2", "SwoodHelperXmlFile", helper, "XmlFile", Data("swood-bom.xml"), "SolrotiaTaskId", "H-SWOOD", "Datasource", "%DS%"),
            Sw("BomMerge2", "SwoodHelperXmlFile", helper, "SolrotiaTaskIdSwx", "H-SWX", "SolrotiaTaskIdSwood", "H-SWOOD", "SolrotiaTaskId", "H", "Datasource", "%DS%"),
            Sw("StdPre2", "XmlFile", helper, "DpsTaskId", "H", "Datasource", "%DS%"),
            [Step]("QuateTor.Actions.Common", "SetVariable", "Name", "%SimulationExportFile%", "Value", Path.Combine(dir, "order")),
            Sw("ValmetraPost2", "SwoodHelperXmlFile", helper, "DpsTaskId", "H", "Datasource", "%DS%"))
        Assert.Null(run.Error)
        ' The pre-processor numbered the SOLIDWORKS positions and added a part line below each.
        Dim pc = Rows("ParentChild", "H")
        Assert.Equal({"P:1", "P:2", "PA:", "T:1", "T:2", "TK:"}, pc.Rows.Cast(Of DataRow).Select(Function(r) $"{r("Attribute07")}:{r("Attribute09")}").OrderBy(Function(x) x).ToArray)
        ' The Valmetra file holds each position and its part with the SWOOD dimensions.
        Assert.Equal({"""P"",""1"",""Seitenwand"",""2""", """T"",""1"",""Seitenwand"",""1"",""720"",""560"",""19"",""Spanplatte""",
                      """P"",""2"",""Boden"",""1""", """T"",""1"",""Boden"",""1"",""562"",""560"",""19"",""Spanplatte"""},
                     File.ReadAllLines(Path.Combine(dir, "order.c2h")).Where(Function(l) l.Length > 0).ToArray)
    End Sub

End Class
