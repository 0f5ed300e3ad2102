Imports System.IO
Imports Xunit
Imports QuateTor.Actions.Beta.Tests.BetaJob

''' <summary>XmlImport into the temp tables MetaData and ParentChild, and the BOM exports that read them back.</summary>
Public Class DataTests

    ''' <summary>
    ''' Loads every row the job wrote for one task. The task GUID filters the table, and the query
    ''' connects to the BetaJob database on the shared Server, so the rows checked are the ones the
    ''' import committed, not anything the job still holds.
    ''' </summary>
    Private Shared Function Rows(table As String, task As String) As DataTable
        Dim dt As New DataTable
        Using da As New SqlClient.SqlDataAdapter($"SELECT * FROM {table} WHERE GUID='{task}'", $"Data Source={Server};User ID=sa;Password=x;Initial Catalog={BetaJob.Database}")
            da.Fill(dt)
        End Using
        Return dt
    End Function

    ''' <summary>
    ''' Writes the literal XML to in.xml in a new temp folder and returns that path for XmlImport's
    ''' XmlFile parameter.
    ''' </summary>
    Private Shared Function XmlFile(xml As XElement) As String
        Dim file = Path.Combine(TempDir(), "in.xml")
        xml.Save(file)
        Return file
    End Function

    ''' <summary>Aliases by element name and position, attribute, text child and XPath (element text, else attribute):
    ''' one row an element with children or attributes, one link a nested one.</summary>
    <Fact>
    Public Sub XmlImportWritesRowsAndLinks()
        ' Order carries an attribute, Maker only an attribute, and Item an attribute plus a Code
        ' text child. Code has no attributes or children, so it gets no row of its own, and the
        ' two elements nested in Order give two links.
        Dim file = XmlFile(<Order Name="A-1">
                               <Maker id="M9"/>
                               <Item Name="Side"><Code>S-1</Code></Item>
                           </Order>)
        Dim task = Guid.NewGuid.ToString
        ' The alias lines fill Attribute01 to Attribute05 in order: element name, position, the
        ' Name attribute, the XPath Maker/@id read from each element, and the text of a Code
        ' child.
        Dim run As New BetaJob(DatasourceStep(),
                               Act("XmlImport", "XmlFile", file, "DpsTaskId", task, "Datasource", "%DS%",
                                   "MetaDataAlias", String.Join(vbCrLf, "{NodeName}", "{NodePosition}", "Name", "Maker/@id", "Code")))
        Assert.Null(run.Error)
        Dim md = Rows("MetaData", task)
        ' Traced row by row: Order is node 1 with A-1, and its Maker child gives M9. Maker is node
        ' 2; it has no Name, and Maker/@id finds nothing below Maker itself. Item is node 3 with
        ' Side and the Code text S-1.
        Assert.Equal({"Order|1|A-1|M9|", "Maker|2|||", "Item|3|Side||S-1"},
                     md.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", Enumerable.Range(1, 5).Select(Function(i) r($"Attribute{i:00}").ToString))))
        ' The first MetaData row is Order, so both ParentChild rows, one for Maker and one for
        ' Item, must name its DPSGUID as their parent.
        Dim order = md.Rows(0)("DPSGUID")
        Assert.Equal({order, order}, Rows("ParentChild", task).Rows.Cast(Of DataRow).Select(Function(r) r("DPSGUIDParent")))
    End Sub

    ''' <summary>Alias lines match placeholders, attributes and text children in any letter case.</summary>
    <Fact>
    Public Sub XmlImportAliasesInOtherLetterCase()
        ' The same shape as the test above, but the alias lines spell placeholders, attribute and
        ' child in other letter case.
        Dim file = XmlFile(<Order Name="A-1"><Code>S-1</Code></Order>)
        Dim task = Guid.NewGuid.ToString
        Dim run As New BetaJob(DatasourceStep(),
                               Act("XmlImport", "XmlFile", file, "DpsTaskId", task, "Datasource", "%DS%",
                                   "MetaDataAlias", String.Join(vbCrLf, "{nodename}", "{NODEPOSITION}", "name", "CODE")))
        Assert.Null(run.Error)
        ' Code has neither attributes nor children, so only Order yields a row, and Single fails
        ' if any more appear.
        Dim row = Rows("MetaData", task).Rows.Cast(Of DataRow).Single
        ' Order at position 1, A-1 found by "name", and S-1 from the Code child found by "CODE".
        Assert.Equal("Order|1|A-1|S-1", String.Join("|", Enumerable.Range(1, 4).Select(Function(i) row($"Attribute{i:00}").ToString)))
    End Sub

    ''' <summary>A model tree imported from XML comes out as CADFeature objects with their children.</summary>
    <Fact>
    Public Sub XmlImportThenCADFeatureExport()
        Dim task = Guid.NewGuid.ToString
        ' is_library "0" and "1" come out of the export as false and true. symbvers is given as a
        ' text child, and only E3 has it.
        Dim file = XmlFile(<model elid="E1" sysid="S1" symbname="Cabinet" load_mode="full" is_library="0">
                               <part elid="E2" symbname="Side" is_library="1"/>
                               <part elid="E3" symbname="Door"><symbvers>2</symbvers></part>
                           </model>)
        Dim target = Path.Combine(TempDir(), "model.xml")
        ' Attribute01 takes elid because it is the first alias, and the dictionary below relies on
        ' that.
        Dim aliases = String.Join(vbCrLf, "elid", "sysid", "symbvers", "symbname", "filename", "load_mode", "obj_type", "is_library")
        Dim run As New BetaJob(DatasourceStep(),
                               Act("XmlImport", "XmlFile", file, "DpsTaskId", task, "Datasource", "%DS%", "MetaDataAlias", aliases),
                               Act("CADFeature_BOM_XML_Export", "DpsTaskId", task, "Datasource", "%DS%", "XmlFilePath", target))
        Assert.Null(run.Error)
        ' The export writes one Object element for each imported row, in import order.
        Dim objects = XElement.Load(target).Elements("Object").ToList
        ' E1 and E2 have no symbvers, so nothing follows their last colon.
        Assert.Equal({"E1:Cabinet:false:", "E2:Side:true:", "E3:Door:false:2"}, objects.Select(Function(o) $"{o.@elid}:{o.@symbname}:{o.@is_library}:{o.@symbvers}"))
        ' a child is named by its row's DPSGUID
        Dim guids = Rows("MetaData", task).Rows.Cast(Of DataRow).ToDictionary(Function(r) CStr(r("Attribute01")), Function(r) CStr(r("DPSGUID")))
        ' Child elements carry the DPSGUID of each part's MetaData row in elid, not the parts' own
        ' E2 and E3.
        Assert.Equal({guids("E2"), guids("E3")}, objects(0).Elements("Child").Select(Function(c) c.@elid))
        ' A part with nothing nested under it has no Child elements.
        Assert.Empty(objects(1).Elements("Child"))
    End Sub

    ''' <summary>Main name, groups and parts from MetaData by the alias lines; a further alias becomes a part's other property.</summary>
    <Fact>
    Public Sub XmlImportThenLandetraBomExport()
        Dim task = Guid.NewGuid.ToString
        Dim file = XmlFile(<Machine ExternalMainName="M-100">
                               <Group ExternalGroupName="Frame">
                                   <Part PartNumber="P-1" ErpNumber="E-1" Color="red"/>
                                   <Part PartNumber="P-2" ErpNumber="E-2"/>
                               </Group>
                               <Group ExternalGroupName="Doors"><Part PartNumber="P-3" ErpNumber="E-3"/></Group>
                           </Machine>)
        Dim target = Path.Combine(TempDir(), "bom.xml")
        ' The same alias list goes to both import and export, so the export finds each value in
        ' the column the import put it in. Color is the alias past the fixed names, so it becomes
        ' a part property.
        Dim aliases = String.Join(vbCrLf, "ExternalMainName", "ExternalGroupName", "PartNumber", "ErpNumber", "EplanPropertyDescriptor", "UserPropertyName", "PropertyType", "EplanPropertyValue", "Color")
        Dim run As New BetaJob(DatasourceStep(),
                               Act("XmlImport", "XmlFile", file, "DpsTaskId", task, "Datasource", "%DS%", "MetaDataAlias", aliases),
                               Act("LANDETRA_BOM_XML_Export", "DpsTaskId", task, "Datasource", "%DS%", "XmlFilePath", target, "MetaDataAlias", aliases))
        Assert.Null(run.Error)
        ' The root holds one ExternalMainName element whose value attribute is M-100. Groups are
        ' its children, and parts sit inside the groups in document order.
        Dim main = XDocument.Load(target).Root.Element("ExternalMainName")
        Assert.Equal("M-100", main.@value)
        Assert.Equal({"Frame:P-1/E-1,P-2/E-2", "Doors:P-3/E-3"},
                     main.Elements("ExternalGroupName").Select(Function(g) g.@value & ":" & String.Join(",", g.Elements("Part").Select(Function(p) p.@PartNumber & "/" & p.@ErpNumber))))
        ' Only P-1 has a Color, so the first part carries exactly one property element: the alias
        ' name goes in UserPropertyName and the value in EplanPropertyValue.
        Dim color = main.Descendants("Part").First.Descendants("property").Single
        Assert.Equal({"Color", "red"}, {color.@UserPropertyName, color.@EplanPropertyValue})
    End Sub

End Class
