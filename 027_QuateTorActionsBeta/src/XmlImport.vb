' Imports an XML file into two database tables: one MetaData row per structural element, and
' ParentChild rows linking each non-top element to its parent. Run checks the datasource variable
' and resolves the file path, task id and a CRLF-separated alias list. It then reads empty copies
' of both tables only to get their columns. TraverseXml walks each top-level node except the
' declaration, and the collected rows are inserted at the end. In the walk, an alias's list
' position selects an AttributeNN column, filled from the node name, a running position, a
' relative XPath, text-only child elements or the node's attributes.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Xml
Imports QuateTor.Interfaces

<Action("{D2C539B2-3BEC-46F2-B814-1BC77EAF0280}",
        Name:="XmlImport",
        Title:="XmlImport_Title",
        Description:="XmlImport_Description",
        Category:="Beta\Import Export",
        Position:=1,
        AllowSubAction:=False,
        UseTimeout:=True)>
Public Class XmlImport
    Implements IAction

    '<XmlFile></XmlFile>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Global_Category_Input)>
    <DisplayName("XML Datei")>
    <Description("XML Datei")>
    <PropertyOrder(1), Required, Variable(False)>
    Public Property XmlFile As String = ""

    '<DpsTaskId></DpsTaskId>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Global_Category_Input)>
    <DisplayName("Global_DPSTaksID_DisplayName")>
    <Description("Global_DPSTaksID_Description")>
    <PropertyOrder(2), Required, Variable(False)>
    Public Property DpsTaskId As String = ""


    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Global_Category_Input)>
    <DisplayName("XmlImport_MetaDataAlias_DisplayName")>
    <Description("XmlImport_MetaDataAlias_Description")>
    <Editor(GetType(MultilineStringEditor), GetType(UITypeEditor))>
    <PropertyOrder(2), Variable(False)>
    Public Property MetaDataAlias As String = "{NodeName}" & vbCrLf & "{NodePosition}"

    '<Datasource></Datasource>
    <CategoryOrder("Global_Category_Datasource", CategoryOrderAttribute.CategoryPosition.Global_Category_Datasource)>
    <DisplayName("Global_Datasource_DisplayName")>
    <Description("Global_Datasource_Description")>
    <DefaultValue("Global_Datasource_DefaultValue")>
    <PropertyOrder(1), Variable(True), Required>
    Public Property Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue

    ''' <summary>
    ''' Datasource validation comes first, so a bad variable fails before the file is read. Both
    ''' inserts come after the walk, so a load or traversal error inserts nothing.
    ''' </summary>
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Dim datasourceInfo As Dictionary(Of String, Object) = Nothing
        If String.IsNullOrEmpty(Me.Datasource) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariableForDatasource)
        Else
            Try
                datasourceInfo = context.Variable.Get(Me.Datasource)
                If datasourceInfo Is Nothing OrElse Not SqlUtil.CheckDatasource(datasourceInfo) Then
                    Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Me.Datasource))
                End If
            Catch ex As Exception
                ' Every failure in the lookup, including the exception thrown just above, becomes
                ' the same message naming the variable.
                Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Me.Datasource))
            End Try
        End If

        ' Variables in XmlFile are substituted before PathCompletion builds the path that Load
        ' reads.
        Dim xmlFilePath As String = context.PathCompletion(context.Variable.Resolve(XmlFile))
        Dim sqlUtilTarget As New SqlUtil(datasourceInfo)
        Dim resolvedTaskId = context.Variable.Resolve(Me.DpsTaskId)

        'MetaDataAlias Auflisten... 'Default "Attribut01" = "{NodeName}" & Vbnewline & "{NodePosition}"
        Dim lstMetaDataAlias As New List(Of String) 'Liste der Aliases (Analog zu Xml Start Action)
        Dim aliasList As String = context.Variable.Resolve(MetaDataAlias)
        If Not String.IsNullOrEmpty(aliasList) Then
            ' Only CRLF separates aliases. The default yields "{NodeName}", "{NodePosition}", so
            ' names go to Attribute01 and positions to Attribute02. Blank lines are removed, which
            ' shifts later aliases: "A", "", "B" maps B to Attribute02.
            lstMetaDataAlias.AddRange(Split(aliasList, vbCrLf))
            lstMetaDataAlias.RemoveAll(Function(s As String) String.IsNullOrEmpty(s))
        End If

        Dim sqlUtilDatabase As New SqlUtil(datasourceInfo)
        ' WHERE 1=0 returns no rows but the full column set, so NewRow creates rows in the target
        ' schema. An alias position without a matching AttributeNN column makes the assignment
        ' throw.
        Dim dtMetaData As DataTable = sqlUtilDatabase.Read("SELECT * FROM MetaData WHERE 1=0", False) 'Kopie wird nur als Schema gebraucht!
        Dim dtParentChild As DataTable = sqlUtilDatabase.Read("SELECT * FROM ParentChild WHERE 1=0", False) 'Kopie wird nur als Schema gebraucht!

        Dim xmlDoc = New XmlDocument
        ' With no resolver, external DTDs and entities referenced by the file are not fetched
        ' during Load.
        xmlDoc.XmlResolver = Nothing
        xmlDoc.Load(xmlFilePath)
        '<ActionStart>
        '<ActionEnd>
        For Each xmlRootNode As XmlNode In xmlDoc.ChildNodes
            If xmlRootNode.NodeType <> XmlNodeType.XmlDeclaration Then ' <?xml version="1.0" encoding="utf-8" ?>  - Überspringen des Versions Headers!
                ' The literal 0 goes to a ByRef parameter, so each top-level node counts from
                ' zero. Comments at this level reach the walk but add no row.
                TraverseXml(xmlRootNode, dtMetaData, dtParentChild, "", resolvedTaskId, lstMetaDataAlias, 0)
            End If
        Next

        ' MetaData is inserted before ParentChild; both hold only rows added by the walk.
        sqlUtilTarget.Insert(dtMetaData)
        sqlUtilTarget.Insert(dtParentChild)
        dtMetaData.Dispose()
        dtParentChild.Dispose()
    End Sub

    ''' <summary>Recursive Funktion zum Auslesen einzelnen Knoten in der Xml Datei, analog zur Methode TraverseChildren in WPF.ActionCreateCutListFromModell</summary>
    Private Sub TraverseXml(node As XmlNode, dtMetaData As DataTable, dtParentChild As DataTable, dpsGuidParent As String, taskId As String, lstMetaDataAlias As List(Of String), ByRef position As Integer)
        '<MetaData>
        Dim rowMetaData As DataRow = dtMetaData.NewRow()
        ' One row per call under a fresh DPSGUID. It is added only when the node has children or
        ' attributes, and its DPSGUID becomes the parent for recursive calls.
        Dim rowParentChild As DataRow = Nothing
        rowMetaData.Item("GUID") = taskId
        rowMetaData.Item("DPSGUID") = Guid.NewGuid.ToString()

        '<Node>...<Node>
        If lstMetaDataAlias.Contains("Node", StringComparer.OrdinalIgnoreCase) Then
            Dim indexPropertyAlias As Integer = lstMetaDataAlias.FindIndex(Function(s As String) String.Equals(s, "Node", StringComparison.OrdinalIgnoreCase))
            rowMetaData.Item($"Attribute{(indexPropertyAlias + 1).ToString("00")}") = node.Name
        End If

        '<NodeName></NodeName>
        If lstMetaDataAlias.Contains("{NodeName}", StringComparer.OrdinalIgnoreCase) Then
            Dim indexPropertyAlias As Integer = lstMetaDataAlias.FindIndex(Function(s As String) String.Equals(s, "{NodeName}", StringComparison.OrdinalIgnoreCase))
            ' "Node" and "{NodeName}" both store node.Name, so listing both fills two columns
            ' alike.
            rowMetaData.Item($"Attribute{(indexPropertyAlias + 1).ToString("00")}") = node.Name
        End If

        '<NodePosition></NodePosition>
        If lstMetaDataAlias.Contains("{NodePosition}", StringComparer.OrdinalIgnoreCase) Then
            Dim indexPropertyAlias As Integer = lstMetaDataAlias.FindIndex(Function(s As String) String.Equals(s, "{NodePosition}", StringComparison.OrdinalIgnoreCase))
            ' The counter rises before it is stored and is shared ByRef across the recursion,
            ' giving document order across depths. For <A><B x="1"/><C><D/></C></A>, A gets 1, B 2
            ' and C 3. D is never visited, having neither children nor attributes. Without this
            ' alias the counter stays untouched.
            position += 1
            rowMetaData.Item($"Attribute{(indexPropertyAlias + 1).ToString("00")}") = position.ToString()
        End If

        '<ParentChild>
        If Not String.IsNullOrEmpty(dpsGuidParent) Then
            ' An empty parent GUID marks a top-level call, which gets no ParentChild row.
            rowParentChild = dtParentChild.NewRow()
            rowParentChild.Item("GUID") = taskId
            rowParentChild.Item("DPSGUIDParent") = dpsGuidParent
            rowParentChild.Item("DPSGUIDChild") = rowMetaData.Item("DPSGUID")
        End If

        '<Property>...</Property>
        If node.HasChildNodes OrElse (node.Attributes IsNot Nothing AndAlso node.Attributes.Count > 0) Then
            '<Node>... / ...<SubNode>...</SubNode></Node> Analog zur Methode CustomMenu.WorkTreeViewAutoComplete.GetNodeDescriptor WPF.ActionCreateCutListFromModell
            For Each xPath As String In lstMetaDataAlias
                'Hinzufügen von untergeordneten Knoten aus dem Pfad (zb. "{NodeName}\{NodePosition}") Unterknoten
                If Not xPath.Equals("Node", StringComparison.OrdinalIgnoreCase) AndAlso xPath.Contains("/") Then
                    ' Aliases containing "/" are XPath relative to this node; a match stores its
                    ' InnerText, including an attribute selected with "@".
                    Dim childNode As XmlNode = node.SelectSingleNode(xPath)
                    If childNode IsNot Nothing Then
                        ' IndexOf needs the exact string, so a duplicated alias writes to its
                        ' first occurrence's column.
                        rowMetaData.Item($"Attribute{(lstMetaDataAlias.IndexOf(xPath) + 1).ToString("00")}") = childNode.InnerText
                    Else
                        'Xpath zb. Article / 01_ProductInformation / Manufacturer / @Name  -> Name Attribute außerhalb...
                        Dim parentNodePath As String = xPath.Substring(0, xPath.LastIndexOf("/"))  'Article / 01_ProductInformation / Manufacturer
                        ' When the path selects nothing, the last segment is retried as an
                        ' attribute of the node before it. For example,
                        ' "Article/Manufacturer/Name" with no Name element reads Manufacturer's
                        ' Name attribute. A trailing "/" gives an empty name and a leading one an
                        ' empty parent path, and both skip the lookup.
                        Dim attributeName As String = If(xPath.EndsWith("/"), "", xPath.Substring(xPath.LastIndexOf("/") + 1)) '@Name

                        If Not String.IsNullOrEmpty(parentNodePath) AndAlso Not String.IsNullOrEmpty(attributeName) Then
                            Dim parentNode As XmlNode = node.SelectSingleNode(parentNodePath)
                            If parentNode IsNot Nothing Then
                                'Anstatt parentNodePath.EndsWith("@") einfacher Name ohne Delimeter... zb. Article\MasterDataSheet\Name -> Name, StrLen=4
                                If attributeName.StartsWith("@") Then attributeName = attributeName.Substring(1)
                                ' A missing attribute collection or attribute yields Nothing;
                                ' empty values are not written, leaving the column unchanged.
                                Dim attributeValue As String = parentNode.Attributes?.GetNamedItem(attributeName)?.InnerText
                                If Not String.IsNullOrEmpty(attributeValue) Then
                                    rowMetaData.Item($"Attribute{(lstMetaDataAlias.IndexOf(xPath) + 1).ToString("00")}") = attributeValue
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            For Each childNode As XmlNode In node.ChildNodes
                '<Property>...</Property>
                If childNode.ChildNodes.Count = 1 AndAlso childNode.ChildNodes.Item(0).NodeType = XmlNodeType.Text Then

                    If lstMetaDataAlias.Contains(childNode.Name, StringComparer.OrdinalIgnoreCase) Then
                        ' Matching ignores case and uses the first matching alias. These writes
                        ' come after the XPath pass and before attributes, so on a shared column
                        ' the later source wins.
                        rowMetaData.Item($"Attribute{(lstMetaDataAlias.FindIndex(Function(s As String) String.Equals(s, childNode.Name, StringComparison.OrdinalIgnoreCase)) + 1).ToString("00")}") = childNode.InnerText
                    End If
                End If
            Next

            For Each attrib As XmlAttribute In node.Attributes
                If lstMetaDataAlias.Contains(attrib.Name, StringComparer.OrdinalIgnoreCase) Then
                    rowMetaData.Item($"Attribute{(lstMetaDataAlias.FindIndex(Function(s As String) String.Equals(s, attrib.Name, StringComparison.OrdinalIgnoreCase)) + 1).ToString("00")}") = attrib.Value
                End If
            Next

            '<MetaData>
            dtMetaData.Rows.Add(rowMetaData)
            '<ParentChild>
            If rowParentChild IsNot Nothing Then
                dtParentChild.Rows.Add(rowParentChild)
            End If


            For Each childNode As XmlNode In node.ChildNodes
                ' Text-only children were consumed above and text nodes have no attributes, so
                ' neither gets a row.
                Dim has_Property_Child_or_Attributes As Boolean = (childNode.HasChildNodes AndAlso Not (childNode.ChildNodes.Count = 1 AndAlso childNode.ChildNodes.Item(0).NodeType = XmlNodeType.Text)) OrElse (childNode.Attributes IsNot Nothing AndAlso childNode.Attributes.Count > 0)

                If (has_Property_Child_or_Attributes) Then
                    ' This row is already added, so parents precede children. Position is passed
                    ' ByRef, so later siblings continue from the count this subtree left.
                    TraverseXml(childNode, dtMetaData, dtParentChild, rowMetaData.Item("DPSGUID"), taskId, lstMetaDataAlias, position)
                End If
            Next
        End If
    End Sub
End Class
