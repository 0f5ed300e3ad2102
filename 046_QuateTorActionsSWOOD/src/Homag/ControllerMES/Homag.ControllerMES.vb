' Turns one DPS task's MetaData and ParentChild rows into a hierarchical Order XML file, shaped by
' the parameter lists of a StdXmlControllerMES control node. Run validates the inputs, reads and
' joins both tables, then walks project rows, their positions and their parts.
' ExportTeileRecursiv, ExportPartDescription and ExportRow build the nested elements. All of them
' share one BomId counter, so generated IDs keep rising across the whole document. Each ExportRow
' call returns a RowData whose Id becomes the ParentId of the lines exported beneath it.
Imports QuateTor.Interfaces
Imports QuateTor.Actions.SWOOD.ERP
Imports QuateTor.Actions.SWOOD.ERP.StdXml
Imports QuateTor.Actions.SWOOD.Homag.ProductionManager
Imports QuateTor.Actions.SWOOD.Homag.OrganizerWeb
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports QuateTor.Actions.SWOOD.Homag.ControllerMES

Namespace Homag.ControllerMES
  <Action("{55773B36-C510-4147-9B22-17D21B0F4747}",
          Name:="HomagControllerMESPostprocessor",
          Title:="HomagControllerMESPostprocessor_Title",
          Description:="HomagControllerMESPostprocessor_Description",
          Category:="Global_Category_SwoodExportPost",
          Position:=2,
          AllowSubAction:=False,
          UseTimeout:=False)>
  Public Class ControllerMESPost
    Implements IAction

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Global_DpsTaksId_DisplayName")>
    <Description("Global_DpsTaksId_Import_Description")>
    <PropertyOrder(1)>
    <Required>
    <Variable(False)>
    Public Property DpsTaskId As String = "%GUID%"

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Global_XmlControlFile_DisplayName")>
    <Description("Global_XmlControlFile_Description")>
    <PropertyOrder(2)>
    <Required>
    <File(FileAttribute.FileDialog.Load, "Global_XmlControlFile_DialogTitle", "Global_XmlControlFile_DialogFilter")>
    <SyntaxEditor(SyntaxEditorAttribute.SyntaxType.TEXT, SyntaxEditorAttribute.IoType.OUTPUT, False, "Global_XmlControlFile_DisplayName", "Global_XmlControlFile_DialogTitle", "Global_XmlControlFile_DialogFilter")>
    <Variable(False)>
    Public Property XmlFile As String = "OW.xml"

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Global_XmlNode_DisplayName")>
    <Description("Global_XmlNode_Description")>
    <PropertyOrder(3)>
    <Required>
    <Variable(False)>
    Public Property XmlNode As String = "ControllerMES"

    <CategoryOrder("Global_Category_Datasource", 2)>
    <DisplayName("Global_Datasource_DisplayName")>
    <Description("Global_Datasource_Description")>
    <DefaultValue("Global_Datasource_DefaultValue")>
    <PropertyOrder(1)>
    <Required>
    <Variable(True)>
    Public Property Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue


    <CategoryOrder("Global_Category_Output", 3)>
    <DisplayName("HomagControllerMESPostprocessor_ExportFile_DisplayName")>
    <Description("HomagControllerMESPostprocessor_ExportFile_Description")>
    <PropertyOrder(1)>
    <Variable(False)>
    <Required>
    Public Property ExportFile As String = ""

    ''' <summary>
    ''' Each input is resolved and checked before any database access, so a missing value fails with
    ''' a specific message and no file is written.
    ''' </summary>
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
      If String.IsNullOrEmpty(DpsTaskId) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDpsTaksId)
      Dim dpsTaskIdValue = context.Variable.Resolve(DpsTaskId)

      Dim xmlFileValue = context.PathCompletion(context.Variable.Resolve(XmlFile))
      If String.IsNullOrEmpty(XmlFile) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_XmlControlFileMustBeSubmitted)
      If String.IsNullOrEmpty(xmlFileValue) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoXmlControlFileInVariable)

      Dim xmlNodeValue = context.Variable.Resolve(XmlNode)
      If String.IsNullOrEmpty(xmlNodeValue) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_XmlControlNodeMustBeSubmitted)

      Dim exportFileValue As String = context.PathCompletion(context.Variable.Resolve(ExportFile))
      If String.IsNullOrEmpty(exportFileValue) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_ExportFileMustBeSubmitted)

      Dim ds As Dictionary(Of String, Object) = Nothing
      ds = context.Variable.Get(Datasource)
      If ds Is Nothing OrElse Not SqlUtil.CheckDatasource(ds) Then
        Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Datasource))
      End If
      Dim sql As New SqlUtil(ds)

      Dim erp As New StdXmlControllerMES(xmlFileValue, xmlNodeValue)

      ' Single quotes are doubled so the task ID stays inside the quoted SQL literal of both
      ' queries.
      Dim dpsTaskIdSql As String = Replace(dpsTaskIdValue, "'", "''")
      Dim dtMdQuery As DataTable = sql.Read($"SELECT * FROM MetaData WHERE GUID='{dpsTaskIdSql}'", False)
      Dim dtPcQuery As DataTable = sql.Read($"SELECT * FROM ParentChild WHERE GUID='{dpsTaskIdSql}'", False)

      ' Verifies the control file's fields exist as columns in both tables before any row is read
      ' by field name below.
      erp.CheckColumnsExistsForPre(dtMdQuery, dtPcQuery)

      Dim xmlDoc As New XmlDocument
      Dim xmlDeclaration As XmlDeclaration = xmlDoc.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
      Dim xmlNodeRoot As XmlElement = xmlDoc.CreateElement("Order")
      ' The declaration is inserted while DocumentElement is still Nothing, then the root is
      ' appended, so the declaration ends up first.
      xmlDoc.InsertBefore(xmlDeclaration, xmlDoc.DocumentElement)
      xmlDoc.AppendChild(xmlNodeRoot)

      ' Pairs each ParentChild row with the MetaData row of the same task whose DPSGUID equals its
      ' DPSGUIDChild; unmatched rows from either table are dropped.
      Dim list = (From pc In dtPcQuery.Rows.Cast(Of DataRow)() 'ParentChild
                  Join md In dtMdQuery.Rows.Cast(Of DataRow)()  'MetaData
                 On pc("GUID") Equals md("GUID") And pc("DPSGUIDChild") Equals md("DPSGUID")
                  Select New MetaDataParentChild(md, pc)).ToList()

      Dim bomId As New BomId
      ' Registers the "GUID" counter at 0, so the first RowNumber or Id requested later gets 1 and
      ' prints as "ID001".
      bomId.GetId("GUID")

      ' Every project-data row produces its own Header element; the comparison ignores case.
      For Each item In list.Where(Function(mdpc) mdpc.pc.Item(erp.ParentChild.Zeilentyp.Field).ToString.Equals(erp.ZeilentypProjektdaten, StringComparison.OrdinalIgnoreCase)).Select(Function(mdpc) mdpc).ToList
        Dim headerNode As XmlElement = xmlDoc.CreateElement("Header")
        xmlNodeRoot.AppendChild(headerNode)
        ' Header parameters are appended to headerNode first, so Model and OrderRows follow them
        ' inside Header.
        ExportRow(list, item, erp, erp.Header, xmlDoc, headerNode, bomId)
        Dim modelNode As XmlElement = xmlDoc.CreateElement("Model")
        headerNode.AppendChild(modelNode)
        ExportRow(list, item, erp, erp.Model, xmlDoc, modelNode, bomId)
        Dim rowsNode As XmlElement = xmlDoc.CreateElement("OrderRows")
        headerNode.AppendChild(rowsNode)

        ' Selects the position rows whose DPSGUIDParent equals this header's DPSGUIDChild and
        ' orders them by the numeric value of their position number, so "2" comes before "10".
        For Each posdata In list.Where(Function(mdpc) mdpc.pc.Item(erp.ParentChild.Zeilentyp.Field).ToString.Equals(erp.ZeilentypPositionsdaten, StringComparison.OrdinalIgnoreCase) AndAlso mdpc.pc.Item("DPSGUIDParent").ToString.Equals(item.pc.Item("DPSGUIDChild"))).Select(Function(mdpc) mdpc).OrderBy(Function(mdpc) Val(mdpc.pc.Item(erp.ParentChild.PositionPosNr.Field))).ToList
          Dim rowNode As XmlElement = xmlDoc.CreateElement("Row")
          rowsNode.AppendChild(rowNode)
          ' The returned RowData carries this row's RowNumber ID, which the first BOM level uses
          ' as its ParentId.
          Dim orderRow As RowData = ExportRow(list, posdata, erp, erp.Row, xmlDoc, rowNode, bomId)

          Dim bopNode As XmlElement = xmlDoc.CreateElement("Bop")
          rowNode.AppendChild(bopNode)

          Dim bopLine As XmlElement = xmlDoc.CreateElement("BOP_Line")
          ExportRow(list, posdata, erp, erp.Bop, xmlDoc, bopLine, bomId)
          bopNode.AppendChild(bopLine)

          Dim bomNode As XmlElement = xmlDoc.CreateElement("Bom")
          rowNode.AppendChild(bomNode)
          ' Passing parentIsPosition True makes the top-level parts get an extra BomL2 root line
          ' under the position.
          ExportTeileRecursiv(list, posdata, erp, xmlDoc, bomNode, bomId, parentRowData:=orderRow, parentIsPosition:=True)
        Next
      Next

      ' Tab indentation with the declaration kept; the document was built fully in memory and is
      ' only written here.
      Dim xmlSettings As New XmlWriterSettings With {
        .Indent = True,
        .IndentChars = vbTab,
        .OmitXmlDeclaration = False
      }
      Using xmlWriter As XmlWriter = XmlWriter.Create(exportFileValue, xmlSettings)
        xmlDoc.Save(xmlWriter)
      End Using

    End Sub

    ''' <summary>
    ''' Export
    ''' </summary>
    ''' <param name="mdpc">Parameter übersicht</param>
    ''' <param name="erp">XML v.3.1.201010_K15+</param>
    ''' <param name="xmlDoc">XmlDocument</param>
    ''' <param name="node">XmlElement</param>
    ''' <param name="mdpcMain">Parameter übersicht</param>
    Private Sub ExportTeileRecursiv(mdpcList As List(Of MetaDataParentChild), mdpc As MetaDataParentChild, erp As StdXmlControllerMES, xmlDoc As XmlDocument, node As XmlElement, bomId As BomId, Optional mdpcMain As MetaDataParentChild = Nothing, Optional parentRowData As RowData = Nothing, Optional parentIsPosition As Boolean = False)
      ' Collects the direct children of mdpc of part-data type, linked by DPSGUIDParent to mdpc's
      ' DPSGUIDChild; nested parts are reached by recursion, not here.
      Dim listTeile As List(Of MetaDataParentChild) = (From pc In mdpcList Where pc.pc.Item(erp.ParentChild.Zeilentyp.Field).ToString.Equals(erp.ZeilentypTeiledaten, StringComparison.OrdinalIgnoreCase) AndAlso pc.pc.Item("DPSGUIDParent").ToString.Equals(mdpc.pc.Item("DPSGUIDChild"))).ToList

      If listTeile.Count > 0 Then
        ' Orders the parts with StdPost.TeileSort before any IDs are drawn, so the sort order
        ' decides the ID sequence.
        listTeile.Sort(New StdPost.TeileSort(erp))
        For Each catTeil In listTeile
          ' Val gives 0 for a missing or non-numeric total quantity, which is treated as 1, so
          ' every part is exported at least once.
          Dim count As Integer = Val(catTeil(erp.ParentChild.GesamtMenge, ""))
          If count = 0 Then count = 1

          ' Parts with an article number are written as one BomL5 line regardless of count; below
          ' a position they first get a BomL2 root line, and the BomL5 line takes that root's ID
          ' as ParentId.
          If Not String.IsNullOrEmpty(catTeil(erp.MetaData.Artikelnummer, "")) Then
            Dim myParentRowData As RowData = parentRowData
            Dim catTeilNode As XmlElement
            If parentIsPosition Then
              'create an additional root bom line
              catTeilNode = xmlDoc.CreateElement("BomLine")
              myParentRowData = ExportRow(mdpcList, catTeil, erp, erp.BomL2, xmlDoc, catTeilNode, bomId, parentRowData:=parentRowData)
              node.AppendChild(catTeilNode)
            End If
            Dim bomLine As XmlElement = xmlDoc.CreateElement("BomLine")
            ExportRow(mdpcList, catTeil, erp, erp.BomL5, xmlDoc, bomLine, bomId, parentRowData:=myParentRowData)
            node.AppendChild(bomLine)
          ElseIf mdpcList.Where(Function(item) item.pc.Item(erp.ParentChild.Zeilentyp.Field).ToString.Equals(erp.ZeilentypTeiledaten, StringComparison.OrdinalIgnoreCase) AndAlso item.pc.Item("DPSGUIDParent").ToString.Equals(catTeil.pc.Item("DPSGUIDChild"))).Any Then
            'Bedingte Darstellung, Parent Artikelnummer_1 = leer && Parent Hat Childs vom Zeilentyp Teiledaten
            Dim qty As Integer = If(count = 1, 0, 1)
            For i = 1 To count
              Dim catTeilNode As XmlElement = xmlDoc.CreateElement("BomLine")

              Dim myParentRowData As RowData = ExportRow(mdpcList, catTeil, erp, erp.BomL2, xmlDoc, catTeilNode, bomId, parentRowData:=parentRowData, quantityItem:=qty)
              node.AppendChild(catTeilNode)
              qty += 1

              'Recursiv
              ExportTeileRecursiv(mdpcList, catTeil, erp, xmlDoc, node, bomId, parentRowData:=myParentRowData)
            Next
          Else
            ' Leaf parts without an article number: an optional root line below a position, then
            ' count BomL3 lines, each carrying its own PartDescription.
            Dim myParentRowData As RowData = parentRowData
            Dim catTeilNode As XmlElement
            If parentIsPosition Then
              'create an additional root bom line
              catTeilNode = xmlDoc.CreateElement("BomLine")
              myParentRowData = ExportRow(mdpcList, catTeil, erp, erp.BomL2, xmlDoc, catTeilNode, bomId, parentRowData:=parentRowData)
              node.AppendChild(catTeilNode)
            End If
            ' Same numbering as above, for example count 3 gives quantityItem 1, 2 and 3, while
            ' count 1 gives 0.
            Dim qty As Integer = If(count = 1, 0, 1)
            For i = 1 To count
              catTeilNode = xmlDoc.CreateElement("BomLine")
              ExportRow(mdpcList, catTeil, erp, erp.BomL3, xmlDoc, catTeilNode, bomId, parentRowData:=myParentRowData, quantityItem:=qty)
              node.AppendChild(catTeilNode)

              Dim partDescription As XmlElement = xmlDoc.CreateElement("PartDescription")
              catTeilNode.AppendChild(partDescription)
              ' mdpcMain is forwarded unchanged, but ExportPartDescription uses its own mdpc as
              ' the main row for edge exports.
              ExportPartDescription(mdpcList, catTeil, erp, xmlDoc, partDescription, bomId, mdpcMain:=mdpcMain, parentRowData:=myParentRowData)
              qty += 1
            Next
          End If
        Next
      End If
    End Sub

    ''' <summary>
    ''' Builds the Edges, Contours and Machining sections of one part. The Shape and Outer contours
    ''' are created up front and filled only for edges that have a joint and an edge child row.
    ''' </summary>
    Private Sub ExportPartDescription(mdpcList As List(Of MetaDataParentChild), mdpc As MetaDataParentChild, erp As StdXmlControllerMES, xmlDoc As XmlDocument, node As XmlElement, bomId As BomId, Optional mdpcMain As MetaDataParentChild = Nothing, Optional parentRowData As RowData = Nothing)
      Dim edges As XmlElement = xmlDoc.CreateElement("Edges")
      node.AppendChild(edges)
      Dim contours As XmlElement = xmlDoc.CreateElement("Contours")
      Dim contourShape As XmlElement = xmlDoc.CreateElement("Contour")
      contourShape.SetAttribute("Level", "Shape")
      contours.AppendChild(contourShape)
      Dim contourOuter As XmlElement = xmlDoc.CreateElement("Contour")
      contourOuter.SetAttribute("Level", "Outer")
      contours.AppendChild(contourOuter)
      node.AppendChild(contours)

      'Edges
      Dim valueZeilentypIdF As New StdXml.XmlType(erp.Edge.Zeilentyp) With {.ZeilentypId = "F"}
      Dim valueZeilentypIdR As New StdXml.XmlType(erp.Edge.Zeilentyp) With {.ZeilentypId = "R"}
      Dim valueZeilentypIdB As New StdXml.XmlType(erp.Edge.Zeilentyp) With {.ZeilentypId = "B"}
      Dim valueZeilentypIdL As New StdXml.XmlType(erp.Edge.Zeilentyp) With {.ZeilentypId = "L"}
      ' Asks the shared edge routine for a colon-separated summary of the four sides, looked up by
      ' the row-type IDs F, R, B and L.
      Dim strEdges As String = ProductionManagerPost.Edges(mdpcList, mdpc, erp, valueZeilentypIdF, valueZeilentypIdR, valueZeilentypIdB, valueZeilentypIdL)

      If Not String.IsNullOrEmpty(strEdges) Then
        ' A fresh RowData supplies the four EdgeInfo entries with contour references F=1, R=2,
        ' B=3, L=4; its Id stays unset.
        Dim myParentRowData As New RowData

        Dim arr As String() = strEdges.Split(":")
        ' Pads the split result to four entries so the index accesses below cannot overflow; the
        ' added entries are Nothing and count as empty.
        If arr.Length < 4 Then ReDim Preserve arr(3)

        ' Segment order is F, B, L, R, and the joint is the last character of each segment. For
        ' example "AB:CD" gives F "B", B "D", and empty L and R.
        For Each edge As RowData.EdgeInfo In myParentRowData.Edges
          Select Case edge.Key
            Case "F"
              edge.EdgeJoint = If(String.IsNullOrEmpty(arr(0)), "", arr(0).Last)
            Case "B"
              edge.EdgeJoint = If(String.IsNullOrEmpty(arr(1)), "", arr(1).Last)
            Case "L"
              edge.EdgeJoint = If(String.IsNullOrEmpty(arr(2)), "", arr(2).Last)
            Case "R"
              edge.EdgeJoint = If(String.IsNullOrEmpty(arr(3)), "", arr(3).Last)
          End Select
        Next

        'Zeile Export
        For Each edge As RowData.EdgeInfo In myParentRowData.Edges
          If Not String.IsNullOrEmpty(edge.EdgeJoint) Then
            ' Only the first edge child row of that side is exported; sides with a joint but no
            ' such row are skipped entirely.
            Dim rowsMdpc As List(Of MetaDataParentChild) = StdPost.GetChildRows(mdpcList, mdpc, New StdXml.XmlType(erp.Edge.Zeilentyp) With {.ZeilentypId = edge.Key}, erp, True)
            If rowsMdpc.Count > 0 Then
              ' Setting Edge before the calls lets ExportRow read EdgeJoint, EdgeContourReference
              ' and the Start/End coordinates for this side.
              myParentRowData.Edge = edge
              Dim edgeNode As XmlElement = xmlDoc.CreateElement("Edge")
              edges.AppendChild(edgeNode)
              ' The part itself is passed as mdpcMain, so edge lengths and contour coordinates
              ' come from the part's dimensions.
              ExportRow(mdpcList, rowsMdpc.First, erp, erp.Edge, xmlDoc, edgeNode, bomId, mdpc, myParentRowData)
              Dim contourElement1 As XmlElement = xmlDoc.CreateElement("ContourElement")
              contourShape.AppendChild(contourElement1)
              ExportRow(mdpcList, rowsMdpc.First, erp, erp.Contour, xmlDoc, contourElement1, bomId, mdpc, myParentRowData)
              Dim contourElement2 As XmlElement = xmlDoc.CreateElement("ContourElement")
              contourOuter.AppendChild(contourElement2)
              ' The same side is written identically into both the Shape and Outer contours.
              ExportRow(mdpcList, rowsMdpc.First, erp, erp.Contour, xmlDoc, contourElement2, bomId, mdpc, myParentRowData)
            End If
          End If
        Next
      End If

      'Machining
      Dim machining As XmlElement = xmlDoc.CreateElement("Machining")
      node.AppendChild(machining)

      'Machining
      Dim rowsMdpcMachining As List(Of MetaDataParentChild) = StdPost.GetChildRows(mdpcList, mdpc, New StdXml.XmlType(erp.Macro.Zeilentyp), erp, False)
      For Each childMdpc In rowsMdpcMachining
        Dim row As XmlElement = xmlDoc.CreateElement("Machining")
        machining.AppendChild(row)

        Dim parameter As XmlElement = xmlDoc.CreateElement("Parameter")
        row.AppendChild(parameter)
        ExportRow(mdpcList, childMdpc, erp, erp.Macro, xmlDoc, parameter, bomId, mdpc)
      Next
    End Sub

    ''' <summary>
    ''' Writes one element per parameter of typeErp into node. Some names are computed here; any
    ''' value still Nothing comes from StdPost.GetValueByParameter. The returned RowData has Id set
    ''' only if an ID was generated.
    ''' </summary>
    Private Function ExportRow(mdpcList As List(Of MetaDataParentChild), mdpc As MetaDataParentChild, erp As StdXmlControllerMES, typeErp As IXmlType, xmlDoc As XmlDocument, node As XmlElement, bomId As BomId, Optional mdpcMain As MetaDataParentChild = Nothing, Optional parentRowData As RowData = Nothing, Optional quantityItem As Integer = 0) As RowData
      Dim rowData As New RowData
      For Each param In typeErp.Parameter
        Dim value As String = Nothing
        Dim export As Boolean = True
        Select Case param.Name
          Case "OrderCreationDate"
            If typeErp Is erp.Header Then
              ' Only the Header gets the current local date and time; other types fall through to
              ' the generic lookup.
              value = StdPost.GetFormatedValue(Now.ToString, param)
            End If
          Case "ItemId"
            If typeErp Is erp.Row Then
              ' The ItemId counter starts pre-registered at 0, so the first Row gets 1, and it
              ' counts only Row elements.
              value = StdPost.GetFormatedValue(bomId.GetId("ItemId").ToString, param)
            End If
          Case "RowNumber"
            ' RowNumber draws from the same "GUID" counter as BOM Ids, so row and BOM IDs never
            ' repeat within one file.
            value = "ID" & bomId.GetId("GUID").ToString("000")
            rowData.Id = value

          Case "Id"
            If typeErp Is erp.BomL2 OrElse
               typeErp Is erp.BomL3 OrElse
               typeErp Is erp.BomL5 Then
              value = "ID" & bomId.GetId("GUID").ToString("000")
              rowData.Id = value
            End If
          Case "ParentId"
            If typeErp Is erp.BomL2 OrElse
               typeErp Is erp.BomL3 OrElse
               typeErp Is erp.BomL5 Then
              ' Null-safe: when no parent RowData is given the value stays Nothing and the generic
              ' lookup fills it.
              value = parentRowData?.Id
            End If
          Case "BomId"
            If typeErp Is erp.BomL2 OrElse
               typeErp Is erp.BomL3 OrElse
               typeErp Is erp.BomL5 Then
              Dim typologycode As String = StdPost.GetValueByParameter(mdpcList, mdpc, param, erp, Nothing, True)

              ' Each typology code has its own counter, starting at 0, so a code "X" yields
              ' "X000", then "X001", and so on.
              value = $"{typologycode}{bomId.GetId(typologycode):000}"
            End If

          Case "BomQuantity"
            If typeErp Is erp.BomL2 OrElse
               typeErp Is erp.BomL3 Then
              value = "1"
            End If

          Case "BomOrientation"
            If typeErp Is erp.BomL2 OrElse
               typeErp Is erp.BomL3 Then

              ' Orientation is taken from the part's first CORE child. A fiber direction of "-90"
              ' gives "2"; otherwise a grain of "0" gives "0"; any other case falls back to the
              ' generic lookup.
              Dim mdpcCore As MetaDataParentChild = StdPost.GetChildRows(mdpcList, mdpc, New StdXml.XmlType(erp.ZeilentypTeiledatenTraeger) With {.ZeilentypId = "CORE"}, erp, True).FirstOrDefault
              If mdpcCore IsNot Nothing Then
                If mdpcCore(erp.MetaData.Faserrichtung, "") = "-90" Then
                  value = "2"
                ElseIf mdpcCore(erp.MetaData.Maserung, "") = "0" Then
                  value = "0"
                End If
              End If

            End If
          Case "EdgeLength"
            If typeErp Is erp.Edge Then
              ' Front and back edges take the part's BreiteLaenge field; right and left take
              ' TiefeBreite.
              Select Case mdpc(erp.MetaData.ZeilentypId, "")
                Case "F", "B"
                  value = mdpcMain(erp.MetaData.BreiteLaenge, "")
                Case "R", "L"
                  value = mdpcMain(erp.MetaData.TiefeBreite, "")
              End Select
            End If

          Case "EdgeJoint"
            If typeErp Is erp.Edge Then
              ' Requires parentRowData with Edge set, as ExportPartDescription provides for Edge
              ' exports.
              value = parentRowData.Edge.EdgeJoint
            End If
          Case "EdgeContourReference"
            If typeErp Is erp.Edge OrElse
               typeErp Is erp.Contour Then
              value = parentRowData.Edge.EdgeContourReference
            End If

          ' These coordinate cases have no type check and read parentRowData.Edge directly, so any
          ' type listing them needs a RowData with Edge set. The four references trace the
          ' rectangle: 1 from (0,0) to (L,0), 2 from (L,0) to (L,W), 3 from (L,W) to (0,W), 4 from
          ' (0,W) to (0,0).
          Case "StartX"
            Select Case parentRowData.Edge.EdgeContourReference
              Case 1
                value = "0"
              Case 2
                value = mdpcMain(erp.MetaData.BreiteLaenge, "")
              Case 3
                value = mdpcMain(erp.MetaData.BreiteLaenge, "")
              Case 4
                value = "0"
            End Select

          Case "StartY"
            Select Case parentRowData.Edge.EdgeContourReference
              Case 1
                value = "0"
              Case 2
                value = "0"
              Case 3
                value = mdpcMain(erp.MetaData.TiefeBreite, "")
              Case 4
                value = mdpcMain(erp.MetaData.TiefeBreite, "")
            End Select
          Case "EndX"
            Select Case parentRowData.Edge.EdgeContourReference
              Case 1
                value = mdpcMain(erp.MetaData.BreiteLaenge, "")
              Case 2
                value = mdpcMain(erp.MetaData.BreiteLaenge, "")
              Case 3
                value = "0"
              Case 4
                value = "0"
            End Select
          Case "EndY"
            Select Case parentRowData.Edge.EdgeContourReference
              Case 1
                value = "0"
              Case 2
                value = mdpcMain(erp.MetaData.TiefeBreite, "")
              Case 3
                value = mdpcMain(erp.MetaData.TiefeBreite, "")
              Case 4
                value = "0"
            End Select

        End Select

        ' export is never set False here, so every listed parameter produces an element.
        If export Then
          If value Is Nothing Then
            value = StdPost.GetValueByParameter(mdpcList, mdpc, param, erp, mdpcMain, True)
          End If
          Dim paramNode As XmlElement = xmlDoc.CreateElement(param.Name)
          ' Empty values become self-closing elements rather than being omitted, so every
          ' parameter keeps its position in the output.
          If String.IsNullOrEmpty(value) Then
            paramNode.IsEmpty = True
          Else
            paramNode.InnerText = value
          End If
          node.AppendChild(paramNode)
        End If
      Next

      Return rowData
    End Function

    ''' <summary>
    ''' Splits a position string on dots and zero-pads every digit run to three places while keeping
    ''' other characters. Joining uses the still-empty result as separator, so the pieces run
    ''' together: "1.2a" becomes "001002a".
    ''' </summary>
    Private Function GetFormatedId(position As String) As String
      Dim txtList() As String = position.Split(".")
      Dim result As String = String.Empty

      result = String.Join(result, txtList.Select(
        Function(txt As String)
          Dim toReturn As String = ""
          Dim currentNumber As String = ""
          For Each c As Char In txt
            Select Case c
              Case CChar("0"), CChar("1"), CChar("2"), CChar("3"), CChar("4"), CChar("5"), CChar("6"), CChar("7"), CChar("8"), CChar("9")
                'Capture the number
                currentNumber &= c
              Case Else
                If Not String.IsNullOrEmpty(currentNumber) Then
                  'We try to find a number and add it
                  toReturn &= currentNumber.PadLeft(3, "0")
                  currentNumber = ""
                End If
                toReturn &= CStr(c)
            End Select
          Next

          If Not String.IsNullOrEmpty(currentNumber) Then
            'We try to find a number and add it
            toReturn &= currentNumber.PadLeft(3, "0")
          End If

          Return toReturn
        End Function))
      Return result


    End Function

    ''' <summary>
    ''' One counter per key, shared by a single export run. A new key returns 0 on its first
    ''' request, and each further request returns the next integer.
    ''' </summary>
    Private Class BomId
      Private _lstBomIds As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer) From {{"ItemId", 0}}

      Public Function GetId(typologyCode As String) As Integer

        If _lstBomIds.ContainsKey(typologyCode) Then
          _lstBomIds(typologyCode) += 1
        Else
          _lstBomIds.Add(typologyCode, 0)
        End If

        Return _lstBomIds(typologyCode)
      End Function
    End Class

    ''' <summary>
    ''' Carries an exported row's generated Id to its children, plus the four fixed edge sides and
    ''' the side currently being exported.
    ''' </summary>
    Private Class RowData
      Public Property Id As String
      Public Property Edges As New List(Of EdgeInfo) From {
        New EdgeInfo With {.Key = "F", .EdgeContourReference = 1},
        New EdgeInfo With {.Key = "R", .EdgeContourReference = 2},
        New EdgeInfo With {.Key = "B", .EdgeContourReference = 3},
        New EdgeInfo With {.Key = "L", .EdgeContourReference = 4}
      }
      Public Property Edge As EdgeInfo

      ''' <summary>
      ''' Key is the side letter, EdgeContourReference its fixed contour index 1 to 4, and EdgeJoint
      ''' the single joint character or empty.
      ''' </summary>
      Public Class EdgeInfo
        Public Property Key As String = ""
        Public Property EdgeContourReference As Integer = 0
        Public Property EdgeJoint As String = ""
      End Class
    End Class
  End Class

End Namespace
