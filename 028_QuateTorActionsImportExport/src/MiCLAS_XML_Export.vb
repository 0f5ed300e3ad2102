' Exports the rows staged in a metadata table and a parent-child table to one XML file. Run
' resolves and validates the settings, reads both tables filtered by task GUID, and maps each
' metadata DPSGUID to its Artikelnummer. CreateXmlDocWithItems builds the document skeleton and
' returns the shared Items element. ExportXml then adds one Item per metadata row to that element,
' with a Partlist built from parent-child rows and from S_<part>_<column> columns. The
' Artikelnummer map must be complete before the first ExportXml call, because child positions look
' their numbers up in it, and the document is saved only after every row has been added.
Imports System.Xml
Imports QuateTor.Interfaces
Imports System.ComponentModel

<ActionAttribute("{06A1E7DD-1425-40D8-B7CE-37AB7FEA86E8}",
                 Name:="MiCLAS_XML_Export",
                 Title:="MiCLAS_XML_Export_Title",
                 Description:="MiCLAS_XML_Export_Description",
                 Category:="Global_Category_XmlExport",
                 Position:=6,
                 AllowSubAction:=False,
                 UseTimeout:=False)>
Public Class MiCLAS_XML_Export
    Implements IAction

#Region "Input - SQL"
    'Sql-Server
    <CategoryOrder("Global_Category_Input_Sql", 1)>
    <DisplayName("GLOBAL_XML_SQLSERVER")>
    <Description("GLOBAL_XML_SQLSERVER_DESCRIPTION")>
    <PropertyOrder(1), Required(), Variable(False)>
    Public Property SqlServer As String = "(localdb)\MSSQLLocalDB"

    'Sql-Database
    <CategoryOrder("Global_Category_Input_Sql", 1)>
    <DisplayName("GLOBAL_XML_SQLDATABASE")>
    <Description("GLOBAL_XML_SQLDATABASE_DESCRIPTION")>
    <PropertyOrder(2), Required(), Variable(False)>
    Public Property SqlDatabase As String = "SOLROTIATools"

    'Sql-Authentication
    <CategoryOrder("Global_Category_Input_Sql", 1)>
    <DisplayName("GLOBAL_XML_SQLINTEGRATEDSECURITY")>
    <Description("GLOBAL_XML_SQLINTEGRATEDSECURITY_DESCRIPTION")>
    <DefaultValue(True)>
    <PropertyOrder(3)>
    Public Property IntegratedSecurity As Boolean = True

    'Sql-User
    <CategoryOrder("Global_Category_Input_Sql", 1)>
    <DisplayName("GLOBAL_XML_SQLUSER")>
    <Description("GLOBAL_XML_SQLUSER_DESCRIPTION")>
    <PropertyOrder(4), Variable(False)>
    Public Property SqlUser As String = ""

    'Sql-Password
    <CategoryOrder("Global_Category_Input_Sql", 1)>
    <DisplayName("GLOBAL_XML_SQLPASSWORD")>
    <Description("GLOBAL_XML_SQLPASSWORD_DESCIRPTION")>
    <PropertyOrder(5), Variable(False), PasswordPropertyText(True)>
    Public Property SqlPassword As String = ""

#End Region

#Region "Input - Table"

    'Table MetaData
    <CategoryOrder("Global_Category_Input", 2)>
    <DisplayName("EPDM_XML_METADATA_TABLE")>
    <Description("EPDM_XML_METADATA_TABLE_DESCRIPTION")>
    <PropertyOrder(1), Required(), Variable(False)>
    Public Property MetaDataTable As String = "MetaData"

    'Table ParentChild
    <CategoryOrder("Global_Category_Input", 2)>
    <DisplayName("EPDM_XML_PARENTCHILD_TABLE")>
    <Description("EPDM_XML_PARENTCHILD_TABLE_DESCRIPTION")>
    <PropertyOrder(2), Required(), Variable(False)>
    Public Property ParentChildTable As String = "ParentChild"

    'Solrotia TaskId
    <CategoryOrder("Global_Category_Input", 2)>
    <DisplayName("Global_SolrotiaTaskId_DisplayName")>
    <Description("Global_SolrotiaTaskId_Description")>
    <PropertyOrder(3), Required(), Variable(False)>
    Public Property SolrotiaTaskId As String = ""
#End Region

