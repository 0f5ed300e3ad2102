Imports System.ComponentModel
Imports QuateTor.Interfaces

Namespace SWOODHelper
<ActionAttribute("{5C660610-52DA-4052-A66B-B399DEB507B5}",
Name:="SwoodXmlImport2",
Title:="SwoodXmlImport2_Title",
Description:="SwoodXmlImport_Description",
Category:="Global_Category_SwoodImport2",
Position:=1,
AllowSubAction:=False,
UseTimeout:=True)>
Public Class SwoodXmlImport2
    Implements IAction

    Const CIgnore As String = "Artikel, Maschine"
    ''' <summary>
    ''' Names the parameters that together form the duplicate key for bodies.
    ''' </summary>
    Const CIgnoreBody As String = "Dateiname, Konfigurationsname, Zuschnittselement"

    <CategoryOrderAttribute("Global_Category_Input", 1),
     DisplayName("Global_SwoodHelperXml_DisplayName"),
     Description("Global_SwoodHelperXml_Description"),
     PropertyOrderAttribute(1),
     Required,
     SyntaxEditor(SyntaxEditorAttribute.SyntaxType.String, SyntaxEditorAttribute.IoType.File, False, "Global_SwoodHelperXml_DisplayName", "Global_SwoodHelperXml_DialogTitle", "Global_SwoodHelperXml_DialogFilter"),
     VariableAttribute(False)>
    Public Property SwoodHelperXmlFile As String = ""

    <CategoryOrderAttribute("Global_Category_Input", 1),
    DisplayName("Global_SolrotiaTaksId_DisplayName"),
     Description("Global_SolrotiaTaksId_Import_Description"),
    PropertyOrderAttribute(2),
     Required, VariableAttribute(False)>
    Public Property SolrotiaTaskId As String = ""

    <CategoryOrderAttribute("Global_Category_Input", 1),
     DisplayName("Global_Import_XmlFile_DisplayName"),
     Description("Global_Import_XmlFile_Description"),
     PropertyOrderAttribute(3),
     Required,
     SyntaxEditor(SyntaxEditorAttribute.SyntaxType.String, SyntaxEditorAttribute.IoType.File, False, "Global_Import_XmlFile_DisplayName", "Global_XmlFile_DialogTitle", "Global_XmlControlFile_DialogFilter"),
     VariableAttribute(False)>
    Public Property XmlFile As String = ""

    <CategoryOrderAttribute("Global_Category_Datasource", 2),
     DisplayName("Global_Datasource_DisplayName"),
     Description("Global_Datasource_Description"),
     PropertyOrderAttribute(1),
     DefaultValue("Global_Datasource_DefaultValue"),
     VariableAttribute(True),
     Required>
    Public Property Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue

    <CategoryOrderAttribute("Global_Category_Options", 4),
    DisplayName("SwoodXmlImport_Ignore2_DisplayName"),
     Description("SwoodXmlImport_Ignore2_Description"),
    PropertyOrderAttribute(1),
    VariableAttribute(False)>
    Public Property Ignore As String = CIgnore

    <CategoryOrderAttribute("Global_Category_Options", 4),
    DisplayName("SwoodXmlImport_IgnoreBodyDisplayName"),
     Description("SwoodXmlImport_IgnoreBody_Description"),
    PropertyOrderAttribute(2),
    VariableAttribute(False)>
    Public Property IgnoreBody As String = CIgnoreBody


    Private Class NodeType


        Public Sub New()
        End Sub

        ''' <summary>
        ''' BodyList is not copied, so every derived context starts without one until a body
        ''' container assigns it.
        ''' </summary>
        Public Sub New(nodeType As NodeType)
            Me.Root = nodeType.Root
            Me.Project = nodeType.Project
            Me.Assembly = nodeType.Assembly
            Me.Part = nodeType.Part
            Me.Body = nodeType.Body
            Me.Pos = nodeType.Pos
            Me.TableLinkSet = nodeType.TableLinkSet
        End Sub

        Public Property Root As Boolean = False
        Public Property Project As Boolean = False
        Public Property Assembly As Boolean = False
        Public Property Part As Boolean = False
        Public Property Body As Boolean = False
        Public Property Pos As Boolean = False
        Public Property TableLinkSet As TableLinkSets2.TableLinkSet2 = Nothing
        ''' <summary>
        ''' Seen-set of body keys, set only on the positions of a body container.
        ''' </summary>
        Public Property BodyList As DataTable = Nothing

    End Class


    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

        Dim pathToXml = context.PathCompletion(context.Variable.Resolve(Me.SwoodHelperXmlFile))

        If String.IsNullOrEmpty(Me.SwoodHelperXmlFile) Then
            Throw New ApplicationException(My.Resources.Language.SwoodXmlImport_Msg_XmlFileMustBeSubmitted)
        End If

        ' An empty resolved path means the variable held no file.
        If String.IsNullOrEmpty(pathToXml) Then
            Throw New ApplicationException(String.Format(My.Resources.Language.SwoodXmlImport_Msg_NoXmlFileInVariable, Me.SwoodHelperXmlFile))
        End If

        Dim pathToImportXml = context.PathCompletion(context.Variable.Resolve(Me.XmlFile))

        If String.IsNullOrEmpty(Me.XmlFile) Then
            Throw New ApplicationException(My.Resources.Language.SwoodXmlImport_Msg_XmlFileMustBeSubmitted)
        End If

        If String.IsNullOrEmpty(pathToImportXml) Then
            Throw New ApplicationException(String.Format(My.Resources.Language.SwoodXmlImport_Msg_NoXmlFileInVariable, Me.XmlFile))
        End If

        Dim taskId As String = context.Variable.Resolve(Me.SolrotiaTaskId)
        If String.IsNullOrEmpty(taskId) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDpsTaksId)
        End If

        Dim datasourceValue = CType(context.Variable.Get(Me.Datasource), Dictionary(Of String, Object))

        If datasourceValue Is Nothing OrElse Not SqlUtil.CheckDatasource(datasourceValue) Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Me.Datasource))
        End If

        Dim solrotia As New SqlUtil(datasourceValue)

        ' WHERE 1=0 returns no rows but does return the table's columns, so NewRow gets the full
        ' schema.
        Dim dtMetaData = solrotia.Read("SELECT * FROM MetaData WHERE 1=0", False)
        Dim dtParentChild = solrotia.Read("SELECT * FROM ParentChild WHERE 1=0", False)

        ' Entries are trimmed and blanks are dropped. Example: " Artikel, ,Maschine," gives
        ' Artikel and Maschine.
        Dim lstIgnore As List(Of String) = Split(Me.Ignore, ",").Where(Function(ign) As Boolean
                                                                           Return Not ign.Trim.Length = 0
                                                                       End Function).Select(Function(ign) As String
                                                                                                 Return ign.Trim()
                                                                                             End Function).ToList()

        Dim lstBodyIgnore = Split(Me.IgnoreBody, ",").Where(Function(ign) As Boolean
                                                                Return Not ign.Trim.Length = 0
                                                            End Function).Select(Function(ign) As String
                                                                                     Return ign.Trim()
                                                                                 End Function).ToList()

        ' The helper file supplies the parameter mapping and the row-origin values used below.
        Dim erp As IStdXml2 = New StdXmlPre2(pathToXml)

        Dim tableLinkSets As New TableLinkSets2(erp)

        ' XML-Datei SOLROTIA begutachtung

        Dim xmlDoc As New Xml.XmlDocument
        Try
            xmlDoc.Load(pathToImportXml)
        Catch ex As Exception
            Throw New ApplicationException(My.Resources.Language.Global_Msg_LoadXmlError, ex)
        End Try

        ' All rows are built in memory first, so an exception while reading leaves nothing
        ' written.
        ReadXml(xmlDoc, taskId, erp, tableLinkSets, lstIgnore, lstBodyIgnore, dtMetaData, dtParentChild)

        ' MetaData is written before ParentChild, whose rows reference DPSGUID values created in
        ' this run.
        solrotia.Write(dtMetaData, "MetaData", New List(Of String) From {"GUID", "DPSGUID"})
        solrotia.Write(dtParentChild, "ParentChild", New List(Of String) From {"GUID", "DPSGUIDParent", "DPSGUIDChild"})

    End Sub

    Private Sub ReadXml(xmlDoc As Xml.XmlDocument, solrotiaTaskId As String, erp As IStdXml2, tableLinkSets As TableLinkSets2, lstIgnore As List(Of String), lstBodyIgnore As List(Of String), dtMetaData As DataTable, dtParentChild As DataTable)

        ' Only the first SOLROTIA root and its first SWOOD-XML child are read, and either one
        ' missing means a wrong format.
        Dim solrotiaNodes As Xml.XmlNodeList = xmlDoc.SelectNodes("SOLROTIA")
        Dim solrotiaNode As Xml.XmlElement

        If solrotiaNodes.Count > 0 Then
            solrotiaNode = DirectCast(solrotiaNodes.Item(0), Xml.XmlElement)
        Else
            Throw New ApplicationException(My.Resources.Language.SwoodXmlImport_Msg_WrongXmlFormat)
        End If
        solrotiaNodes = Nothing

        Dim swoodXmlNodes As Xml.XmlNodeList = solrotiaNode.SelectNodes("SWOOD-XML")
        Dim swoodXmlNode As Xml.XmlElement
        If swoodXmlNodes.Count > 0 Then
            swoodXmlNode = DirectCast(swoodXmlNodes.Item(0), Xml.XmlElement)
        Else
            Throw New ApplicationException(My.Resources.Language.SwoodXmlImport_Msg_WrongXmlFormat)
        End If
        swoodXmlNodes = Nothing

        Dim ntRoot As New NodeType With {.Root = True}

        TraverseXml(swoodXmlNode, ntRoot, solrotiaTaskId, erp, Nothing, tableLinkSets, lstIgnore, lstBodyIgnore, dtMetaData, dtParentChild, "")

    End Sub


    Private Sub TraverseXml(xmlNode As Xml.XmlElement, nodeType As NodeType, solrotiaTaskId As String, erp As IStdXml2, tableLinkSet As TableLinkSets2.TableLinkSet2, tableLinkSets As TableLinkSets2, lstIgnore As List(Of String), lstBodyIgnore As List(Of String), dtMetaData As DataTable, dtParentChild As DataTable, Optional parentSolrotiaGuid As String = "")

        If nodeType.Root Then

            For Each childNode As Xml.XmlElement In xmlNode.ChildNodes

                ' Names are compared in upper case, so any casing matches. Other children are
                ' ignored.
                Select Case childNode.Name.ToUpper
                    Case "PRODUKTIONSAUFTRAG"
                        Dim ntProject As New NodeType(nodeType) With {.Root = False, .Project = True}
                        TraverseXml(childNode, ntProject, solrotiaTaskId, erp, tableLinkSets.Project, tableLinkSets, lstIgnore, lstBodyIgnore, dtMetaData, dtParentChild, parentSolrotiaGuid)
                    Case "BAUGRUPPEN"
                        Dim ntAssembly As New NodeType(nodeType) With {.Root = False, .Assembly = True}
                        TraverseXml(childNode, ntAssembly, solrotiaTaskId, erp, tableLinkSets.Assembly, tableLinkSets, lstIgnore, lstBodyIgnore, dtMetaData, dtParentChild, parentSolrotiaGuid)
                    Case "TEILE"
                        Dim ntPart As New NodeType(nodeType) With {.Root = False, .Part = True}
                        TraverseXml(childNode, ntPart, solrotiaTaskId, erp, tableLinkSets.Part, tableLinkSets, lstIgnore, lstBodyIgnore, dtMetaData, dtParentChild, parentSolrotiaGuid)
                End Select
            Next

        ElseIf nodeType.Pos Then

            ' This covers the project element and elements of a linked set. A linked set keeps the
            ' Assembly or Part flags it inherited, so this test must come before the next one.
            If (nodeType.Project) OrElse (nodeType.TableLinkSet IsNot Nothing) Then

                Dim canWriteMetaData As Boolean = True

                Dim metaDataRow As DataRow = dtMetaData.NewRow
                Dim parentChildRow As DataRow = Nothing

                ' GUID holds the task id on every row. DPSGUID is new for each row and serves as
                ' the parent key for linked children.
                metaDataRow.Item("GUID") = solrotiaTaskId
                metaDataRow.Item("DPSGUID") = Guid.NewGuid.ToString

                If (nodeType.Project) AndAlso (nodeType.TableLinkSet Is Nothing) Then
                    metaDataRow(tableLinkSets.Project.RowOriginAttribute) = erp.HerkunftZeile.Projekt
                End If

                'parentChildRow 
                If Not String.IsNullOrEmpty(parentSolrotiaGuid) Then
                    parentChildRow = dtParentChild.NewRow
                    parentChildRow.Item("GUID") = solrotiaTaskId
                    parentChildRow.Item("DPSGUIDParent") = parentSolrotiaGuid
                    parentChildRow.Item("DPSGUIDChild") = metaDataRow.Item("DPSGUID")
                    parentChildRow.Item("Attribute01") = "<SWOOD-XML>"
                End If

                'MetaData
                Dim parameterList As Xml.XmlNodeList = xmlNode.SelectNodes("descendant::Parameter")

                ' The XPath takes Parameter elements at any depth and is case-sensitive, unlike
                ' the uppercase match in the other branch. When two of them map to the same
                ' column, the later one wins. No child elements are traversed from this branch.
                For Each parameter As Xml.XmlElement In parameterList

                    Dim parameterName As String = parameter.GetAttribute("NAME")

                    If (Not String.IsNullOrEmpty(parameterName)) AndAlso tableLinkSet.Contains(parameterName, TableEnum.MetaData) Then

                        Dim parameterValue As String = GetrInnerNodeText(parameter)

                        ' The mapped column must exist in the MetaData schema, because DataRow
                        ' throws ArgumentException for an unknown column.
                        metaDataRow(tableLinkSet.Attribute(parameterName, TableEnum.MetaData)) = parameterValue

                    End If

                Next

                If canWriteMetaData Then

                    dtMetaData.Rows.Add(metaDataRow)

                    If (parentChildRow IsNot Nothing) Then
                        dtParentChild.Rows.Add(parentChildRow)
                    End If

                End If

            ElseIf (nodeType.Assembly) OrElse (nodeType.Part) OrElse (nodeType.Body) Then

                Dim canWriteMetaData As Boolean = True

                Dim metaDataRow As DataRow = dtMetaData.NewRow
                Dim parentChildRow = Nothing

                metaDataRow.Item("GUID") = solrotiaTaskId
                metaDataRow.Item("DPSGUID") = Guid.NewGuid.ToString

                ' Select Case True takes the first flag that is set. Flags are inherited from the
                ' parent context, so the order Assembly, Part, Body decides the row origin.
                Select Case True

                    Case nodeType.Assembly : metaDataRow(tableLinkSets.Assembly.RowOriginAttribute) = erp.HerkunftZeile.Baugruppe
                    Case nodeType.Part : metaDataRow(tableLinkSets.Part.RowOriginAttribute) = erp.HerkunftZeile.Bauteil
                    Case nodeType.Body : metaDataRow(tableLinkSets.Multibody.RowOriginAttribute) = erp.HerkunftZeile.Multibody

                End Select

                'parentChildRow 
                If Not String.IsNullOrEmpty(parentSolrotiaGuid) Then
                    parentChildRow = dtParentChild.NewRow
                    parentChildRow.Item("GUID") = solrotiaTaskId
                    parentChildRow.Item("DPSGUIDParent") = parentSolrotiaGuid
                    parentChildRow.Item("DPSGUIDChild") = metaDataRow.Item("DPSGUID")
                    parentChildRow.Item("Attribute01") = "<SWOOD-XML>"
                End If

                'MetaData und Body
                Dim bodyRow As DataRow = Nothing

                If nodeType.BodyList IsNot Nothing Then
                    bodyRow = nodeType.BodyList.NewRow
                End If

                ' Only element children are taken, so comments and text nodes are skipped.
                For Each childNode As Xml.XmlElement In xmlNode.ChildNodes.Cast(Of Object).Where(Function(node) TypeOf node Is Xml.XmlElement).Select(Function(node) TryCast(node, Xml.XmlElement))

                    Select Case childNode.Name.ToUpper

                        Case "PARAMETER"

                            Dim parameterName As String = childNode.GetAttribute("NAME")

                            If (Not String.IsNullOrEmpty(parameterName)) AndAlso tableLinkSet.Contains(parameterName, TableEnum.MetaData) Then

                                Dim parameterValue As String = GetrInnerNodeText(childNode)

                                metaDataRow(tableLinkSet.Attribute(parameterName, TableEnum.MetaData)) = parameterValue

                                ' A body key column is filled only when the parameter is also
                                ' mapped for MetaData.
                                If (bodyRow IsNot Nothing) AndAlso (nodeType.BodyList.Columns.Contains(parameterName)) Then
                                    bodyRow(parameterName) = parameterValue
                                End If

                            End If

                    End Select

                Next

                ' This runs after the parameters are read because the key values come from them. A
                ' duplicate body loses its metadata row, its link row and everything below it.
                If (canWriteMetaData) AndAlso (BodyExists(nodeType, bodyRow)) Then
                    canWriteMetaData = False
                End If

                If canWriteMetaData Then

                    dtMetaData.Rows.Add(metaDataRow)

                    If (parentChildRow IsNot Nothing) Then
                        dtParentChild.Rows.Add(parentChildRow)
                    End If

                    For Each childNode As Xml.XmlElement In xmlNode.ChildNodes.Cast(Of Object).Where(Function(node) TypeOf node Is Xml.XmlElement).Select(Function(node) TryCast(node, Xml.XmlElement))

                        Select Case childNode.Name.ToUpper

                            ' Parameters were handled in the first pass, and this empty case keeps
                            ' them out of Case Else.
                            Case "PARAMETER"
                            Case "KOERPER"

                                ' Bodies are followed only below parts, never below assemblies or
                                ' other bodies. Empty KOERPER elements are skipped.
                                If (Not nodeType.Body) AndAlso (Not nodeType.Assembly) AndAlso (childNode.HasChildNodes) Then
                                    Dim ntBody As New NodeType(nodeType) With {.Body = True, .Pos = False, .Part = False}
                                    ' Body rows are linked to the same parent as this position,
                                    ' not to this position's row.
                                    TraverseXml(childNode, ntBody, solrotiaTaskId, erp, tableLinkSets.Multibody, tableLinkSets, lstIgnore, lstBodyIgnore, dtMetaData, dtParentChild, parentSolrotiaGuid)
                                End If

                            Case Else

                                ' Child elements whose names match no linked set are ignored.
                                If tableLinkSets.Contains(childNode.Name) Then

                                    Dim tlsCurrent As TableLinkSets2.TableLinkSet2 = tableLinkSets.GetSet(childNode.Name)

                                    Dim ntTableLinkSet As New NodeType(nodeType) With {.TableLinkSet = tlsCurrent, .Pos = False}
                                    ' Linked-set children use this row's DPSGUID as their parent,
                                    ' so they are created only after the row has been added.
                                    TraverseXml(childNode, ntTableLinkSet, solrotiaTaskId, erp, tlsCurrent, tableLinkSets, lstIgnore, lstBodyIgnore, dtMetaData, dtParentChild, metaDataRow.Item("DPSGUID").ToString)

                                End If

                        End Select

                    Next

                End If

            End If

        ElseIf (nodeType.Part) OrElse (nodeType.Assembly) OrElse (nodeType.Body) Then

            Dim ntPos As New NodeType(nodeType) With {.Pos = True}

            ' There is one BodyList per body container, shared by all its POS children, so
            ' duplicates are only found among positions of the same KOERPER element.
            If nodeType.Body Then
                ntPos.BodyList = GetBodyDataTable(lstBodyIgnore)
            End If

            ' The XPath picks only direct children named exactly POS, in that case.
            Dim posNodeList As Xml.XmlNodeList = xmlNode.SelectNodes("POS")

            For Each posNode As Xml.XmlElement In posNodeList
                TraverseXml(posNode, ntPos, solrotiaTaskId, erp, tableLinkSet, tableLinkSets, lstIgnore, lstBodyIgnore, dtMetaData, dtParentChild, parentSolrotiaGuid)
            Next

        ElseIf nodeType.Project Then
            ' The project element itself is the only position, and it has no POS children to walk.
            Dim ntProjectPos As New NodeType(nodeType) With {.Pos = True}
            TraverseXml(xmlNode, ntProjectPos, solrotiaTaskId, erp, tableLinkSet, tableLinkSets, lstIgnore, lstBodyIgnore, dtMetaData, dtParentChild, parentSolrotiaGuid)

        End If


    End Sub

    ''' <summary>
    ''' Trailing whitespace is removed. An expression of the form EVAL(...), with any casing of
    ''' EVAL, becomes an empty string instead of its text. Example: "eval(a+b)  " gives "", while
    ''' "EVAL(a" is kept.
    ''' </summary>
    Private Function GetrInnerNodeText(node As Xml.XmlElement) As String

        Dim parameterValue As String = String.Empty

        Dim parameterText As String = node.InnerText.TrimEnd

        If (parameterText.StartsWith("EVAL(", StringComparison.OrdinalIgnoreCase)) AndAlso (parameterText.EndsWith(")")) Then
            parameterValue = String.Empty
        Else
            parameterValue = parameterText
        End If

        Return parameterValue

    End Function

    ''' <summary>
    ''' Each entry of the body list becomes one string column of the duplicate key, and a repeated
    ''' name is added only once. An empty list yields Nothing, so no body is ever treated as a
    ''' duplicate.
    ''' </summary>
    Private Function GetBodyDataTable(lstBodyIgnore As List(Of String)) As DataTable

        Dim dt As DataTable = Nothing

        If lstBodyIgnore.Count > 0 Then

            dt = New DataTable

            For Each value As String In lstBodyIgnore
                If Not dt.Columns.Contains(value) Then
                    dt.Columns.Add(value, GetType(String))
                End If
            Next

        End If

        Return dt

    End Function

    ''' <summary>
    ''' Doubles as the update of the seen-set: a body row with no match in BodyList is added to it
    ''' and False is returned, so a later identical row reports True. It returns False when there is
    ''' no body list or no row, which turns the check off.
    ''' </summary>
    Private Function BodyExists(nt As NodeType, row As DataRow) As Boolean

        If (nt.BodyList IsNot Nothing) AndAlso (row IsNot Nothing) Then

            Dim dv As New DataView(nt.BodyList)

            Dim filter As String = String.Empty

            For Each col As DataColumn In nt.BodyList.Columns

                If Not String.IsNullOrEmpty(filter) Then
                    filter &= " AND "
                End If

                ' Every key column must match, and single quotes are doubled for the filter
                ' syntax. Example: values a'b, K1 and empty give [Dateiname]='a''b' AND
                ' [Konfigurationsname]='K1' AND [Zuschnittselement]=''.
                filter &= String.Format("[{0}]='{1}'", col.ColumnName, Convert.ToString(row.Item(col.ColumnName)).Replace("'", "''"))

            Next

            dv.RowFilter = filter

            If dv.Count > 0 Then
                Return True
            Else
                ' The row was created by this table's NewRow, which Rows.Add requires.
                nt.BodyList.Rows.Add(row)
            End If

        End If

        Return False

    End Function

End Class
End Namespace
