Imports System.IO
Imports Xunit
Imports QuateTor.Actions.Import_Export.Tests.DbJob

Public Class ImportExportJobsTests

    Private Shared Function Ie(type As String, ParamArray props As Object()) As Xml.Linq.XElement
        Return [Step]("QuateTor.Actions.Import_Export", type, props)
    End Function

    Private Const Aliases As String = "Number" & vbCrLf & "Name" & vbCrLf & "Qty"

    ''' <summary>A PDM BOM XML: the assembly in row 0, its parts below.</summary>
    Private Shared Sub WriteBomXml(file As String)
        Dim rows = {({"ASM-1", "Frame", "1"}), ({"P-10", "Bolt", "4"}), ({"P-11", "Plate", "2"})}
        Dim bom As New XElement("bom", New XElement("bomheader", New XElement("col", New XAttribute("name", "Number"), New XAttribute("col_no", 1)),
                                                                   New XElement("col", New XAttribute("name", "Name"), New XAttribute("col_no", 2)),
                                                                   New XElement("col", New XAttribute("name", "Qty"), New XAttribute("col_no", 3))))
        For r = 0 To rows.Length - 1
            bom.Add(New XElement("bomrow", New XAttribute("row_no", r), rows(r).Select(Function(v, c) New XElement("bomcol", New XAttribute("col_no", c + 1), New XAttribute("value", v)))))
        Next
        Call New XDocument(New XElement("xml", New XElement("transactions", New XElement("transaction", bom)))).Save(file)
    End Sub

    <Fact>
    Public Sub ImportSortExportJob()
        Dim dir = TempDir()
        WriteBomXml(Path.Combine(dir, "bom.xml"))
        File.WriteAllText(Path.Combine(dir, "parts.csv"), "Number;Name;Qty" & vbLf & "C-1;""Washer; M8"";10" & vbLf & "C-2;Nut;8" & vbLf)
        Directory.CreateDirectory(Path.Combine(dir, "out"))
        Dim run As New DbJob(dir, DatasourceStep(),
            Ie("PdmpXmlImport", "Datasource", "%DS%", "DpsTaskId", "T1", "XmlFile", "bom.xml", "MetaDataAlias", Aliases, "ParentChildAlias", "Qty"),
            Ie("CsvImport", "Datasource", "%DS%", "DpsTaskId", "T1", "CsvFile", "parts.csv", "TextEncoding", "Utf8WithoutBom", "ParentChildAlias", "Qty"),
            Ie("Sorter", "SqlServer", Server, "SqlDatabase", DbJob.Database, "SqlUser", "sa", "SqlPassword", "x", "SolrotiaTaskId", "T1"),
            Ie("PdmpXmlExport", "Datasource", "%DS%", "DpsTaskId", "T1", "MetaDataAlias", Aliases, "ParentChildAlias", "Qty", "XmlDirectory", Path.Combine(dir, "out")))
        Assert.Null(run.Error)
        For Each f In Directory.GetFiles(Path.Combine(dir, "out"))
            Console.WriteLine(f & vbLf & File.ReadAllText(f))
        Next
    End Sub

End Class