#Region "Output"

    ''' <summary>
    ''' Path the finished document is saved to, after variable resolution.
    ''' </summary>
    <CategoryOrder("Global_Category_Output", 3)>
    <DisplayName("MiCLAS_XML_Export_XmlFile_DisplayName")>
    <Description("MiCLAS_XML_Export_XmlFile_Description")>
    <PropertyOrder(1), Required(), Variable(False)>
    Public Property XmlFile As String = ""

    ''' <summary>
    ''' Written to the root element as its Documentid attribute and must not be empty.
    ''' </summary>
    <CategoryOrder("Global_Category_Output", 3)>
    <DisplayName("MiCLAS_XML_Export_DocumentId_DisplayName")>
    <Description("MiCLAS_XML_Export_DocumentId__Dexcription")>
    <PropertyOrder(2), Required(), Variable(False)>
    Public Property DocumentId As String = ""

#End Region

    ''' <summary>
    ''' Exports one task GUID, or all tasks when SolrotiaTaskId is "*". Without matching metadata rows
    ''' no file is written, and an existing file is left as it is.
    ''' </summary>
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        'Get Variables
        Dim sqlServerValue As String = context.Variable.Resolve(SqlServer)
        ' Every setting goes through the variable resolver before use, so the checks below test
        ' the resolved values, not the raw property text.
        Dim sqlDatabaseValue As String = context.Variable.Resolve(SqlDatabase)
        Dim sqlUserValue As String = context.Variable.Resolve(SqlUser)
        Dim sqlPasswordValue As String = context.Variable.Resolve(SqlPassword)
        Dim solrotiaTaskIdValue As String = context.Variable.Resolve(SolrotiaTaskId)
        Dim documentIdValue As String = context.Variable.Resolve(DocumentId)
        Dim metaDataTableValue As String = context.Variable.Resolve(MetaDataTable)
        Dim parentChildTableValue As String = context.Variable.Resolve(ParentChildTable)
        Dim xmlFileValue As String = context.Variable.Resolve(XmlFile)

        ' Prüfen auf irgendwelche leeren/nicht definierten Variablen die benötige werden
        ' und ggf. entsprechende Fehlermeldung werfen
        If String.IsNullOrEmpty(sqlServerValue) Then Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_SERVER_NOT_DEFINED)
        If String.IsNullOrEmpty(sqlDatabaseValue) Then Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_DATABASE_NOT_DEFINED)
        ' User and password are only required when integrated security is off.
        If Not IntegratedSecurity Then
            If String.IsNullOrEmpty(sqlUserValue) Then Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_USER_NOT_DEFINED)
            If String.IsNullOrEmpty(sqlPasswordValue) Then Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_PASSWORD_NOT_DEFINED)
        End If
        If String.IsNullOrEmpty(metaDataTableValue) Then Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_METADATA_TABLE_NOT_DEFINED)
        If String.IsNullOrEmpty(parentChildTableValue) Then Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_METADATA_TABLE_NOT_DEFINED)
        If String.IsNullOrEmpty(solrotiaTaskIdValue) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoSolrotiaTaskId)
        If String.IsNullOrEmpty(documentIdValue) Then Throw New ApplicationException(My.Resources.Language.MiCLAS_XML_Export_Error_NoDocumentId)

        Try
            Dim sql As New SqlUtil(sqlServerValue, sqlDatabaseValue, sqlUserValue, sqlPasswordValue, IntegratedSecurity)
            Dim criteria As String = String.Empty

            ' With "*" the criteria string is empty and every row is read; otherwise single quotes
            ' are doubled, so a task id ab'c becomes WHERE GUID='ab''c'. The same criteria goes to
            ' both tables, so both need a GUID column.
            criteria = If(solrotiaTaskIdValue.Equals("*"), "", String.Format(" WHERE GUID='{0}'", solrotiaTaskIdValue.Replace("'", "''")))

            Dim sqlTxt As String = String.Empty
            ' Create Data Table from Meta Data Table
            sqlTxt = "SELECT * FROM [" & metaDataTableValue.Replace("]", "]]") & "] " & criteria
            ' The table name is bracket-quoted with any ] doubled, so a name such as Meta]X
            ' becomes [Meta]]X].
            Dim dtMetaData As DataTable = sql.Read(sqlTxt, False)
            ' Create Data Table from Parent Child Table
            sqlTxt = "SELECT * FROM [" & parentChildTableValue.Replace("]", "]]") & "] " & criteria
            Dim dtParentChild As DataTable = sql.Read(sqlTxt, False)

            ' Create a list from all DPSGUIDs and Artikelnummern
            Dim lstArtikelnummern As New Dictionary(Of String, String)
            ' The map is built from every metadata row before export, because a child in any item
            ' may refer to any other item's DPSGUID.
            For Each r As DataRow In dtMetaData.Rows
                ' Dictionary.Add throws on a duplicate DPSGUID, and that exception aborts the
                ' whole export through the Catch below.
                lstArtikelnummern.Add(r("DPSGUID").ToString(), r("Artikelnummer").ToString())
            Next

            If dtMetaData.Rows.Count > 0 Then
                ' Create shared Item-Parent-Node to append all Item-Nodes to
                Dim itemsNode As XmlElement = CreateXmlDocWithItems(documentIdValue)

                ' Create XmlNode for every Row with data from metadata and parentchild-table
                ' and add it to the Item-Parent-Node
                For Each rowMetaData As DataRow In dtMetaData.Rows
                    ' Every row appends to the same Items element, so Item order follows the row
                    ' order returned by the query.
                    ExportXml(rowMetaData, dtParentChild, lstArtikelnummern, itemsNode)
                Next

                ' Save the created documment
                itemsNode.OwnerDocument.Save(xmlFileValue)
            End If


        Catch ex As Exception
            ' Any failure while reading, building or saving reaches the caller as an
            ' ApplicationException that carries only the original message.
            Throw New ApplicationException(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The document is built here and only its Items element is returned; callers reach the
    ''' document through OwnerDocument.
    ''' </summary>
    Private Function CreateXmlDocWithItems(ByVal docId As String) As XmlElement
        Dim xDoc As New XmlDocument
        Dim xDecleration As XmlDeclaration = xDoc.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
        Dim xMiCLAS As XmlElement = xDoc.CreateElement("MiCLASFilialanbindung")
        xMiCLAS.SetAttribute("Documentid", docId)
        xMiCLAS.SetAttribute("Documenttyp", "1")
        ' No root element exists yet, so DocumentElement is Nothing and InsertBefore appends the
        ' declaration. This makes it the first node, ahead of the root appended next.
        xDoc.InsertBefore(xDecleration, xDoc.DocumentElement)
        xDoc.AppendChild(xMiCLAS)
        Dim xItems As XmlElement = xDoc.CreateElement("Items")
        xMiCLAS.AppendChild(xItems)
        Return xItems
    End Function


    ''' <summary>
    ''' Builds one Item element for a metadata row. Plain columns become Item attributes, and the
    ''' Partlist gets one position per parent-child row whose DPSGUIDParent matches this row's
    ''' DPSGUID, then one per S_&lt;part&gt;_* column group whose StkUnterArtikelnummer is filled.
    ''' </summary>
    Private Sub ExportXml(ByVal row As DataRow, ByVal dtParentChild As DataTable, ByVal lstArtinelnummern As Dictionary(Of String, String), ByVal itemsNode As XmlElement)
        ' Create Item-Node and add it to the shared Items-Parent-Node
        Dim xItem As XmlElement = itemsNode.OwnerDocument.CreateElement("Item")
        itemsNode.AppendChild(xItem)

        ' Identifier columns are never written as Item attributes; the match ignores case.
        Dim ignoredColumns As List(Of String) = {"GUID", "DPSGUID"}.ToList()
        Dim stkPartItemPattern As String = "S_{0}_{1}"


        ' Add the Solrotia-Attributes to the Item-Node
        Dim regularColNames As List(Of String) = (From col As DataColumn In row.Table.Columns.Cast(Of Object)() Where Not ignoredColumns.Contains(col.ColumnName, StringComparer.InvariantCultureIgnoreCase)).Select(Function(col As DataColumn) col.ColumnName).ToList()
        ' Only plain columns become Item attributes. For example, Bezeichnung is kept, while
        ' StkMenge (Stk prefix) and S_Part1_StkMenge (matches S_*_*) are left for the Partlist.
        ' DBNull values are skipped, so the attribute is absent rather than empty.
        For Each colName As String In regularColNames.Where(Function(name As String) Not name.StartsWith("Stk", StringComparison.InvariantCultureIgnoreCase) AndAlso Not name Like String.Format(stkPartItemPattern, "*", "*"))
            If Not IsDBNull(row(colName)) Then
                xItem.SetAttribute(colName, row(colName).ToString())
            End If
        Next

        ' Create Partlist-Node and add it to the Item-Node
        Dim xPartList As XmlElement = itemsNode.OwnerDocument.CreateElement("Partlist")

        Dim stkColNames As List(Of String) = regularColNames.Where(Function(name As String) name.StartsWith("Stk", StringComparison.InvariantCultureIgnoreCase) AndAlso Not name Like stkPartItemPattern).ToList()
        ' Stk columns of the parent-child table are copied onto each parent-child position.
        Dim stkParentColNames As List(Of String) = (From col As DataColumn In dtParentChild.Columns.Cast(Of Object)() Where col.ColumnName.StartsWith("Stk", StringComparison.InvariantCultureIgnoreCase)).Select(Function(col As DataColumn) col.ColumnName).ToList()

        ' Create a DataView from all ParentChild-Rows where row["DPSGUID"] equals the Parent-DPSGUID
        Dim dt As New DataView(dtParentChild, "DPSGUIDParent='" & row("DPSGUID").ToString() & "'", "", DataViewRowState.CurrentRows)

        ' The counter runs across both loops below, so numbering continues. For example, two
        ' parent-child rows get 1 and 2, and the first filled part group then gets 3.
        Dim iPositionsnummer As Integer = 0

        ' For every row in the DataView create a seperate PartlistPos-Node and add it to the Parent-Partlist-Node
        For Each rowParentChild As DataRowView In dt
            Dim xPartListPos As XmlElement = itemsNode.OwnerDocument.CreateElement("PartlistPos")
            xPartList.AppendChild(xPartListPos)

            ' The item's own Stk columns come from the metadata row, so each parent-child position
            ' repeats the same values.
            For Each partColName As String In stkColNames
                If Not IsDBNull(row(partColName)) Then
                    xPartListPos.SetAttribute(partColName, row(partColName).ToString())
                End If
            Next

            ' These are set after the metadata Stk columns, so a column with the same name in the
            ' parent-child table overwrites the metadata value.
            For Each partParentColName As String In stkParentColNames
                If Not IsDBNull(rowParentChild(partParentColName)) Then
                    xPartListPos.SetAttribute(partParentColName, rowParentChild(partParentColName).ToString())
                End If
            Next

            ' Bei den Atributes Stk + Positionsnummer setzen
            iPositionsnummer = iPositionsnummer + 1
            ' Set after the copied columns, so this overrides any StkPositionsnummer column that
            ' may have been copied.
            xPartListPos.SetAttribute("StkPositionsnummer", iPositionsnummer.ToString())
            ' The child's Artikelnummer comes from the map built in Run. A child DPSGUID that is
            ' not among the exported metadata rows throws KeyNotFoundException and fails the
            ' export.
            xPartListPos.SetAttribute("StkUnterArtikelnummer", lstArtinelnummern(rowParentChild("DPSGUIDChild").ToString()))
        Next

        ' Add Part-Nodes from new Stk_Part1 - Stk_Part4 Columns generated by 
        '[createList_QueryEpdmPartlist] with StkUnterArtikelnummer not empty
        For Each colPart As String In (From partColName As String In regularColNames.Where(Function(name As String) name Like String.Format(stkPartItemPattern, "*", "*")) Select Split(partColName, "_")(1) Distinct).ToList()
            ' The column S_<part>_StkUnterArtikelnummer must exist for each part group found. A
            ' DBNull value turns into an empty string here, so such a group adds no position.
            If Not String.IsNullOrEmpty(row(String.Format(stkPartItemPattern, colPart, "StkUnterArtikelnummer")).ToString()) Then
                Dim xPartListPos As XmlElement = itemsNode.OwnerDocument.CreateElement("PartlistPos")
                xPartList.AppendChild(xPartListPos)

                ' With colPart Part1 this gives the pattern S_Part1_*, which matches all of that
                ' group's columns.
                Dim stkPrefix = String.Format(stkPartItemPattern, colPart, "*")
                For Each colName As String In regularColNames.Where(Function(name As String) name Like stkPrefix)
                    If Not IsDBNull(row(colName)) Then
                        ' Drops the prefix by cutting at the pattern length minus the trailing *.
                        ' For example, S_Part1_* has length 9, so S_Part1_StkMenge yields StkMenge
                        ' from index 8.
                        Dim attrName = colName.Substring(stkPrefix.Length - 1)
                        xPartListPos.SetAttribute(attrName, row(colName).ToString())
                    End If
                Next

                ' Bei den Atributes Stk + Positionsnummer setzen
                iPositionsnummer = iPositionsnummer + 1
                ' Part positions get no StkUnterArtikelnummer lookup; any value comes from the
                ' copied S_<part>_StkUnterArtikelnummer column.
                xPartListPos.SetAttribute("StkPositionsnummer", iPositionsnummer.ToString())
            End If
        Next

        ' Append the Partlist-Node only if it has children
        If xPartList.HasChildNodes() = True Then
            ' An item with neither parent-child rows nor filled part groups gets no Partlist
            ' element at all.
            xItem.AppendChild(xPartList)
        End If
    End Sub

End Class
