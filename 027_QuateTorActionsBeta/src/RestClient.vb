' Sends one HTTP GET built from a base address and a relative request string, asking for JSON, and
' writes the result to the console. On success it writes the body one character per line;
' otherwise it writes the numeric status and reason phrase. The class also holds a recursive
' routine that turns an XML element tree into two kinds of rows. MetaData rows get values placed
' in AttributeNN columns by alias position, and ParentChild rows link each row's generated DPSGUID
' to its parent's.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Net.Http.Headers
Imports System.Xml
Imports QuateTor.Interfaces

<Obsolete("PreAlpha Version"), Action("{A82FA69F-58E4-4075-A7C2-4F3E975E7CD7}",
                  Name:="RestClient",
                  Title:="RestClient_Title",
                  Description:="RestClient_Description",
                  Category:="Beta\Rest Client",
                  Position:=1,
                  AllowSubAction:=False,
                  UseTimeout:=True)>
Public Class RestClient
    Implements IAction

    '<x for xml>
    '<IAction_Nested>
    '<Run>
    '<Category_Input>
    '<Url></Url>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Global_Category_Input)>
    <DisplayName("RestClient_URL_DisplayName")>
    <Description("RestClient_URL_Description")>
    <PropertyOrder(1), Required, Variable(False)>
    Public Property Url As String = ""

    '<urlParameters></urlParameters>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Global_Category_Input)>
    <DisplayName("RestClient_URL_DisplayName")>
    <Description("RestClient_URL_Description")>
    <PropertyOrder(2), Required, Variable(False)>
    Public Property urlParameters As String = ""

    '<DpsTaskId></DpsTaskId>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Global_Category_Input)>
    <DisplayName("Global_DPSTaksID_DisplayName")>
    <Description("Global_DPSTaksID_Description")>
    <PropertyOrder(3), Required, Variable(False)>
    Public Property DpsTaskId As String = ""

    '<MetaDataAlias></MetaDataAlias>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Global_Category_Input)>
    <DisplayName("Metadaten Aliasnamen")>
    <Description("Metadaten Aliasnamen")>
    <Editor(GetType(MultilineStringEditor), GetType(UITypeEditor))>
    <PropertyOrder(4), Variable(False)>
    Public Property MetaDataAlias As String = "Node"

    '<Datasource></Datasource>
    <CategoryOrder("Global_Category_Datasource", CategoryOrderAttribute.CategoryPosition.Global_Category_Datasource)>
    <DisplayName("Global_Datasource_DisplayName")>
    <Description("Global_Datasource_Description")>
    <DefaultValue("Global_Datasource_DefaultValue")>
    <PropertyOrder(1), Variable(True), Required>
    Public Property Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue

    ''' <summary>
    ''' A new HttpClient is made per call and disposed in Finally, so it is released even when the
    ''' Uri, the request or the body read throws. Url and urlParameters are used as stored, without
    ''' variable resolution. The request URI is urlParameters resolved against Url: a base ending in
    ''' "/api/" with "items" gives ".../api/items", while a base without the trailing slash has its
    ''' last segment replaced.
    ''' </summary>
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Dim _HttpClient As New System.Net.Http.HttpClient
        Try
        ' Url must be an absolute URI; an empty or relative value makes the constructor throw
        ' before any request is sent.
        _HttpClient.BaseAddress = New Uri(Url)
        _HttpClient.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue("application/json"))

        ' Result blocks until the response arrives and surfaces failures as AggregateException; an
        ' error status does not throw here but goes to the Else branch.
        Dim _Response As System.Net.Http.HttpResponseMessage = _HttpClient.GetAsync(urlParameters).Result

        If _Response.IsSuccessStatusCode Then
            Dim result As String = _Response.Content.ReadAsStringAsync().Result
            ' A body of n characters produces n console lines.
            For Each c As Char In result
                Console.WriteLine("{0}", c)
            Next
        Else
            ' The status is cast to its number, so a not-found response prints "404 (Not Found)".
            Console.WriteLine("{0} ({1})", CInt(_Response.StatusCode), _Response.ReasonPhrase)
        End If

        Finally
        ' Reached whether or not anything above threw.
        _HttpClient.Dispose()
        End Try
    End Sub


    ''' <summary>Recursive Funktion zum Auslesen einzelnen Knoten in der Xml Datei, analog zur Methode TraverseChildren in WPF.ActionCreateCutListFromModell</summary>
    Private Sub TraverseXml(node As XmlNode, dtMetaData As DataTable, dtParentChild As DataTable, dpsGuidParent As String, taskId As String, lstMetaDataAlias As List(Of String))
        '<MetaData>
        Dim rowMetaData As DataRow = dtMetaData.NewRow()
        ' Each call builds one MetaData row under a fresh DPSGUID. The row is added only when the
        ' node has children or attributes, and its DPSGUID is passed down as the parent of
        ' recursive calls.
        Dim rowParentChild As DataRow = Nothing
        rowMetaData.Item("GUID") = taskId
        rowMetaData.Item("DPSGUID") = Guid.NewGuid.ToString()

        '<Node>...<Node>
        If lstMetaDataAlias.Contains("Node", StringComparer.OrdinalIgnoreCase) Then
            Dim indexPropertyAlias As Integer = lstMetaDataAlias.FindIndex(Function(s As String) s.Equals("Node", StringComparison.OrdinalIgnoreCase))
            ' An alias's list position picks its column: index 0 writes Attribute01 and index 11
            ' writes Attribute12, so the schema needs a column for every alias position.
            rowMetaData.Item($"Attribute{(indexPropertyAlias + 1).ToString("00")}") = node.Name
        End If

        '<ParentChild>
        If Not String.IsNullOrEmpty(dpsGuidParent) Then
            ' An empty parent GUID marks the top of the walk, so that node gets no ParentChild
            ' row.
            rowParentChild = dtParentChild.NewRow()
            rowParentChild.Item("GUID") = taskId
            rowParentChild.Item("DPSGUIDParent") = dpsGuidParent
            rowParentChild.Item("DPSGUIDChild") = rowMetaData.Item("DPSGUID")
        End If


        '<Property>...</Property>
        If node.HasChildNodes OrElse node.Attributes.Count > 0 Then
            '<Node>... / ...<SubNode>...</SubNode></Node> Analog zur Methode CustomMenu.WorkTreeViewAutoComplete.GetNodeDescriptor WPF.ActionCreateCutListFromModell
            For Each xPath As String In lstMetaDataAlias
                'Hinzufügen von untergeordneten Knoten aus dem Pfad (zb. "{NodeName}\{NodePosition}")
                If Not xPath.Equals("Node", StringComparison.OrdinalIgnoreCase) AndAlso xPath.Contains("/") Then
                    ' Only aliases containing "/" are treated as XPath, evaluated relative to the
                    ' current node; the first match's InnerText is stored.
                    Dim childNode As XmlNode = node.SelectSingleNode(xPath)
                    If childNode IsNot Nothing Then
                        ' IndexOf needs the exact string, so a duplicated alias always writes to
                        ' the column of its first occurrence.
                        rowMetaData.Item($"Attribute{(lstMetaDataAlias.IndexOf(xPath) + 1).ToString("00")}") = childNode.InnerText
                    End If
                End If
            Next

            For Each childNode As XmlNode In node.ChildNodes
                ' Only children holding exactly one text node count as property values, matched to
                ' aliases ignoring case. They are written after the XPath pass and before
                ' attributes, so on a shared column the later source wins.
                If childNode.ChildNodes.Count = 1 AndAlso childNode.ChildNodes.Item(0).NodeType = XmlNodeType.Text Then

                    If lstMetaDataAlias.Contains(childNode.Name, StringComparer.OrdinalIgnoreCase) Then
                        rowMetaData.Item($"Attribute{(lstMetaDataAlias.FindIndex(Function(s As String) s.Equals(childNode.Name, StringComparison.OrdinalIgnoreCase)) + 1).ToString("00")}") = childNode.InnerText
                    End If
                End If
            Next

            For Each attrib As XmlAttribute In node.Attributes
                If lstMetaDataAlias.Contains(attrib.Name, StringComparer.OrdinalIgnoreCase) Then
                    rowMetaData.Item($"Attribute{(lstMetaDataAlias.FindIndex(Function(s As String) s.Equals(attrib.Name, StringComparison.OrdinalIgnoreCase)) + 1).ToString("00")}") = attrib.Value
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
                ' neither gets a row; only children with element content or attributes are walked.
                Dim has_Property_Child_or_Attributes As Boolean = (childNode.HasChildNodes AndAlso Not (childNode.ChildNodes.Count = 1 AndAlso childNode.ChildNodes.Item(0).NodeType = XmlNodeType.Text)) OrElse (childNode.Attributes IsNot Nothing AndAlso childNode.Attributes.Count > 0)

                If (has_Property_Child_or_Attributes) Then
                    ' This row is already in the table, so each parent row precedes its children.
                    TraverseXml(childNode, dtMetaData, dtParentChild, rowMetaData.Item("DPSGUID"), taskId, lstMetaDataAlias)
                End If
            Next
        End If
    End Sub

    Public Class DataObject
        Public Property Name As String

    End Class

End Class
