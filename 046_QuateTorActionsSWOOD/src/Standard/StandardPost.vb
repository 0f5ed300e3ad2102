' Builds an XML export from the rows stored for one task. Run checks the configured inputs, loads
' the MetaData and ParentChild rows that share the task GUID through SqlUtil, and joins them into
' MetaDataParentChild entries. From these it writes one ProductionOrder element per Projektdaten
' row, Position elements beneath each one, and Component elements nested recursively under each
' position. ExportParameterAndAdditions fills every element: first the parameters of the matching
' StdXmlStandard type, then any addition elements built from child rows. The finished document is
' saved to the export file with tab indentation.
Imports System.Xml
Imports QuateTor.Actions.SWOOD.ERP
Imports QuateTor.Actions.SWOOD.ERP.StdXml

Namespace Standard
''' <summary>
''' Registers the class as an action that has no sub-actions and no timeout. Its public properties
''' are the settings that Run resolves against the run context.
''' </summary>
<QuateTor.Interfaces.Action(
    "{8F1D627C-D2D2-4DCE-8892-B4E75D1AD9AB}", Name:="StandardPost",
    Description:="StandardPost_Description", Title:="StandardPost_Title",
    Category:="Global_Category_SwoodExportPost",
    Position:=10, AllowSubAction:=False, UseTimeout:=False)>
Public Class StandardPost : Implements QuateTor.Interfaces.IAction

#Region "Public properties"

    ''' <summary>
    ''' The default value is a variable placeholder. Run checks the raw value for emptiness and then
    ''' expands it with context.Variable.Resolve.
    ''' </summary>
    <QuateTor.Interfaces.CategoryOrder("Global_Category_Input", QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.Top)>
    <ComponentModel.DisplayName("Global_DpsTaksId_DisplayName")>
    <ComponentModel.Description("Global_DpsTaksId_Import_Description")>
    <QuateTor.Interfaces.PropertyOrder(1)>
    <QuateTor.Interfaces.Required>
    <QuateTor.Interfaces.Variable(False)>
    Public Property DpsTaskId As String = "%GUID%"

    ''' <summary>
    ''' Resolved and path-completed in Run, then handed to StdXmlStandard together with XmlNode.
    ''' </summary>
    <QuateTor.Interfaces.CategoryOrder("Global_Category_Input", QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.Top)>
    <ComponentModel.DisplayName("Global_XmlControlFile_DisplayName")>
    <ComponentModel.Description("Global_XmlControlFile_Description")>
    <QuateTor.Interfaces.PropertyOrder(2)>
    <QuateTor.Interfaces.Required>
    <QuateTor.Interfaces.File(QuateTor.Interfaces.FileAttribute.FileDialog.OpenFile, "Global_XmlControlFile_DialogTitle", "Global_XmlControlFile_DialogFilter")>
    <QuateTor.Interfaces.SyntaxEditor(QuateTor.Interfaces.SyntaxEditorAttribute.SyntaxType.Xml, QuateTor.Interfaces.SyntaxEditorAttribute.IoType.Input, False, "Global_XmlControlFile_DisplayName", "Global_XmlControlFile_DialogTitle", "Global_XmlControlFile_DialogFilter")>
    <QuateTor.Interfaces.Variable(False)>
    Public Property XmlFile As String = "OW.xml"

    ''' <summary>
    ''' Resolved in Run. An empty result stops the run before any database access.
    ''' </summary>
    <QuateTor.Interfaces.CategoryOrder("Global_Category_Input", QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.Top)>
    <ComponentModel.DisplayName("Global_XmlNode_DisplayName")>
    <ComponentModel.Description("Global_XmlNode_Description")>
    <QuateTor.Interfaces.PropertyOrder(3)>
    <QuateTor.Interfaces.Required>
    <QuateTor.Interfaces.Variable(False)>
    Public Property XmlNode As String = "DPSSWOOD-BOM"

    ''' <summary>
    ''' When False, a property element whose value is empty is dropped. Because of this, an addition
    ''' element can end up with no children and be dropped too.
    ''' </summary>
    <QuateTor.Interfaces.CategoryOrder("Global_Category_Options", QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.Top + 1)>
    <ComponentModel.DisplayName("StandardPost_EmptyNodes_DisplayName")>
    <ComponentModel.Description("StandardPost_EmptyNodes_Description")>
    <QuateTor.Interfaces.PropertyOrder(1)>
    Public Property EmptyNodes As Boolean = False

    ''' <summary>
    ''' Holds a variable name, not a value. Run reads it with context.Variable.Get rather than
    ''' Resolve.
    ''' </summary>
    <QuateTor.Interfaces.CategoryOrder("Global_Category_Datasource", QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.Top + 2)>
    <ComponentModel.DisplayName("Global_Datasource_DisplayName")>
    <ComponentModel.Description("Global_Datasource_Description")>
    <ComponentModel.DefaultValue("Global_Datasource_DefaultValue")>
    <QuateTor.Interfaces.PropertyOrder(1)>
    <QuateTor.Interfaces.Required>
    <QuateTor.Interfaces.Variable(True)>
    Public Property Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue

    ''' <summary>
    ''' The default is empty, so the run throws unless a value is set or resolves to a non-empty
    ''' path.
    ''' </summary>
    <QuateTor.Interfaces.CategoryOrder("Global_Category_Output", QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.Bottom)>
    <ComponentModel.DisplayName("StandardPost_ExportFile_DisplayName")>
    <ComponentModel.Description("StandardPost_ExportFile_Description")>
    <QuateTor.Interfaces.PropertyOrder(1)>
    <QuateTor.Interfaces.Variable(False)>
    <QuateTor.Interfaces.Required>
    Public Property ExportFile As String = ""

