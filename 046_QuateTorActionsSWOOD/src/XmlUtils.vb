' Copies an XML file into the MetaData and ParentChild tables and rebuilds such a file from them.
' Import walks the elements depth first, storing one MetaData row per element whose path has an
' alias set and one ParentChild row linking that row's GUID to its parent's GUID. Export reads a
' task's rows, takes as root the one parent never listed as a child, and recreates the elements
' top down along the links. Alias sets, keyed by element paths such as a/b/c, map three
' placeholders and XML attribute names to columns; both directions match a path by dropping
' leading segments until a key exists.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Xml
Imports DPS.FrameWork.SQL
Imports QuateTor.Interfaces

Public Class XmlUtils

    ''' <summary>
    ''' Placeholder alias names standing for the element name, its position among its parent's child
    ''' nodes and its direct text; they are compared in lower case.
    ''' </summary>
    Private Const CNodeName As String = "{NodeName}"
    Private Const CNodePosition As String = "{NodePosition}"
    Private Const CNodeInnerText As String = "{NodeInnerText}"

    ''' <summary>
    ''' Column that holds the element name; Export requires every alias set to map {NodeName} to it
    ''' and reads node names back from it.
    ''' </summary>
    Private Const CNodeNameAttribute As String = "Attribute01"

    ''' <summary>
    ''' Resolves the alias sets, reads the empty table schemas, parses the file and traverses from
    ''' the root element. Both tables are written only at the end, so nothing is written if parsing
    ''' or traversal throws.
    ''' </summary>
    Public Shared Sub Import(datasource As Dictionary(Of String, Object),
                             dpsTaskId As String,
                             context As IRunContext,
                             xmlFile As String,
                             Optional aliasSets As Dictionary(Of String, AliasSetsUtil.AliasSet) = Nothing)

        If datasource Is Nothing OrElse Not SqlUtil.CheckDatasource(datasource) Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, "datasorce"))
        End If
        Dim sql As New SqlUtil(datasource)
        If aliasSets Is Nothing Then
            ' Keys ignore case, so a path such as Order/Item matches an alias set named
            ' order/item; any set that cannot be read aborts the import.
            aliasSets = New Dictionary(Of String, AliasSetsUtil.AliasSet)(StringComparer.OrdinalIgnoreCase)
            For Each aliasSetName As String In AliasSetsUtil.GetAllAliasSetNames(context)
                Dim aliasSet As AliasSetsUtil.AliasSet = Nothing
                Dim r As AliasSetsUtil.Result = AliasSetsUtil.GetAliasSet(context, True, aliasSetName, aliasSet)
                If Not r = AliasSetsUtil.Result.Ok Then
                    Throw New ApplicationException(String.Format(My.Resources.Language.XmlUtils_Msg_ErrorReadingAliasSet, r.ToString))
                End If
                aliasSets.Add(aliasSetName, aliasSet)
            Next
        End If


        ' The always-false condition returns no rows, only the columns, so new rows get the table
        ' layout without loading existing data.
        Dim dtMetaData As DataTable = sql.Read("SELECT * FROM MetaData WHERE 1=0", False)
        Dim dtParentChild As DataTable = sql.Read("SELECT * FROM ParentChild WHERE 1=0", False)
        Dim xmlDoc As New XmlDocument
        xmlDoc.Load(xmlFile)

        ' A document has one element at top level; the loop skips the declaration, comments and
        ' other nodes before it. The root gets position 1 and an empty parent GUID.
        For Each xmlNode As XmlNode In xmlDoc.ChildNodes
            Select Case xmlNode.NodeType
                Case XmlNodeType.Element
                    TraverseXml(xmlNode, dtMetaData, dtParentChild, dpsTaskId, "", aliasSets, 1)
                    Exit For
            End Select
        Next

        ' Rows are written only after the whole tree is traversed, each table with its task and
        ' GUID columns passed as the column list.
        sql.Write(dtMetaData, "MetaData", New String() {CDpsTaskId, CDpsGuid}.ToList)
        sql.Write(dtParentChild, "ParentChild", New String() {CDpsTaskId, CDpsGuidParent, CDpsGuidChild}.ToList)

    End Sub

    ''' <summary>
    ''' Stores an element and recurses into its children only when an alias set matches its path. An
    ''' element without one is skipped with its whole subtree, even if deeper paths have sets.
    ''' Non-element children return at once but still count for positions.
    ''' </summary>
    Private Shared Sub TraverseXml(xmlNode As XmlNode,
                                   dtMetaData As DataTable,
                                   dtParentChild As DataTable,
                                   dpsTaskId As String,
                                   dpsGuidParent As String,
                                   aliasSets As Dictionary(Of String, AliasSetsUtil.AliasSet),
                                   position As Integer)

        Dim xmlElement As XmlElement = TryCast(xmlNode, XmlElement)
        If xmlElement IsNot Nothing Then
            Dim aliasSet As AliasSetsUtil.AliasSet = FindAliasSet(aliasSets, xmlNode)
            If aliasSet IsNot Nothing Then

                ' A fresh GUID is made for each stored element; it becomes the parent GUID passed
                ' to the children below.
                Dim dpsGuid As String = Guid.NewGuid.ToString
                CreateMetaDataRow(xmlElement, dtMetaData, dpsTaskId, dpsGuid, aliasSet, position)
                If Not String.IsNullOrEmpty(dpsGuidParent) Then
                    Dim row As DataRow = dtParentChild.NewRow
                    row(CDpsTaskId) = dpsTaskId
                    row(CDpsGuidParent) = dpsGuidParent
                    row(CDpsGuidChild) = dpsGuid
                    dtParentChild.Rows.Add(row)
                End If

                If xmlNode.HasChildNodes Then
                    ' Every child node counts, including text and comments, so in <a>text<b/></a>
                    ' element b gets position 2.
                    Dim subPos As Integer = 0
                    For Each subXmlNode As XmlNode In xmlNode.ChildNodes
                        subPos += 1
                        TraverseXml(subXmlNode, dtMetaData, dtParentChild, dpsTaskId, dpsGuid, aliasSets, subPos)
                    Next
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Adds one row keyed by task id and GUID, then fills the column that each alias name maps to.
    ''' The row is added first; the later assignments still land in it, since the table holds that
    ''' same DataRow.
    ''' </summary>
    Private Shared Sub CreateMetaDataRow(xmlElement As XmlElement,
                                         dtMetaData As DataTable,
                                         dpsTaksId As String,
                                         dpsGuid As String,
                                         aliasSet As AliasSetsUtil.AliasSet,
                                         position As Integer)

        Dim row As DataRow = dtMetaData.NewRow
        row(CDpsTaskId) = dpsTaksId
        row(CDpsGuid) = dpsGuid
        dtMetaData.Rows.Add(row)

        For Each aliasName As String In aliasSet.Names
            Select Case aliasName.ToLower
                Case CNodeName.ToLower
                    row(aliasSet.Attribute(aliasName)) = xmlElement.Name

                Case CNodePosition.ToLower
                    ' The position is written as six digits with leading zeros, so 7 becomes
                    ' 000007; 1234567 keeps all seven digits.
                    row(aliasSet.Attribute(aliasName)) = position.ToString("000000")

                Case CNodeInnerText.ToLower
                    ' Only the direct text of the element is joined, not the text of its descendants.
                    row(aliasSet.Attribute(aliasName)) = String.Concat(xmlElement.ChildNodes.Cast(Of XmlNode)().Where(Function(n) n.NodeType = XmlNodeType.Text OrElse n.NodeType = XmlNodeType.CDATA OrElse n.NodeType = XmlNodeType.SignificantWhitespace).Select(Function(n) n.Value))

                Case Else
                    ' Any other alias name is read as an XML attribute name, matched ignoring
                    ' case; if the element lacks it, the column keeps its default.
                    Dim sXmlAttribute As XmlAttribute = xmlElement.Attributes.Cast(Of XmlAttribute)().Where(Function(a) a.Name.Equals(aliasName, StringComparison.OrdinalIgnoreCase)).FirstOrDefault()
                    If sXmlAttribute IsNot Nothing Then
                        row(aliasSet.Attribute(aliasName)) = sXmlAttribute.Value
                    End If

            End Select
        Next


    End Sub

    ''' <summary>
    ''' Builds the element path from the top element down, e.g. order/items/item. It returns the set
    ''' for the longest trailing part that has one, trying order/items/item, then items/item, then
    ''' item, and returns Nothing if none matches.
    ''' </summary>
    Private Shared Function FindAliasSet(aliasSets As Dictionary(Of String, AliasSetsUtil.AliasSet), xmlNode As XmlNode) As AliasSetsUtil.AliasSet

        Dim namelist As String = ""
        Dim xmlParentNode As XmlNode = xmlNode
        ' Stops at the document node, whose type is not Element, so the path starts at the root
        ' element.
        While Not xmlParentNode Is Nothing AndAlso xmlParentNode.NodeType = XmlNodeType.Element
            If Not String.IsNullOrEmpty(namelist) Then namelist = "/" & namelist
            namelist = xmlParentNode.Name & namelist
            xmlParentNode = xmlParentNode.ParentNode
        End While

        While Not String.IsNullOrEmpty(namelist)
            If aliasSets.ContainsKey(namelist) Then
                Return aliasSets(namelist)
            Else
                If namelist.Contains("/") Then
                    namelist = namelist.Substring(namelist.IndexOf("/") + 1)
                Else
                    namelist = ""
                End If
            End If
        End While

        Return Nothing
    End Function

    ''' <summary>
    ''' Rebuilds the XML for one task id: checks the datasource and alias sets, loads the task's
    ''' rows, finds the root, builds the tree and writes it with the given version and encoding.
    ''' </summary>
    Public Shared Sub Export(datasource As Dictionary(Of String, Object),
                         dpsTaskId As String,
                         context As IRunContext,
                         xmlFile As String,
                         version As String,
                         encoding As System.Text.Encoding,
                         Optional aliasSets As Dictionary(Of String, AliasSetsUtil.AliasSet) = Nothing)

        If datasource Is Nothing OrElse Not SqlUtil.CheckDatasource(datasource) Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, "datasorce"))
        End If
        Dim sql As New SqlUtil(datasource)

        '** Check alias sets **
        If aliasSets Is Nothing Then
            aliasSets = New Dictionary(Of String, AliasSetsUtil.AliasSet)(StringComparer.OrdinalIgnoreCase)
            For Each aliasSetName As String In AliasSetsUtil.GetAllAliasSetNames(context)
                Dim aliasSet As AliasSetsUtil.AliasSet = Nothing
                Dim r As AliasSetsUtil.Result = AliasSetsUtil.GetAliasSet(context, True, aliasSetName, aliasSet)
                If Not r = AliasSetsUtil.Result.Ok Then
                    Throw New ApplicationException(String.Format(My.Resources.Language.XmlUtils_Msg_ErrorReadingAliasSet, r.ToString))
                End If
                aliasSets.Add(aliasSetName, aliasSet)
            Next
        End If
        For Each aliasSetName As String In aliasSets.Keys
            Dim aliasSet As AliasSetsUtil.AliasSet = aliasSets(aliasSetName)
            ' Node names are read back from Attribute01, so every set must map {NodeName} there; a
            ' single set that does not stops the export.
            If Not aliasSet.Contains(CNodeName) OrElse Not aliasSet.Attribute(CNodeName).Equals(CNodeNameAttribute, StringComparison.OrdinalIgnoreCase) Then
                Throw New ApplicationException(String.Format(My.Resources.Language.XmlUtils_Msg_NodeNameNotExistsOrNotAttribute01, CNodeName))
            End If
        Next

        '** Check data **
        Dim sqlTaskId As String = If(dpsTaskId, "").Replace("'", "''")
        ' The task id, with quotes doubled and null read as empty, is embedded as a string
        ' literal, so both tables are filtered to this task.
        Dim dtMetaData As DataTable = sql.Read($"SELECT * FROM MetaData WHERE {CDpsTaskId}='{sqlTaskId}'", False)
        Dim dtParentChild As DataTable = sql.Read($"SELECT * FROM ParentChild WHERE {CDpsTaskId}='{sqlTaskId}'", False)

        If (dtMetaData.Rows.Count = 0) Then
            Throw New ApplicationException(String.Format(My.Resources.Language.XmlUtils_Msg_NoMetaDataRowForGuid, dpsTaskId))
        End If

        Dim dvMetaData As DataView = New DataView(dtMetaData)
        Dim dvParentChild As DataView = New DataView(dtParentChild)

        Dim dpsGuids As New List(Of String)
        ' Without links, the first metadata row is taken as the root, and it will get no child
        ' elements.
        If dtParentChild.Rows.Count = 0 Then
            dpsGuids.Add(CStr(dtMetaData.Rows(0)(CDpsGuid)))
        Else
            ' The root is a parent GUID never seen as a child. Links A to B and B to C give only
            ' A. A cycle gives none and two separate trees give two, and both of those cases are
            ' errors.
            For Each o In (From r As DataRow In dtParentChild.Rows
                           Where Not (From r2 As DataRow In dtParentChild.Rows Select r2(CDpsGuidChild)).Contains(r(CDpsGuidParent))
                           Select r(CDpsGuidParent)).Distinct.ToList
                If o IsNot Nothing Then dpsGuids.Add(CStr(o))
            Next

            Select Case dpsGuids.Count
                Case 0
                    Throw New ApplicationException(String.Format(My.Resources.Language.XmlUtils_Msg_NoMainRowFoundForGuid, dpsTaskId))
                Case Is > 1
                    Throw New ApplicationException(String.Format(My.Resources.Language.XmlUtils_Msg_MoreThanOneMainRowFoundForGuid, dpsTaskId))
            End Select

        End If

        '** Create xml **

        Dim xmlDoc As XmlDocument = New XmlDocument

        Dim declarationStandaloneNode As XmlDeclaration = xmlDoc.CreateXmlDeclaration(version, "utf-8", Nothing)
        xmlDoc.AppendChild(declarationStandaloneNode)

        dvMetaData.RowFilter = $"{CDpsGuid}='{dpsGuids.First}'"
        Dim row As DataRow = dvMetaData.Item(0).Row

        ' The element name comes from Attribute01; an empty value stops the export with the root's
        ' GUID in the message.
        Dim nodeName As String = row.Item(CNodeNameAttribute).ToString
        If String.IsNullOrEmpty(nodeName) Then
            Throw New ApplicationException(String.Format(My.Resources.Language.XmlUtils_Msg_Attribute01IsEmpty, dpsGuids.First))
        End If

        ' The root's set is found by the bare node name. If it maps xmlns, that column's value
        ' becomes the namespace of the root and of every element created under it.
        Dim rootAliasSet As AliasSetsUtil.AliasSet = FindAliasSet(aliasSets, nodeName)
        Dim xmlns As String = ""
        If rootAliasSet IsNot Nothing AndAlso rootAliasSet.Contains("xmlns") Then
            xmlns = row.Item(rootAliasSet.Attribute("xmlns")).ToString()
        End If
        Dim xmlRoot As XmlElement = xmlDoc.CreateElement(nodeName, xmlns)
        xmlDoc.AppendChild(xmlRoot)

        TraverseParentChild(xmlDoc, xmlRoot, xmlns, dvMetaData, dvParentChild, row, aliasSets, nodeName)

        Dim settings As XmlWriterSettings = New XmlWriterSettings
        settings.Indent = True
        settings.IndentChars = vbTab
        settings.OmitXmlDeclaration = False
        settings.Encoding = encoding

        Using writer As XmlWriter = XmlWriter.Create(xmlFile, settings)
            xmlDoc.Save(writer)
        End Using

    End Sub

    ''' <summary>
    ''' Uses the same trailing-part search as the node overload, but on a path string built during
    ''' export: a/b/c, then b/c, then c.
    ''' </summary>
    Private Shared Function FindAliasSet(aliasSets As Dictionary(Of String, AliasSetsUtil.AliasSet), name As String) As AliasSetsUtil.AliasSet
        While Not String.IsNullOrEmpty(name)

            If aliasSets.ContainsKey(name) Then
                Return aliasSets(name)
            Else
                If name.Contains("/") Then
                    name = name.Substring(name.IndexOf("/") + 1)
                Else
                    name = ""
                End If
            End If
        End While

        Return Nothing
    End Function

    ''' <summary>
    ''' Fills the node from its row, then creates one child element per linked metadata row and
    ''' recurses. Both DataViews are shared by every level and their RowFilter is reset here. The
    ''' children are therefore copied into a list before any recursive call changes the filters.
    ''' </summary>
    Private Shared Sub TraverseParentChild(xmlDoc As XmlDocument,
                                           xmlNode As XmlNode,
                                           xmlns As String,
                                           dvMetaData As DataView,
                                           dvParentChild As DataView,
                                           row As DataRow,
                                           aliasSets As Dictionary(Of String, AliasSetsUtil.AliasSet),
                                           aliasname As String)

        Dim aliasSet As AliasSetsUtil.AliasSet = FindAliasSet(aliasSets, aliasname)
        If aliasSet IsNot Nothing Then
            FillNode(xmlNode, row, aliasSet)
        End If

        dvParentChild.RowFilter = $"{CDpsGuidParent}='{row(CDpsGuid)}'"
        If dvParentChild.Count > 0 Then
            Dim rows As New List(Of DataRow)
            For Each dpsGuidChild As String In (From rv As DataRowView In dvParentChild Select childGuid = rv.Row(CDpsGuidChild).ToString)
                dvMetaData.RowFilter = $"{CDpsGuid}='{dpsGuidChild}'"
                ' Links whose child GUID has no metadata row are dropped.
                If dvMetaData.Count > 0 Then rows.Add(dvMetaData.Item(0).Row)
            Next

            ' Children are ordered by the column that this node's set maps {NodePosition} to, so
            ' the parent's set decides; without that mapping they keep link order.
            If aliasSet IsNot Nothing AndAlso aliasSet.Contains(CNodePosition) Then
                Dim attributeName As String = aliasSet.Attribute(CNodePosition)
                ' Val reads the leading number, so 000012 sorts as 12 and an empty value as 0;
                ' equal values keep their link order.
                rows = (From r As DataRow In rows Order By Val(r(attributeName).ToString)).ToList()
            End If

            For Each child As DataRow In rows
                Dim nodeName As String = child(CNodeNameAttribute).ToString
                If String.IsNullOrEmpty(nodeName) Then
                    Throw New ApplicationException(String.Format(My.Resources.Language.XmlUtils_Msg_Attribute01IsEmpty, child(CDpsGuid).ToString))
                End If
                ' The child path extends the parent's path, e.g. order plus item gives order/item,
                ' and it decides whether the child is written.
                Dim childAliasName As String = $"{aliasname}/{nodeName}"

                ' A child whose path has no alias set is left out together with its whole subtree.
                If Not FindAliasSet(aliasSets, childAliasName) Is Nothing Then
                    ' Every element is created in the root's namespace, so children do not get an
                    ' empty xmlns.
                    Dim xmlSubNode As XmlElement = xmlDoc.CreateElement(nodeName, xmlns)
                    xmlNode.AppendChild(xmlSubNode)
                    TraverseParentChild(xmlDoc, xmlSubNode, xmlns, dvMetaData, dvParentChild, child, aliasSets, childAliasName)
                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' Writes a row back into an element. The name and position placeholders are skipped, since the
    ''' name is already used and the position only orders siblings. Inner text is set from its
    ''' column, and xmlns is left out because the namespace was set at creation. Any other alias
    ''' becomes an attribute unless its value is DBNull.
    ''' </summary>
    Private Shared Sub FillNode(xmlNode As XmlNode, row As DataRow, aliasSet As AliasSetsUtil.AliasSet)

        Dim xmlElement As XmlElement = TryCast(xmlNode, XmlElement)
        If xmlElement IsNot Nothing Then
            For Each aliasName As String In aliasSet.Names
                Select Case aliasName.ToLower
                    Case CNodeName.ToLower, CNodePosition.ToLower
                    Case CNodeInnerText.ToLower
                        ' Setting InnerText replaces all child nodes; this runs before the
                        ' children are appended, so they are not lost. A DBNull value gives empty
                        ' text.
                        xmlNode.InnerText = row(aliasSet.Attribute(aliasName)).ToString
                    Case Else
                        ' Only the exact lower-case alias xmlns is skipped here, as this
                        ' comparison is case-sensitive.
                        If Not aliasName.Equals("xmlns") Then
                            Dim value As Object = row(aliasSet.Attribute(aliasName))
                            If Not IsDBNull(value) Then
                                xmlElement.SetAttribute(aliasName, value.ToString)
                            End If
                        End If
                End Select
            Next
        End If

    End Sub

End Class
