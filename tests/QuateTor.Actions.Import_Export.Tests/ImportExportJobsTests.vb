Imports System.IO
Imports Xunit
Imports QuateTor.Actions.Import_Export
Imports QuateTor.Actions.Import_Export.Tests.DbJob

Public Class ImportExportJobsTests

    Private Shared Function Ie(type As String, ParamArray props As Object()) As Xml.Linq.XElement
        Return [Step]("QuateTor.Actions.Import_Export", type, props)
    End Function

    Private Const Aliases As String = "Number" & vbCrLf & "Name" & vbCrLf & "Qty"

    ''' <summary>A PDM BOM XML: the column names, then the assembly in row 0 and its parts below (fields split by ";").</summary>
    Private Shared Sub WriteBomXml(file As String, ParamArray lines As String())
        If lines.Length = 0 Then lines = {"Number;Name;Qty", "ASM-1;Frame;1", "P-10;Bolt;4", "P-11;Plate;2"}
        Dim bom As New XElement("bom", New XElement("bomheader", lines(0).Split(";"c).Select(Function(c, i) New XElement("col", New XAttribute("name", c), New XAttribute("col_no", i + 1)))))
        For r = 1 To lines.Length - 1
            bom.Add(New XElement("bomrow", New XAttribute("row_no", r - 1), lines(r).Split(";"c).Select(Function(v, c) New XElement("bomcol", New XAttribute("col_no", c + 1), New XAttribute("value", v)))))
        Next
        Call New XDocument(New XElement("xml", New XElement("transactions", New XElement("transaction", bom)))).Save(file)
    End Sub

    ''' <summary>The values of the elements (or "@attributes") of that local name in a file, joined by blanks.</summary>
    Private Shared Function Texts(file As String, name As String) As String
        Dim all = XDocument.Load(file).Descendants()
        If name.StartsWith("@") Then Return String.Join(" ", all.Attributes(name.Substring(1)).Select(Function(a) a.Value))
        Return String.Join(" ", all.Where(Function(e) e.Name.LocalName = name).Select(Function(e) e.Value))
    End Function

    ''' <summary>The inline SQL settings of the older actions, pointing at the replacement.</summary>
    Private Shared Function Sql(ParamArray more As Object()) As Object()
        Return {"SQLServer", Server, "SQLDatabase", DbJob.Database, "IntegratedSecurity", False, "SQLUser", "sa", "SQLPwd", "x"}.Concat(more).ToArray()
    End Function

    Private Shared Function Query(var As String, statement As String) As XElement
        Return [Step]("QuateTor.Actions.Database", "SqlCommandDatasource", "Datasource", "%DS%", "Datatable", "%" & var & "%", "SqlStatement", statement)
    End Function

    Private Shared Function Rows(run As DbJob, var As String) As String()
        Return CType(run.Var(var), DataTable).Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray)).ToArray()
    End Function

    ''' <summary>
    ''' An XML BOM (task T1) and a CSV file (task T2) imported into the temp tables, T1 sorted into BOM
    ''' levels, then exported: a PDM BOM XML per assembly of T1, an RPS file list of T2.
    ''' </summary>
    <Fact>
    Public Sub ImportSortExportJob()
        Dim dir = TempDir()
        WriteBomXml(Path.Combine(dir, "bom.xml"))
        File.WriteAllText(Path.Combine(dir, "parts.csv"), "Number;Name;Qty" & vbLf & "C-1;""Washer; M8"";10" & vbLf & "C-2;Nut;8" & vbLf)
        Dim out = Path.Combine(dir, "out")
        Directory.CreateDirectory(out)
        Dim run As New DbJob(dir, DatasourceStep(),
            Ie("PdmpXmlImport", "Datasource", "%DS%", "DpsTaskId", "T1", "XmlFile", "bom.xml", "MetaDataAlias", Aliases, "ParentChildAlias", "Qty"),
            Ie("CsvImport", "Datasource", "%DS%", "DpsTaskId", "T2", "CsvFile", "parts.csv", "TextEncoding", "Utf8WithoutBom", "ParentChildAlias", "Qty"),
            Ie("Sorter", "SqlServer", Server, "SqlDatabase", DbJob.Database, "SqlUser", "sa", "SqlPassword", "x", "SolrotiaTaskId", "T1"),
            Ie("PdmpXmlExport", "Datasource", "%DS%", "DpsTaskId", "T1", "MetaDataAlias", Aliases, "ParentChildAlias", "Qty", "XmlDirectory", out),
            Ie("PdmpXmlExport", "Datasource", "%DS%", "DpsTaskId", "T1", "MetaDataAlias", Aliases, "ParentChildAlias", "Qty", "XmlDirectory", Path.Combine(out, "new")),
            Ie("RPSNeutralFormatExport", "Datasource", "%DS%", "DpsTaskId", "T2", "MetaDataAlias", "DPSRow" & vbCrLf & "FileName" & vbCrLf & "Description", "Filename", Path.Combine(out, "rps.xml")),
            [Step]("QuateTor.Actions.Database", "SqlCommandDatasource", "Datasource", "%DS%", "Datatable", "%L%", "SqlStatement", "SELECT Attribute01, Level FROM MetaData WHERE GUID = 'T1' ORDER BY Attribute01"))
        Assert.Null(run.Error)
        Assert.Equal({"ASM-1 1", "P-10 2", "P-11 2"}, CType(run.Var("L"), DataTable).Rows.Cast(Of DataRow).Select(Function(r) r(0) & " " & r(1)))
        Dim bom = XDocument.Load(Path.Combine(out, "T1__0.xml"))
        ' An output folder that does not exist yet is created.
        Assert.True(File.Exists(Path.Combine(out, "new", "T1__0.xml")))
        Assert.Equal({"ASM-1 Frame 1", "P-10 Bolt 4", "P-11 Plate 2"}, bom.Descendants("bomrow").Select(Function(r) String.Join(" ", r.Elements("bomcell").Select(Function(c) c.@value))))
        Dim rps = XDocument.Load(Path.Combine(out, "rps.xml"))
        ' The CSV file's own MetaData row, without values, comes first.
        Assert.Equal({" ", "C-1 Washer; M8", "C-2 Nut"}, rps.Root.Elements("File").Select(Function(f) f.@FileName & " " & f.@Description))
        ' The imported file is gone; a task id that is in use already is refused.
        Assert.False(File.Exists(Path.Combine(dir, "bom.xml")))
        WriteBomXml(Path.Combine(dir, "bom.xml"))
        Dim again As New DbJob(dir, DatasourceStep(), Ie("PdmpXmlImport", "Datasource", "%DS%", "DpsTaskId", "T1", "XmlFile", "bom.xml", "MetaDataAlias", Aliases))
        Assert.Equal("The task id is already used.", again.Error.Message)
        ' Without a backup folder the file of a failed import is kept.
        Assert.True(File.Exists(Path.Combine(dir, "bom.xml")))
    End Sub

    ''' <summary>A CSV file of several rows sorted into levels: the file on top (level 1), its rows below it (level 2).</summary>
    <Fact>
    Public Sub CsvImportSortJob()
        Dim dir = TempDir()
        File.WriteAllText(Path.Combine(dir, "teile.csv"), String.Join(Environment.NewLine, "Number;Name", "C-1;Washer", "C-2;Nut", "C-3;Bolt"))
        Dim run As New DbJob(dir, DatasourceStep(),
            Ie("CsvImport", "Datasource", "%DS%", "DpsTaskId", "S1", "CsvFile", "teile.csv", "TextEncoding", "Utf8WithoutBom"),
            Ie("Sorter", "SqlServer", Server, "SqlDatabase", DbJob.Database, "SqlUser", "sa", "SqlPassword", "x", "SolrotiaTaskId", "S1"),
            Query("L", "SELECT COALESCE(Attribute02, DPSGUID), Level FROM MetaData WHERE GUID = 'S1' ORDER BY Level, Attribute02"))
        Assert.Null(run.Error)
        Assert.Equal({"teile 1", "C-1 2", "C-2 2", "C-3 2"}, Rows(run, "L"))
    End Sub

    ''' <summary>
    ''' One alias-set file names the same attribute slots for each target: the PDM BOM is imported
    ''' under the set "PDM" and written by each ERP export under its own set.
    ''' </summary>
    <Fact>
    Public Sub AliasSetExportsJob()
        Dim dir = TempDir(), out = Directory.CreateDirectory(Path.Combine(dir, "out", "parts")).Parent.FullName
        WriteBomXml(Path.Combine(dir, "bom.xml"), "Number;Name;File;PdmId;Qty", "ASM-1;Frame;ASM-1.xml;11;1", "P-10;Bolt;P-10.xml;12;4", "P-11;Plate;P-11.xml;13;2")
        File.WriteAllLines(Path.Combine(dir, "sets.csv"), {
            "PDM,PDMPos,InforBom,InforBomPos,InforPart,Abas,AbasPos,eEvo,eEvoPos,SouMatrix,SouMatrixPos,TruTops,TruTopsPos",
            "Number,Number,BOMHead.Keys.Item,BOMPositions.Keys.Item,Keys.Item,ErpId,pdmpos,R/ARTIKELS/ARTIKEL[]/ARTNR1|R/STL/STUECKLISTE[]/ARTNR1,R/STL/STUECKLISTE[]/POS/POSITION[]/ARTNR1,{Artikel[26]}{Stückliste[64]}Nr,{Stückliste[64]|Position}ArtikelNr,PartNo,ArticleNo",
            "Name,Qty,BOMPositions.Description,Quantity,AcSatz.DbPart.KTxt,Bezeichnung,anzahl,R/ARTIKELS/ARTIKEL[]/ABEZ1,R/STL/STUECKLISTE[]/POS/POSITION[]/MENGE,{Artikel[26]}Bezeichnung,{Stückliste[64]|Position}MengeProBasisMenge,Description,Quantity",
            "File", "PdmId,,,,Keys.PDMItemID,SolidWorksMasterId"})
        Dim run As New DbJob(dir, DatasourceStep(), Ie("AliasSets", "AliasSetFile", "sets.csv"),
            Sets("PdmpXmlImport", "PDM", "PDMPos", "XmlFile", "bom.xml"),
            Sets("InforBomExport", "InforBom", "InforBomPos", "XmlFile", "out/inforbom.xml"),
            Sets("InforPartExport", "InforPart", "", "XmlFile", "out/inforpart.xml"),
            Sets("AbasBomExport", "Abas", "AbasPos", "Filename", "Attribute03", "XmlDirectory", out),
            Sets("AbasPartExport", "Abas", "", "Filename", "Attribute03", "XmlDirectory", Path.Combine(out, "parts")),
            Sets("eEvolutionExport", "eEvo", "eEvoPos", "XmlFile", "out/eevo.xml"),
            Sets("SouMatrixExport", "SouMatrix", "SouMatrixPos", "Filename", Path.Combine(out, "soumatrix.xml")),
            Sets("TruTopsFabMasterDataExport", "TruTops", "TruTopsPos", "XmlFile", Path.Combine(out, "trutops.xml")))
        Assert.Null(run.Error)
        Dim f = Function(name As String) Path.Combine(out, name)
        Assert.Equal("ASM-1 P-10 P-11|Bolt Plate|4 2", Texts(f("inforbom.xml"), "Item") & "|" & Texts(f("inforbom.xml"), "Description") & "|" & Texts(f("inforbom.xml"), "Quantity"))
        Assert.Equal("ASM-1 P-10 P-11|11 12 13|Frame Bolt Plate", Texts(f("inforpart.xml"), "Item") & "|" & Texts(f("inforpart.xml"), "PDMItemID") & "|" & Texts(f("inforpart.xml"), "AcSatz.DbPart.KTxt"))
        ' One ABAS BOM per top assembly, named by its MetaData column; the parts carry their parent's ERP id.
        Assert.Equal("ASM-1 P-10 P-11|11 12 13|Frame   ASM-1   Bolt P-10 4 P-10 ASM-1  Plate P-11 2 P-11 ASM-1 ", Texts(f("ASM-1.xml"), "@ErpId") & "|" & Texts(f("ASM-1.xml"), "@SolidWorksMasterId") & "|" & Texts(f("ASM-1.xml"), "Property"))
        Assert.Equal({"ASM-1.xml", "P-10.xml", "P-11.xml"}, Directory.GetFiles(f("parts")).Select(Function(p) Path.GetFileName(p)).OrderBy(Function(p) p))
        Assert.Equal("P-10|Bolt", Texts(f("parts/P-10.xml"), "@ErpId") & "|" & Texts(f("parts/P-10.xml"), "Property"))
        Assert.Equal("ASM-1 P-10 P-11 ASM-1 P-10 P-11 P-10 P-11|4 2", Texts(f("eevo.xml"), "ARTNR1") & "|" & Texts(f("eevo.xml"), "MENGE"))
        Assert.Equal("ASM-1 Frame ASM-1 P-10 4 P-11 2", Texts(f("soumatrix.xml"), "field"))
        Assert.Equal("ASM-1 P-10 P-11|P-10 P-11|4 2", Texts(f("trutops.xml"), "@PartNo") & "|" & Texts(f("trutops.xml"), "ArticleNo") & "|" & Texts(f("trutops.xml"), "Quantity"))
    End Sub

    ''' <summary>A step of task A1 with the alias sets of that name.</summary>
    Private Shared Function Sets(type As String, md As String, pc As String, ParamArray more As Object()) As XElement
        Return Ie(type, {"Datasource", "%DS%", "DpsTaskId", "A1", "SolrotiaTaskId", "A1", "UseAliasSets", True, "MetaDataAlias", md, "ParentChildAlias", pc}.Concat(more).ToArray())
    End Function

    ''' <summary>Alias rules that stop an export before anything is read or written.</summary>
    <Fact>
    Public Sub ExportsRefuseBrokenAliasSets()
        Dim dir = TempDir()
        File.WriteAllText(Path.Combine(dir, "sets.csv"), "Infor" & vbLf & "Keys.Item" & vbLf)
        Dim errorOf = Function(e As XElement) New DbJob(dir, DatasourceStep(), Ie("AliasSets", "AliasSetFile", "sets.csv"), e).Error.Message
        Assert.Equal("Error: These columns do not exist in MetaData: Keys.PDMItemID", errorOf(Ie("InforPartExport", "Datasource", "%DS%", "DpsTaskId", "X", "UseAliasSets", True, "MetaDataAlias", "Infor", "XmlFile", "x.xml")))
        Assert.Equal("Error: The alias set ""ERP"" for MetaData was not found.", errorOf(Ie("InforPartExport", "Datasource", "%DS%", "DpsTaskId", "X", "UseAliasSets", True, "MetaDataAlias", "ERP", "XmlFile", "x.xml")))
        Assert.Equal("The root node name is not unique (A): B", errorOf(Ie("eEvolutionExport", "Datasource", "%DS%", "DpsTaskId", "X", "MetaDataAlias", "A/X" & vbCrLf & "B/Y", "XmlFile", "x.xml")))
    End Sub

    ''' <summary>
    ''' The older actions work on tables of named columns: a PDM BOM imported into such tables, then
    ''' written as MiCLAS, IFS BOM, IFS article, PDM BOM and LANDETRA project XML.
    ''' </summary>
    <Fact>
    Public Sub NamedColumnExportsJob()
        Dim dir = TempDir(), out = Directory.CreateDirectory(Path.Combine(dir, "out")).FullName & "/"
        WriteBomXml(Path.Combine(dir, "bom.xml"), "Artikelnummer;Benennung;StkMenge", "ASM-1;Frame;1", "P-10;Bolt;4", "P-11;Plate;2")
        Dim run As New DbJob(dir, DatasourceStep(),
            Query("N", "CREATE TABLE Items (GUID nvarchar(255), DPSGUID nvarchar(255), Artikelnummer nvarchar(max), Benennung nvarchar(max), TCL_Farbe nvarchar(max)); " &
                       "CREATE TABLE Links (GUID nvarchar(255), DPSGUIDParent nvarchar(255), DPSGUIDChild nvarchar(255), StkMenge nvarchar(max))"),
            Ie("EpdmXmlImport", Sql("GUID", "B1", "XML_File", Path.Combine(dir, "bom.xml"), "MetaDataTable", "Items", "ParentChild", "Links")),
            Ie("MiCLAS_XML_Export", "SqlServer", Server, "SqlDatabase", DbJob.Database, "IntegratedSecurity", False, "SqlUser", "sa", "SqlPassword", "x",
               "MetaDataTable", "Items", "ParentChildTable", "Links", "SolrotiaTaskId", "B1", "XmlFile", out & "miclas.xml", "DocumentId", "D1"),
            Ie("IFS_BOM_XML_Export", Sql("GUID", "B1", "MetaDataTable", "Items", "ParentChild", "Links", "XMLDirectory", out & "ifsbom/")),
            Ie("IFS_Article_XML_Export", Sql("GUID", "B1", "MetaDataTable", "Items", "XMLDirectory", out & "ifsart/")),
            Ie("EPDM_XML_Export", Sql("GUID", "B1", "MetaDataTable", "Items", "ParentChild", "Links", "CreateXMLForChildComponents", False, "XMLDirectory", out & "pdm/")),
            Ie("LANDETRA_Project_XML_Export", Sql("GUID", "B1", "MetaDataTable", "Items", "XMLDirectory", out & "project/")))
        Assert.Null(run.Error)
        Assert.Equal("ASM-1 P-10 P-11|1 2|P-10 P-11|4 2", Texts(out & "miclas.xml", "@Artikelnummer") & "|" & Texts(out & "miclas.xml", "@StkPositionsnummer") & "|" &
                     Texts(out & "miclas.xml", "@StkUnterArtikelnummer") & "|" & Texts(out & "miclas.xml", "@StkMenge"))
        Assert.Equal(3, Directory.GetFiles(out & "ifsbom").Length)
        Assert.Equal("ASM-1 P-10 P-11|Frame Bolt Plate| 4 2", Texts(out & "ifsbom/B1__0.xml", "Artikelnummer") & "|" & Texts(out & "ifsbom/B1__0.xml", "Benennung") & "|" & Texts(out & "ifsbom/B1__0.xml", "StkMenge"))
        ' One IFS article, PDM BOM and LANDETRA project file per item; the first one is the assembly.
        Assert.Equal({3, 3, 3}, {"ifsart", "pdm", "project"}.Select(Function(d) Directory.GetFiles(out & d).Length))
        Assert.Equal("ASM-1FrameTCL_Farbe", Texts(out & "ifsart/B1__0.xml", "ITEM"))
        Assert.Equal("ASM-1 Frame   P-10 Bolt  4 P-11 Plate  2", Texts(out & "pdm/B1__0.xml", "@value"))
        Assert.Equal("ASM-1 Frame  P-10 Bolt  P-11 Plate ", Texts(out & "project/B1__0.xml", "Value"))
        ' A task id in use already is refused, and without a backup folder the file is kept.
        WriteBomXml(Path.Combine(dir, "bom.xml"), "Artikelnummer;Benennung;StkMenge", "ASM-1;Frame;1")
        Dim again As New DbJob(dir, DatasourceStep(), Ie("EpdmXmlImport", Sql("GUID", "B1", "XML_File", Path.Combine(dir, "bom.xml"), "MetaDataTable", "Items", "ParentChild", "Links")))
        Assert.Equal("The task id is already used.", again.Error.Message)
        Assert.True(File.Exists(Path.Combine(dir, "bom.xml")))
    End Sub

    ''' <summary>
    ''' LANDETRA part (2022 layout), project and BOM files imported into tables of their property
    ''' names, and the parts written back in both layouts.
    ''' </summary>
    <Fact>
    Public Sub LandetraImportExportJob()
        Dim dir = TempDir(), ex As Exception = Nothing
        Dim parts As New LANDETRA_Part_V2.Parts
        For Each v In {({"M-1", "Motor"}), ({"C-2", "Cable"})}
            Dim part As New LANDETRA_Part_V2.PartsPart
            part.Properties.AddRange({New LANDETRA_Part_V2.PartsPartPartProperty With {.PropertyIndex = 1, .Value = v(0)}, New LANDETRA_Part_V2.PartsPartPartProperty With {.PropertyIndex = 2, .Value = v(1)}})
            parts.Part.Add(part)
        Next
        parts.SaveToFile(Path.Combine(dir, "parts.xml"), Text.Encoding.Unicode, ex)
        Dim project As New LANDETRA_Project.METADATA
        project.PropertiesCollection.Add(New LANDETRA_Project.METADATAProperty With {.UserPropName = "Kunde", .Value = "ACME"})
        project.SaveToFile(Path.Combine(dir, "project.xml"), Text.Encoding.Unicode, ex)
        Dim group As New LANDETRA_BOM.BomExternalMainNameExternalGroupName With {.value = "=A1", .Group = New LANDETRA_BOM.BomExternalMainNameExternalGroupNameGroup With {.amount = 1}}
        group.Part.Add(New LANDETRA_BOM.BomExternalMainNameExternalGroupNamePart With {.PartNumber = "M-1", .Amount = 2})
        group.Part(0).OtherProperties.Add(New LANDETRA_BOM.BomExternalMainNameExternalGroupNamePartProperty With {.UserPropertyName = "Farbe", .EplanPropertyValue = "rot"})
        Dim bom As New LANDETRA_BOM.Bom With {.ExternalMainName = New LANDETRA_BOM.BomExternalMainName With {.value = "Plant"}}
        bom.ExternalMainName.ExternalGroupName.Add(group)
        bom.SaveToFile(Path.Combine(dir, "bom.xml"), Text.Encoding.Unicode, ex)
        Dim import = Function(type As String, file As String, table As String) Ie(type, Sql("GUID", "C1", "XML_File", Path.Combine(dir, file), "MetaDataTable", table, "ParentChild", "LLinks"))
        Dim run As New DbJob(dir, DatasourceStep(),
            Query("N", "CREATE TABLE LParts (GUID nvarchar(255), DPSGUID nvarchar(255), [1] nvarchar(max), [2] nvarchar(max)); CREATE TABLE LProject (GUID nvarchar(255), DPSGUID nvarchar(255), Kunde nvarchar(max)); " &
                       "CREATE TABLE LBom (GUID nvarchar(255), DPSGUID nvarchar(255), ExternalMainName nvarchar(max), ExternalGroupName nvarchar(max), PartNumber nvarchar(max), UserPropertyName nvarchar(max), EplanPropertyValue nvarchar(max)); " &
                       "CREATE TABLE LLinks (GUID nvarchar(255), DPSGUIDParent nvarchar(255), DPSGUIDChild nvarchar(255), Amount nvarchar(max))"),
            import("LANDETRA_Part_XML_Import", "parts.xml", "LParts"), import("LANDETRA_Project_XML_Import", "project.xml", "LProject"), import("LANDETRA_BOM_XML_Import", "bom.xml", "LBom"),
            Ie("LANDETRA_Part_XML_Export", Sql("GUID", "C1", "MetaDataTable", "LParts", "XMLDirectory", dir & "/v2/", "Version", "v2_2022")),
            Ie("LANDETRA_Part_XML_Export", Sql("GUID", "C1", "MetaDataTable", "LParts", "XMLDirectory", dir & "/v1/", "Version", "v1_Before2022")),
            Query("P", "SELECT [1], [2] FROM LParts"), Query("J", "SELECT Kunde FROM LProject"),
            Query("B", "SELECT b.ExternalMainName, b.ExternalGroupName, b.PartNumber, b.UserPropertyName, b.EplanPropertyValue, l.Amount FROM LBom b LEFT JOIN LLinks l ON l.DPSGUIDChild = b.DPSGUID"))
        Assert.Null(run.Error)
        Assert.Equal({"M-1 Motor", "C-2 Cable"}, Rows(run, "P"))
        Assert.Equal({"ACME"}, Rows(run, "J"))
        Assert.Equal({"Plant     ", " =A1    1", "  M-1   2", "   Farbe rot "}, Rows(run, "B"))
        Assert.Equal("1 2 1 2|M-1 Motor C-2 Cable", Texts(dir & "/v2/C1__0.xml", "@PropertyIndex") & "|" & Texts(dir & "/v2/C1__0.xml", "PartProperty"))
        Assert.Equal("1 2 1 2|M-1 Motor C-2 Cable", Texts(dir & "/v1/C1__0.xml", "@propertyIndex") & "|" & Texts(dir & "/v1/C1__0.xml", "property"))
    End Sub

    ''' <summary>
    ''' An Excel sheet imported by both Excel actions (aliased slots, and named columns under a new
    ''' batch id), then both tasks of the temp tables cleaned.
    ''' </summary>
    <Fact>
    Public Sub ExcelImportAndCleanJob()
        Dim dir = TempDir(), book As New NPOI.XSSF.UserModel.XSSFWorkbook()
        Dim sheet = book.CreateSheet("Frame")
        For Each line In {"Number;Name;Qty", "P-10;Bolt;4", "P-11;Plate;2"}
            Dim row = sheet.CreateRow(sheet.PhysicalNumberOfRows), cells = line.Split(";"c)
            For c = 0 To 2 : row.CreateCell(c).SetCellValue(cells(c)) : Next
        Next
        Using fs = File.Create(Path.Combine(dir, "parts.xlsx")) : book.Write(fs) : End Using
        Dim excel = Function(task As String) Ie("ExcelImport", "Datasource", "%DS%", "SolrotiaTaskId", task, "ExcelFile", "parts.xlsx", "MetaDataAlias", "SOLROTIARow" & vbCrLf & "Number" & vbCrLf & "Name", "ParentChildAlias", "Qty")
        Dim count = "SELECT COUNT(*) FROM MetaData WHERE GUID IN ('E1', 'E2')"
        Dim run As New DbJob(dir, DatasourceStep(), excel("E1"), excel("E2"),
            Query("N", "CREATE TABLE XItems (GUID nvarchar(255), DPSGUID nvarchar(255), Number nvarchar(max)); CREATE TABLE XLinks (GUID nvarchar(255), DPSGUIDParent nvarchar(255), DPSGUIDChild nvarchar(255), Qty nvarchar(max))"),
            Ie("Excel_Import", Sql("ExcelFile", Path.Combine(dir, "parts.xlsx"), "MetaDataTable", "XItems", "ParentChild", "XLinks", "Guid", "%BATCH%")),
            Query("M", "SELECT m.DPSGUID, m.Attribute01, m.Attribute02, m.Attribute03, p.DPSGUIDParent, p.Attribute01 FROM MetaData m LEFT JOIN ParentChild p ON p.DPSGUIDChild = m.DPSGUID WHERE m.GUID = 'E1'"),
            Query("X", "SELECT i.Number, l.DPSGUIDParent, l.Qty FROM XItems i LEFT JOIN XLinks l ON l.DPSGUIDChild = i.DPSGUID WHERE i.GUID = '%BATCH%'"),
            Query("C", count), Ie("CleanTempTableDatasource", "Datasource", "%DS%", "SolrotiaTaskId", "E1"),
            Ie("CleanTempTable", "SqlServer", Server, "SqlDatabase", DbJob.Database, "IntegratedSecurity", False, "SqlUser", "sa", "SqlPassword", "x", "SolrotiaTaskId", "E2"), Query("D", count))
        Assert.Null(run.Error)
        Assert.Equal("Frame     ", Rows(run, "M")(0))
        Assert.Equal({"1 P-10 Bolt Frame 4", "2 P-11 Plate Frame 2"}, Rows(run, "M").Skip(1).Select(Function(r) r.Substring(r.IndexOf(" "c) + 1)))
        Assert.Equal({"  ", "P-10 Frame 4", "P-11 Frame 2"}, Rows(run, "X"))
        Assert.Equal({"6"}, Rows(run, "C"))
        Assert.Equal({"0"}, Rows(run, "D"))
    End Sub

    ''' <summary>
    ''' The older Excel action into target tables whose names need brackets (a blank in one of them).
    ''' </summary>
    <Theory>
    <InlineData("B Items", "BLinks")>
    <InlineData("CItems", "C Links")>
    Public Sub ExcelImportIntoTablesNamedWithBlanks(items As String, links As String)
        Dim dir = TempDir(), book As New NPOI.XSSF.UserModel.XSSFWorkbook()
        Dim sheet = book.CreateSheet("Frame")
        sheet.CreateRow(0).CreateCell(0).SetCellValue("Number")
        sheet.CreateRow(1).CreateCell(0).SetCellValue("P-10")
        Using fs = File.Create(Path.Combine(dir, "parts.xlsx")) : book.Write(fs) : End Using
        Dim run As New DbJob(dir, DatasourceStep(),
            Query("N", "CREATE TABLE [" & items & "] (GUID nvarchar(255), DPSGUID nvarchar(255), Number nvarchar(max)); CREATE TABLE [" & links & "] (GUID nvarchar(255), DPSGUIDParent nvarchar(255), DPSGUIDChild nvarchar(255))"),
            Ie("Excel_Import", Sql("ExcelFile", Path.Combine(dir, "parts.xlsx"), "MetaDataTable", items, "ParentChild", links, "Guid", "%BATCH%")),
            Query("X", "SELECT i.Number, l.DPSGUIDParent FROM [" & items & "] i JOIN [" & links & "] l ON l.DPSGUIDChild = i.DPSGUID WHERE i.GUID = '%BATCH%'"))
        Assert.Null(run.Error)
        Assert.Equal({"P-10 Frame"}, Rows(run, "X"))
    End Sub

    ''' <summary>
    ''' The alias-set editor shows a set file with its attribute labels and, confirmed, writes the
    ''' sets back without the label column.
    ''' </summary>
    <Fact>
    Public Sub AliasSetsEditorKeepsTheSets()
        Dim dir = TempDir(), file = Path.Combine(dir, "sets.csv")
        IO.File.WriteAllText(file, "PDM,Infor" & vbLf & "Number,Keys.Item" & vbLf & "Name,KTxt" & vbLf)
        Using editor As New AliasSetsEditor("sets.csv", dir)
            editor.Show()
            Windows.Forms.Application.DoEvents()
            editor.DialogResult = Windows.Forms.DialogResult.OK
            editor.Close()
        End Using
        Assert.Equal({"PDM,Infor", "Number,Keys.Item", "Name,KTxt"}, IO.File.ReadAllLines(file).Where(Function(l) l <> ""))
    End Sub

    ''' <summary>
    ''' Links that loop below the one main assembly (A, B, C, B) stop the TruTops and ABAS BOM
    ''' exports with their error.
    ''' </summary>
    <Fact>
    Public Sub TruTopsExportRefusesLinkLoop()
        Dim dir = TempDir()
        Dim run As New DbJob(dir, DatasourceStep(),
            Query("N", "INSERT INTO MetaData (GUID, DPSGUID, Attribute01) VALUES ('L1', 'A', 'A-1'), ('L1', 'B', 'B-1'), ('L1', 'C', 'C-1'); " &
                       "INSERT INTO ParentChild (GUID, DPSGUIDParent, DPSGUIDChild) VALUES ('L1', 'A', 'B'), ('L1', 'B', 'C'), ('L1', 'C', 'B')"),
            Ie("TruTopsFabMasterDataExport", "Datasource", "%DS%", "DpsTaskId", "L1", "MetaDataAlias", "PartNo", "ParentChildAlias", "ArticleNo", "XmlFile", Path.Combine(dir, "t.xml")))
        Assert.Equal("Error: There is no main assembly.", run.Error.Message)
        ' The ABAS BOM export walks the links the same way.
        Dim abas As New DbJob(dir, DatasourceStep(), Ie("AbasBomExport", "Datasource", "%DS%", "SolrotiaTaskId", "L1", "MetaDataAlias", "ErpId", "ParentChildAlias", "anzahl", "Filename", "Attribute01", "XmlDirectory", dir))
        Assert.Equal("Error: There is no main assembly.", abas.Error.Message)
    End Sub

    ''' <summary>A drawing (level 0) above an assembly: the assembly is sorted as a top document, its part below it.</summary>
    <Fact>
    Public Sub SorterPassesOverDrawingParent()
        Dim job = Load(TempDir(), DatasourceStep(),
            Query("N", "INSERT INTO MetaData (GUID, DPSGUID, SOLROTIAKeyId) VALUES ('S2', 'D', 'frame.slddrw'), ('S2', 'A', 'frame.sldasm'), ('S2', 'P', 'bolt.sldprt'); " &
                       "INSERT INTO ParentChild (GUID, DPSGUIDParent, DPSGUIDChild) VALUES ('S2', 'D', 'A'), ('S2', 'A', 'P')"),
            Ie("Sorter", "SqlServer", Server, "SqlDatabase", DbJob.Database, "SqlUser", "sa", "SqlPassword", "x", "SolrotiaTaskId", "S2"),
            Query("L", "SELECT SOLROTIAKeyId, Level FROM MetaData WHERE GUID = 'S2' ORDER BY Level"))
        ' A sort that does not end is cancelled after a minute, and leaves the levels unwritten.
        Dim run = Task.Run(Function() New JobRun(job))
        If Not run.Wait(60000) Then job.Runner.Cancel = True
        Assert.Equal({"frame.slddrw 0", "frame.sldasm 1", "bolt.sldprt 2"}, CType(run.Result.Var("L"), DataTable).Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray)))
    End Sub

    ''' <summary>
    ''' A level field named in the settings, in a table without a Level column: the old levels in it
    ''' are reset and the drawing, assembly, part and parentless part get 0, 1, 2 and 999 there.
    ''' </summary>
    <Fact>
    Public Sub SorterWritesNamedLevelField()
        Dim run As New DbJob(TempDir(), DatasourceStep(),
            Query("N", "CREATE TABLE SortData (GUID nvarchar(255), DPSGUID nvarchar(255), SOLROTIAKeyId nvarchar(max), Pos int); " &
                       "INSERT INTO SortData (GUID, DPSGUID, SOLROTIAKeyId, Pos) VALUES ('S3', 'D', 'frame.slddrw', 5), ('S3', 'A', 'frame.sldasm', 5), ('S3', 'P', 'bolt.sldprt', 5), ('S3', 'X', 'nut.sldprt', 5); " &
                       "INSERT INTO ParentChild (GUID, DPSGUIDParent, DPSGUIDChild) VALUES ('S3', 'D', 'A'), ('S3', 'A', 'P')"),
            Ie("Sorter", "SqlServer", Server, "SqlDatabase", DbJob.Database, "SqlUser", "sa", "SqlPassword", "x", "MetaDataTable", "SortData", "MetaDataLevelField", "Pos", "SolrotiaTaskId", "S3"),
            Query("L", "SELECT SOLROTIAKeyId, Pos FROM SortData ORDER BY Pos"))
        Assert.Null(run.Error)
        Assert.Equal({"frame.slddrw 0", "frame.sldasm 1", "bolt.sldprt 2", "nut.sldprt 999"}, Rows(run, "L"))
    End Sub

End Class