#End Region

    ''' <summary>
    ''' Every input check throws ApplicationException before the database is opened. Nothing is
    ''' written until the whole document has been built in memory.
    ''' </summary>
    Public Sub Run(context As QuateTor.Interfaces.IRunContext, options As QuateTor.Interfaces.IRunOptions) Implements QuateTor.Interfaces.IAction.Run
        ' PRE ---------------------------------------
        ' Checks the mandatory input parameters
        If String.IsNullOrEmpty(Me.DpsTaskId) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDpsTaksId)
        End If
        Dim _taskId As String = context.Variable.Resolve(Me.DpsTaskId)

        ' XmlFile is resolved and path-completed before the emptiness checks below. Both its raw
        ' form and its resolved form must be non-empty.
        Dim _xmlFile As String = context.PathCompletion(context.Variable.Resolve(Me.XmlFile))
        If String.IsNullOrEmpty(Me.XmlFile) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_XmlControlFileMustBeSubmitted)
        End If
        If String.IsNullOrEmpty(_xmlFile) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoXmlControlFileInVariable)
        End If

        Dim _xmlNode As String = context.Variable.Resolve(Me.XmlNode)
        If String.IsNullOrEmpty(_xmlNode) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_XmlControlNodeMustBeSubmitted)
        End If

        Dim _exportFile As String = context.PathCompletion(context.Variable.Resolve(Me.ExportFile))
        If String.IsNullOrEmpty(_exportFile) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_ExportFileMustBeSubmitted)
        End If

        'Check Datasource
        Dim _ds As Dictionary(Of String, Object) = Nothing
        ' CType throws InvalidCastException if the variable holds something other than a
        ' Dictionary(Of String, Object). An unset variable yields Nothing and leads to the message
        ' below.
        _ds = CType(context.Variable.Get(Me.Datasource), Dictionary(Of String, Object))
        If _ds Is Nothing OrElse SqlUtil.CheckDatasource(_ds) = False Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Me.Datasource))
        End If
        Dim _sqlUtil As New SqlUtil(_ds)
        ' ---------------------------------------------------------------------
        Dim _erp As New StdXmlStandard(_xmlFile, _xmlNode)

        'Read Data
        Dim _taskIdSql As String = If(_taskId, "").Replace("'", "''")
        ' Single quotes in the id are doubled so that the value stays inside the SQL literal. For
        ' example, a'b becomes a''b.
        Dim datametaData As System.Data.DataTable = _sqlUtil.Read(String.Format("SELECT * FROM MetaData WHERE GUID='{0}'", _taskIdSql), False)

        Dim datametaParentChild As System.Data.DataTable = _sqlUtil.Read(String.Format("SELECT * FROM ParentChild WHERE GUID='{0}'", _taskIdSql), False)
        ' Runs before the join and field lookups below, all of which index these tables by column
        ' name.
        _erp.CheckColumnsExistsForPre(datametaData, datametaParentChild)

        ' Inner join on both GUID and DPSGUIDChild = DPSGUID. A ParentChild row with no matching
        ' MetaData row is dropped, and a row with several matches yields one entry per match.
        Dim _pcList As List(Of MetaDataParentChild) = (From pc As DataRow In datametaParentChild.Rows
                                                       Join md As DataRow In datametaData.Rows
                                                           On pc.Item("GUID") Equals md.Item("GUID") _
                                                           And pc.Item("DPSGUIDChild") Equals md.Item("DPSGUID")
                                                       Select New MetaDataParentChild(md, pc)).ToList

        ' Export XML
        Dim _xmlDoc As XmlDocument = New XmlDocument()
        ' UTF-8 with no standalone attribute.
        Dim declarationNode As XmlDeclaration = _xmlDoc.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
        Dim _mainNode As XmlElement = _xmlDoc.CreateElement(_erp.MainNodeName)

        ' DocumentElement is still Nothing here, so InsertBefore appends the declaration as the
        ' first child. The main element then follows it.
        _xmlDoc.InsertBefore(declarationNode, _xmlDoc.DocumentElement)
        _xmlDoc.AppendChild(_mainNode)

        ' Top-level entries are those whose Zeilentyp equals ZeilentypProjektdaten, compared
        ' case-insensitively. Each one gets its own element under the main node.
        For Each mdpcOrder In (From mdpc As MetaDataParentChild In _pcList
                               Where mdpc.pc(_erp.ParentChild.Zeilentyp.Field).ToString.Equals(_erp.ZeilentypProjektdaten, StringComparison.OrdinalIgnoreCase)
                               Select mdpc).ToList
            Dim _node As XmlElement = _xmlDoc.CreateElement(_erp.ProductionOrder.Name)
            _mainNode.AppendChild(_node)

            ExportParameterAndAdditions(_pcList, mdpcOrder, _erp, _erp.ProductionOrder, _erp.ProductionOrderAddition, _xmlDoc, _node)

            ' Positions are the Positionsdaten entries whose DPSGUIDParent equals the order's
            ' DPSGUIDChild. Val sorts the position numbers numerically: "2" comes before "10",
            ' "10a" counts as 10, and text with no leading digits counts as 0.
            For Each mdpcP In (From mdpc As MetaDataParentChild In _pcList
                               Where mdpc.pc(_erp.ParentChild.Zeilentyp.Field).ToString.Equals(_erp.ZeilentypPositionsdaten, StringComparison.OrdinalIgnoreCase) _
                                AndAlso mdpc.pc("DPSGUIDParent").ToString.Equals(mdpcOrder.pc("DPSGUIDChild"))
                               Select mdpc).OrderBy(Function(mdpc) Val(mdpc.pc(_erp.ParentChild.PositionPosNr.Field))).ToList
                Dim _nodeP As XmlElement = _xmlDoc.CreateElement(_erp.Position.Name)
                _node.AppendChild(_nodeP)

                ' The order entry is passed as mdpcMain, so position parameters can draw on it.
                ExportParameterAndAdditions(_pcList, mdpcP, _erp, _erp.Position, _erp.PositionAddition, _xmlDoc, _nodeP, mdpcOrder)
                ' Starts the part tree with the position's DpsGuid as the parent id.
                ExportTeileRecursiv(_pcList, mdpcP.DpsGuid, _erp, _xmlDoc, _nodeP)
            Next
        Next

        ' XmlWriter.Create with a file path replaces any existing file. The declaration node
        ' inserted earlier is written because OmitXmlDeclaration is False.
        Dim settings As XmlWriterSettings = New XmlWriterSettings()
        settings.Indent = True
        settings.IndentChars = vbTab
        settings.OmitXmlDeclaration = False
        Using writer = XmlWriter.Create(_exportFile, settings)
            _xmlDoc.Save(writer)
        End Using
    End Sub

    ''' <summary>
    ''' Recursive Method for the parts
    ''' </summary>
    Private Sub ExportTeileRecursiv(mdpcList As List(Of MetaDataParentChild), dpsguid As String, erp As StdXmlStandard, xmlDoc As XmlDocument, pNode As XmlElement,
                                    Optional mdpcMain As MetaDataParentChild = Nothing)

        ' Collects the Teiledaten entries whose DPSGUIDParent equals the given id. The parent
        ' links must form a tree, because a cycle would keep this recursion going.
        Dim _teileList As List(Of MetaDataParentChild) = (From mdpc As MetaDataParentChild In mdpcList
                                                          Where mdpc.pc(erp.ParentChild.Zeilentyp.Field).ToString.Equals(erp.ZeilentypTeiledaten, StringComparison.OrdinalIgnoreCase) _
                                                                AndAlso mdpc.pc("DPSGUIDParent").ToString.Equals(dpsguid)).ToList

        If _teileList.Count > 0 Then
            ' The order of sibling parts comes from StdPost.TeileSort. List.Sort does not keep the
            ' original order of entries that compare equal.
            _teileList.Sort(New StdPost.TeileSort(erp))

            For Each mdpc As MetaDataParentChild In _teileList

                Dim _node As XmlElement = xmlDoc.CreateElement(erp.Component.Name)
                pNode.AppendChild(_node)

                ExportParameterAndAdditions(mdpcList, mdpc, erp, erp.Component, erp.ComponentAddition, xmlDoc, _node, mdpcMain)
                ' Recursion ends at a part whose DPSGUIDChild is no entry's parent, because the
                ' list above is then empty.
                ExportTeileRecursiv(mdpcList, mdpc.pc("DPSGUIDChild").ToString, erp, xmlDoc, _node)

            Next
        End If

    End Sub

    ''' <summary>
    ''' Parameters are always written first. The additions step is skipped when the list is Nothing
    ''' or empty, which keeps addition elements after the plain properties.
    ''' </summary>
    Private Sub ExportParameterAndAdditions(mdpcList As List(Of MetaDataParentChild), mdpc As MetaDataParentChild, erp As StdXmlStandard, typeErp As IXmlType, _
                                            additions As List(Of XmlType), xmlDoc As XmlDocument, node As XmlElement, Optional mdpcMain As MetaDataParentChild = Nothing)
        ExportParameter(mdpcList, mdpc, erp, typeErp, xmlDoc, node, mdpcMain)
        If Not additions Is Nothing AndAlso additions.Count > 0 Then
            ExportAdditions(mdpcList, mdpc, erp, additions, xmlDoc, node, mdpcMain)
        End If
    End Sub

    ''' <summary>
    ''' Export a Parameter from Type IXmlType on Specific Node
    ''' </summary>
    ''' <param name="mdpcList">Parameter List to create dictonary</param>
    ''' <param name="mdpc">Parameter MetaData Parent Child Object</param>
    ''' <param name="erp">Parameter Erp Object</param>
    ''' <param name="typeErp">Parameter Type IXmlType</param>
    ''' <param name="xmlDoc">Parameter Xml Document</param>
    ''' <param name="node">Parameter Wanted Node in Document</param>
    Private Sub ExportParameter(mdpcList As List(Of MetaDataParentChild), mdpc As MetaDataParentChild, erp As StdXmlStandard, typeErp As IXmlType, _
                                xmlDoc As XmlDocument, node As XmlElement, Optional mdpcMain As MetaDataParentChild = Nothing)

        ' Every parameter builds an element carrying name and value attributes. Whether the
        ' element is kept depends on the value and on EmptyNodes.
        For Each prop As IXmlParameter In typeErp.Parameter

            Dim _nodeName As String = prop.NodeName

            If String.IsNullOrEmpty(_nodeName) Then
                ' A parameter without a NodeName is written as a generic property element.
                _nodeName = "property"
            End If

            Dim _nodeProperty As XmlElement = xmlDoc.CreateElement(_nodeName)

            _nodeProperty.SetAttribute("name", prop.Name)

            ' The last argument tells StdPost.GetValueByParameter whether the parameter has a
            ' Field set.
            Dim _valueNew As String = StdPost.GetValueByParameter(mdpcList, mdpc, prop, erp, mdpcMain, String.IsNullOrEmpty(prop.Field) = False)

            _nodeProperty.SetAttribute("value", _valueNew)

            If EmptyNodes = True OrElse String.IsNullOrEmpty(_valueNew) = False Then
                node.AppendChild(_nodeProperty)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Export at the Node the Additions
    ''' </summary>
    Private Sub ExportAdditions(mdpcList As List(Of MetaDataParentChild), mdpc As MetaDataParentChild, erp As StdXmlStandard,
                                additions As List(Of XmlType), xmlDoc As XmlDocument, node As XmlElement,
                                Optional mdpcMain As MetaDataParentChild = Nothing)
        ' Additions are grouped by Name, in order of first appearance, and then by Zeilentyp. Each
        ' child row of that Zeilentyp can produce at most one element per name.
        For Each key As String In (From a As XmlType In additions Select a.Name).Distinct.ToList
            Dim additionsByKey As List(Of XmlType) = (From a As XmlType In additions
                                     Where a.Name.Equals(key)
                                     Select a).ToList
            For Each zt As String In (From a As XmlType In additionsByKey Select a.Zeilentyp).Distinct.ToList
                ' A new XmlType built from only the Zeilentyp is passed, so the child-row lookup
                ' is driven by the row type alone.
                For Each mdpcA As MetaDataParentChild In StdPost.GetChildRows(mdpcList, mdpc, New XmlType(zt), erp, False)
                    ' Chooses the addition definition whose ZeilentypId fits the child row. A row
                    ' with no fitting definition adds nothing.
                    Dim xmlTypeAddition As XmlType = GetAdditionXmlType(zt, mdpcA.md(erp.MetaData.ZeilentypId.Field).ToString, additionsByKey)
                    If Not xmlTypeAddition Is Nothing Then
                        Dim _xmlTypeAddition As XmlElement = xmlDoc.CreateElement(xmlTypeAddition.Name)
                        ExportParameter(mdpcList, mdpcA, erp, xmlTypeAddition, xmlDoc, _xmlTypeAddition, mdpcMain)
                        ' An addition element with no properties kept is discarded. With
                        ' EmptyNodes False, this means one whose parameter values were all empty.
                        If _xmlTypeAddition.HasChildNodes = True Then
                            node.AppendChild(_xmlTypeAddition)
                        End If
                    End If
                Next
            Next
        Next
    End Sub

    Private Function GetAdditionXmlType(zeilentyp As String, zeilentypId As String, additions As List(Of XmlType)) As XmlType
        ' Zeilentyp must match exactly, including case. ZeilentypId must be empty or equal
        ' ignoring case. Sorting descending puts specific ids before empty ones: with ids "" and
        ' "A" and row id "a", both fit and "A" is returned. Nothing is returned when none fit.
        Return additions.Where(Function(a) a.Zeilentyp.Equals(zeilentyp) AndAlso (String.IsNullOrEmpty(a.ZeilentypId) OrElse a.ZeilentypId.Equals(zeilentypId, StringComparison.OrdinalIgnoreCase))).OrderByDescending(Function(a) a.ZeilentypId).FirstOrDefault
    End Function
End Class
End Namespace
