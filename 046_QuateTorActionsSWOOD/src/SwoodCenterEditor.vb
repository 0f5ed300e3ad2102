' Lets the user edit the article and parameter values of one project-to-position link row in a
' ViewBox data source through a modal dialog, then writes the result back. Run resolves the
' configured variables, looks up the project class, position class and connected class, resolves
' the alias set, and builds the parameter sort and article lists. LoadFromDb fills the DataTables
' passed ByRef and the values list. SaveToDb later reuses those same tables, so their schema and
' loaded rows are shared state between the load and the save. The Editor mode drives both steps:
' New builds empty tables and inserts rows under fresh GUIDs, while Edit reads one existing row by
' GUID and updates it.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Threading
Imports System.Xml
Imports QuateTor.Actions.SWOOD.SWOODCenter.Editor
Imports QuateTor.Interfaces
Imports ViewBox
Imports ViewBox.ExtensionMethods
Imports dm = DPS.FrameWork.Common.Dimension

<Action("{C63372F6-3164-40DB-95CE-6D6078B8C285}", Name:="SwoodCenterEditor", Title:="SwoodCenterEditor_Title", Category:="Global_Category_SwoodCenter", Description:="SwoodCenterEditor_Description", Position:=1)>
Public Class SwoodCenterEditor
    Implements IAction

    ''' <summary>
    ''' Alias under which SetColumnByName also copies the article name into the link row; it has an
    ''' effect only when the alias set contains this alias.
    ''' </summary>
    Public Const CArtikelAlias As String = "SWOODCenterArtikel"

    'Hier darf sich der Alias nicht ändern
    Private Const CProjectPositionConnectedAliassets As String = "SWOODCenterArtikel"

    ''' <summary>
    ''' Edit updates the link row identified by ProjectPositionConnectedGuid; New inserts a new
    ''' position row and a new link row.
    ''' </summary>
    Public Enum EditorEnum
        <Description("SwoodCenterEditor_EditorEnum_Edit")>
        Edit = 1
        <Description("SwoodCenterEditor_EditorEnum_New")>
        [New] = 2
    End Enum

    ''' <summary>
    ''' Defaults: the alias set text starts as the fixed alias constant, and the XML is stored in
    ''' column Attribute10 unless configured otherwise.
    ''' </summary>
    Public Sub New()
        Editor = EditorEnum.Edit
        XmlFiles = String.Empty
        UseAliasSets = False
        ProjectPositionConnectedAliassets = CProjectPositionConnectedAliassets
        ParameterSort = String.Empty
        ViewBox = "ViewBox"
        ProjectClassGuid = String.Empty
        ProjectClassDpsGuid = String.Empty
        PositionClassGuid = String.Empty
        ProjectPositionConnectedGuid = String.Empty
        ProjectPositionConnectedXmlColumn = "Attribute10"
    End Sub

#Region "Parameters"
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("SwoodCenterEditor_Editor_DisplayName")>
    <Description("SwoodCenterEditor_Editor_Description")>
    <PropertyOrder(1)>
    Public Property Editor As EditorEnum

    ''' <summary>
    ''' Holds the name of a variable, not the list itself; Run reads that variable and uses it only
    ''' if it is enumerable.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("SwoodCenterEditor_XmlFiles_DisplayName")>
    <Description("SwoodCenterEditor_XmlFiles_Description")>
    <PropertyOrder(3)>
    <Variable(True)>
    Public Property XmlFiles As String

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Global_UseAliasSets_DisplayName")>
    <Description("Global_UseAliasSets_Description")>
    <PropertyOrder(4)>
    Public Property UseAliasSets As Boolean

    ''' <summary>
    ''' May span several lines; the first line is what the "alias set not found" error message
    ''' reports.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("SwoodCenterEditor_ProjectPositionConnectedAliassets_DisplayName")>
    <Description("SwoodXmlImport_ProjectPositionConnectedAliassets_Description")>
    <Editor(GetType(MultilineStringEditor), GetType(UITypeEditor))>
    <Variable(False)>
    <PropertyOrder(6)>
    Public Property ProjectPositionConnectedAliassets As String

    ''' <summary>
    ''' One parameter name per CRLF-separated line; Run drops blank lines and case-insensitive
    ''' duplicates and keeps the first-seen order.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("SwoodCenterEditor_ParameterSort_DisplayName")>
    <Description("SwoodXmlImport_ParameterSort_Description")>
    <Editor(GetType(MultilineStringEditor), GetType(UITypeEditor))>
    <Variable(False)>
    <PropertyOrder(7)>
    Public Property ParameterSort As String

    ''' <summary>
    ''' Name of the run variable that must hold the IViewBoxInfo object, not the object itself.
    ''' </summary>
    <CategoryOrder("Global_Category_ViewBox", 2)>
    <DisplayName("SwoodCenterEditor_ViewBox_DisplayName")>
    <Description("SwoodCenterEditor_ViewBox_Description")>
    <Variable(True)>
    <PropertyOrder(1)>
    <QuateTor.Interfaces.Required>
    Public Property ViewBox As String

    <CategoryOrder("Global_Category_ViewBox", 2)>
    <DisplayName("SwoodCenterEditor_ProjectClassGuid_DisplayName")>
    <Description("SwoodCenterEditor_ClassGuid_Description")>
    <Variable(False)>
    <PropertyOrder(2)>
    <QuateTor.Interfaces.Required>
    Public Property ProjectClassGuid As String

    <CategoryOrder("Global_Category_ViewBox", 2)>
    <DisplayName("SwoodCenterEditor_ProjectClassDpsGuid_DisplayName")>
    <Description("SwoodCenterEditor_ProjectClassDpsGuid_Description")>
    <Variable(False)>
    <PropertyOrder(3)>
    <QuateTor.Interfaces.Required>
    Public Property ProjectClassDpsGuid As String

    <CategoryOrder("Global_Category_ViewBox", 2)>
    <DisplayName("SwoodCenterEditor_PositionClassGuid_DisplayName")>
    <Description("SwoodCenterEditor_ConnectedClassGuid_Description")>
    <Variable(False)>
    <PropertyOrder(4)>
    <QuateTor.Interfaces.Required>
    Public Property PositionClassGuid As String

    ''' <summary>
    ''' In Edit mode it resolves to the GUID of the link row to load; in New mode, if not empty, it
    ''' is used as a variable name that receives the newly created link GUID.
    ''' </summary>
    <CategoryOrder("Global_Category_ViewBox", 2)>
    <DisplayName("SwoodCenterEditor_ProjectPositionConnectedGuid_DisplayName")>
    <Description("SwoodCenterEditor_ProjectPositionConnectedGuid_Description")>
    <Variable(False)>
    <PropertyOrder(5)>
    Public Property ProjectPositionConnectedGuid As String

    ''' <summary>
    ''' Column of the link table that stores the SwoodCenter XML written by SaveToDb and parsed by
    ''' LoadFromDb.
    ''' </summary>
    <CategoryOrder("Global_Category_ViewBox", 2)>
    <DisplayName("SwoodCenterEditor_ProjectPositionConnectedXmlColumn_DisplayName")>
    <Description("SwoodCenterEditor_ProjectPositionConnectedXmlColumn_Description")>
    <Variable(False)>
    <PropertyOrder(7)>
    <QuateTor.Interfaces.Required>
    Public Property ProjectPositionConnectedXmlColumn As String

#End Region

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        'Prüfen ob wir die ViewBox haben
        Dim viewBoxInfo = TryCast(context.Variable.[Get](ViewBox), IViewBoxInfo)
        ' The two messages separate an empty variable name from a variable that holds no ViewBox
        ' info object.
        If viewBoxInfo Is Nothing Then
            If String.IsNullOrEmpty(ViewBox) Then
                Throw New ApplicationException($"Es ist keine Variable für das ViewBox Information Objekt angegeben.")
            Else
                Throw New ApplicationException($"Es ist keine ViewBox Information Objekt in der Variable {ViewBox}.")
            End If
        End If

        ' Each setting may hold a variable reference, so each is resolved before use; the
        ' unresolved names are kept only for messages and the final Variable.Set.
        Dim prjClassGuid As String = context.Variable.Resolve(Me.ProjectClassGuid)
        Dim projectDpsGuid As String = context.Variable.Resolve(Me.ProjectClassDpsGuid)
        Dim posClassGuid As String = context.Variable.Resolve(Me.PositionClassGuid)
        Dim connectedGuid As String = context.Variable.Resolve(Me.ProjectPositionConnectedGuid)

        ' Class GUIDs are compared case-insensitively; the project class is required here, while a
        ' missing position class or connected class is only rejected later in LoadFromDb.
        Dim cProject As IViewBoxInfoClass = viewBoxInfo.Classes.Where(Function(c) c.Guid.Equals(prjClassGuid, StringComparison.OrdinalIgnoreCase)).FirstOrDefault
        If cProject Is Nothing Then
            Throw New ApplicationException($"Projekt Klasse '{prjClassGuid}' in der ViewBox {ViewBox} nicht gefunden.")
        End If
        Dim cPosition As IViewBoxInfoClass = viewBoxInfo.Classes.Where(Function(c) c.Guid.Equals(posClassGuid, StringComparison.OrdinalIgnoreCase)).FirstOrDefault
        ' The connected class is looked up among the project class's connected classes, using the
        ' position class GUID as the key.
        Dim cProjectPosition As IViewBoxInfoConnectedClass = cProject.ConnectedClasses.Where(Function(c) c.Guid.Equals(posClassGuid, StringComparison.OrdinalIgnoreCase)).FirstOrDefault

        ' Both tables start as Nothing and are filled ByRef by LoadFromDb; in Edit mode dtPosition
        ' stays Nothing because SaveToDb's Edit branch never touches it.
        Dim dtPosition As DataTable = Nothing
        Dim dtProjectPositionConnected As DataTable = Nothing

        Dim xmlColumn As String = context.Variable.Resolve(Me.ProjectPositionConnectedXmlColumn)

        Dim aliasProjectPositionConnected As AliasSetsUtil.AliasSet = Nothing
        ' Only the three listed results abort; any other result continues with whatever alias set
        ' the call placed in aliasProjectPositionConnected.
        Select Case AliasSetsUtil.GetAliasSet(context, UseAliasSets, ProjectPositionConnectedAliassets, aliasProjectPositionConnected)
            Case AliasSetsUtil.Result.NoAliasSet
                Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)
            Case AliasSetsUtil.Result.NoAlias
                Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_AliasSetNotFound, My.Resources.Language.SwoodCenterEditor_ProjectPositionConnectedAliassets_DisplayName))
            Case AliasSetsUtil.Result.AliasSetNotFound
                Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_AliasSetNameNotFound, My.Resources.Language.SwoodCenterEditor_ProjectPositionConnectedAliassets_DisplayName, Split(ProjectPositionConnectedAliassets, vbCrLf)(0)))
        End Select

        ' Example: "Width" CRLF "width" CRLF CRLF "Depth" gives [Width, Depth]; lines separated
        ' only by LF are not split and stay as one entry.
        Dim paramSort As String = context.Variable.Resolve(ParameterSort).Trim()
        Dim lstParamSort As New List(Of String)

        If Not String.IsNullOrEmpty(paramSort) Then
            For Each param In Split(paramSort, vbCrLf)
                If Not String.IsNullOrWhiteSpace(param) Then
                    If Not lstParamSort.Contains(param, StringComparer.OrdinalIgnoreCase) Then
                        lstParamSort.Add(param)
                    End If
                End If
            Next
        End If

        Dim lstArticles As New List(Of String)
        Dim artikelFiles = context.Variable.Get(XmlFiles)
        ' A missing or non-enumerable variable leaves the article list empty, and the dialog still
        ' opens.
        If artikelFiles IsNot Nothing AndAlso TypeOf artikelFiles Is System.Collections.IEnumerable Then
            For Each id As String In artikelFiles
                lstArticles.Add(id)
            Next
        End If

        Dim values = New List(Of DataValue)()
        ' Fills values from the stored XML in Edit mode and returns the stored article name; in
        ' New mode both stay empty.
        Dim article As String = LoadFromDb(values, posClassGuid, cPosition, dtPosition, connectedGuid, cProjectPosition, dtProjectPositionConnected, xmlColumn, viewBoxInfo)
        Dim winData As New SwoodCenterEditorWindowData With {.Article = article, .Articles = lstArticles, .Values = values, .ParameterSort = lstParamSort, .Context = context}
        context.Log(IRunContext.LogLevel.Information, "Öffne Fenster")
        ' The dialog runs on its own STA thread because UI windows need a single-threaded
        ' apartment; Join blocks Run until the window closes, so winData.Data is set before it is
        ' read below.
        Dim newThread As New Thread(AddressOf WindowShowThread)
        newThread.SetApartmentState(ApartmentState.STA)
        newThread.Start(winData)
        newThread.Join()

        ' Nothing is written when the dialog is cancelled.
        If winData.Data.OK Then
            SaveToDb(winData.Data, prjClassGuid, projectDpsGuid, posClassGuid, cPosition, dtPosition, connectedGuid, cProjectPosition, dtProjectPositionConnected, xmlColumn, aliasProjectPositionConnected, viewBoxInfo)
            ' SaveToDb replaces connectedGuid ByRef with the new link GUID in New mode, so that
            ' value is what gets published to the variable.
            If Me.Editor = EditorEnum.New And Not String.IsNullOrEmpty(Me.ProjectPositionConnectedGuid) Then
                context.Variable.Set(Me.ProjectPositionConnectedGuid, connectedGuid)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks the needed classes and prepares the DataTables that SaveToDb writes back; in Edit
    ''' mode it also parses the stored XML into values and the article name. The values list is only
    ''' appended to.
    ''' </summary>
    Private Function LoadFromDb(values As List(Of DataValue), posClassGuid As String, clsPosition As IViewBoxInfoClass,
                                    ByRef dtPosition As DataTable, connectedGuid As String,
                                    ccProjectPosition As IViewBoxInfoConnectedClass, ByRef dtProjectPositionConnected As DataTable,
                                     xmlColumn As String, viewBoxInfo As IViewBoxInfo) As String

        Dim articleName As String = String.Empty

        '''Tabellen lesen
        If ccProjectPosition Is Nothing Then
            ' The connected class is required in both modes, since both modes write the link
            ' table.
            Throw New ApplicationException($"Connected Klasse '{posClassGuid}' für die Verbindung Projekt zu Position nicht gefunden.")
        End If
        If Editor = EditorEnum.New Then
            If clsPosition Is Nothing Then
                Throw New ApplicationException($"Position Klasse '{posClassGuid}' in der ViewBox nicht gefunden.")
            End If
            ' WHERE 1=0 returns no rows but still gives the table's columns, so SaveToDb's NewRow
            ' has the right schema.
            dtPosition = clsPosition.Datasource.Read($"SELECT * FROM {clsPosition.ViewRead} WHERE 1=0", True)
            dtProjectPositionConnected = viewBoxInfo.Datasource.Read($"SELECT * FROM {ccProjectPosition.TableRead} WHERE 1=0", False)
        Else
            ' Single quotes are doubled to keep the GUID inside the SQL string literal, for
            ' example ab'c becomes 'ab''c'.
            dtProjectPositionConnected = viewBoxInfo.Datasource.Read($"SELECT * FROM {ccProjectPosition.TableRead} WHERE [GUID]='{Replace(connectedGuid, "'", "''")}'", False)
            If dtProjectPositionConnected.Rows.Count = 0 Then
                Throw New ApplicationException($"Zeile '{connectedGuid}' in der Connected Tabelle {ccProjectPosition.TableRead} für die Verbindung Projekt zu Position nicht gefunden.")
            End If
            'Daten in XML lesen
            Dim xmlValue As String = dtProjectPositionConnected.Rows(0)(xmlColumn).ToString()
            ' An empty XML cell leaves values empty and the article name empty.
            If Not String.IsNullOrEmpty(xmlValue) Then
                Dim xmlDoc As New XmlDocument()
                ' Expected shape: SwoodCenter root, one Article element with a Name attribute, and
                ' Parameter children with Name, Alias and Value. Any parse or XPath error is
                ' swallowed, and parameters already added before the error stay in values.
                Try
                    xmlDoc.LoadXml(xmlValue)
                    Dim centerNode As XmlNode = xmlDoc.SelectSingleNode("SwoodCenter")
                    If centerNode IsNot Nothing Then
                        Dim aNode As XmlNode = centerNode.SelectSingleNode("Article")
                        If aNode IsNot Nothing Then
                            articleName = GetXmlNodeAttribute(aNode, "Name")
                            For Each pNode As XmlNode In aNode.SelectNodes("Parameter")
                                Dim pName As String = GetXmlNodeAttribute(pNode, "Name")
                                Dim pAlias As String = GetXmlNodeAttribute(pNode, "Alias")
                                Dim pValue As String = GetXmlNodeAttribute(pNode, "Value")
                                ' Name plus Alias identifies a parameter case-insensitively, so
                                ' for a duplicated pair only the first occurrence is kept.
                                If Not values.Where(Function(v) v.Name.Equals(pName, StringComparison.OrdinalIgnoreCase) AndAlso v.Alias.Equals(pAlias, StringComparison.OrdinalIgnoreCase)).Any Then
                                    Dim dataValue As New DataValue
                                    dataValue.Name = pName
                                    dataValue.Alias = pAlias
                                    dataValue.Value = pValue
                                    values.Add(dataValue)
                                End If
                            Next
                        End If
                    End If
                Catch
                End Try
            End If
        End If
        Return articleName
    End Function

    ''' <summary>
    ''' Returns an empty string for non-element nodes; XmlElement.GetAttribute also returns an empty
    ''' string when the attribute is absent, so callers never see Nothing.
    ''' </summary>
    Private Function GetXmlNodeAttribute(node As XmlNode, name As String) As String
        Dim xmlE As XmlElement = TryCast(node, XmlElement)
        If xmlE IsNot Nothing Then
            Return xmlE.GetAttribute(name)
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Serializes the edited view model to XML, then either inserts a new position row plus link
    ''' row (New) or updates the loaded link row (Edit). In both cases the parameters are also
    ''' mirrored into alias-mapped columns.
    ''' </summary>
    Private Sub SaveToDb(data As EditorViewModel, prjClassGuid As String, projectDpsGuid As String, posClassGuid As String, clsPosition As IViewBoxInfoClass, dtPosition As DataTable, ByRef connectedGuid As String,
                         ccProjectPosition As IViewBoxInfoConnectedClass, dtProjectPositionConnected As DataTable, xmlColumn As String,
                          aliasProjectPositionConnected As AliasSetsUtil.AliasSet, viewBoxInfo As IViewBoxInfo)
        'XML String erzeugen
        Dim doc As XmlDocument = New XmlDocument
        ' The root does not exist yet when InsertBefore runs, so the declaration lands first and
        ' the root is appended after it; InnerXml therefore starts with the declaration.
        Dim xmlDeclaration As XmlDeclaration = doc.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
        Dim root As XmlElement = doc.CreateElement("SwoodCenter")
        doc.InsertBefore(xmlDeclaration, doc.DocumentElement)
        doc.AppendChild(root)
        Dim article As XmlElement = doc.CreateElement("Article")
        article.SetAttribute("Name", data.Name)
        root.AppendChild(article)
        ' The same flat list is written to the XML here and to the alias columns below, so both
        ' stay in step.
        For Each node In data.GetFlatList(False)
            Dim param As XmlElement = doc.CreateElement("Parameter")
            param.SetAttribute("Name", node.Parameter.Name)
            param.SetAttribute("Alias", node.Parameter.Alias)
            param.SetAttribute("Value", node.Parameter.Value)
            article.AppendChild(param)
        Next
        Dim xml As String = doc.InnerXml

        If Editor = EditorEnum.New Then
            ' Only the index column of the new position row is set; the row exists so the link
            ' row's DPSGUID_2 can reference it.
            Dim drPosition As DataRow = dtPosition.NewRow()
            'Neuer Guid
            Dim positionGuid As String = System.Guid.NewGuid.ToString
            drPosition(clsPosition.Index) = positionGuid
            dtPosition.Rows.Add(drPosition)

            ' Assigned ByRef so Run can publish the new link GUID.
            connectedGuid = System.Guid.NewGuid.ToString
            Dim drProjectPosition As DataRow = dtProjectPositionConnected.NewRow
            drProjectPosition("GUID") = connectedGuid
            ' GUID_1 and GUID_2 hold the class GUIDs, and the DPSGUID columns hold the project DPS
            ' GUID and the new position row's GUID.
            drProjectPosition("GUID_1") = prjClassGuid
            drProjectPosition("GUID_2") = posClassGuid
            drProjectPosition("DPSGUID_1") = projectDpsGuid
            drProjectPosition("DPSGUID_2") = positionGuid
            drProjectPosition(xmlColumn) = xml

            ' When several parameters map to the same alias, the last one written wins.
            For Each value In data.GetFlatList(False)
                SetColumnByName(aliasProjectPositionConnected, dtProjectPositionConnected, drProjectPosition, value.Parameter.Alias, value.Parameter.Value)
            Next

            ' Written after the parameters, so the article name overrides any parameter mapped to
            ' the same alias.
            SetColumnByName(aliasProjectPositionConnected, dtProjectPositionConnected, drProjectPosition, CArtikelAlias, data.Name)

            ' The position table is written before the link table, with the index column and GUID
            ' as their respective key columns.
            dtProjectPositionConnected.Rows.Add(drProjectPosition)

            '''Daten in die DB übertragen
            clsPosition.Datasource.Write(dtPosition, clsPosition.ViewWrite, {clsPosition.Index}.ToList, False)

            'project - position
            viewBoxInfo.Datasource.Write(dtProjectPositionConnected, ccProjectPosition.TableWrite, {"GUID"}.ToList, False)

        Else
            ' Edit mode updates the single row LoadFromDb found by GUID; no position row is
            ' touched.
            Dim drProjectPosition As DataRow = dtProjectPositionConnected.Rows(0)
            drProjectPosition(xmlColumn) = xml

            For Each value In data.GetFlatList(False)
                SetColumnByName(aliasProjectPositionConnected, dtProjectPositionConnected, drProjectPosition, value.Parameter.Alias, value.Parameter.Value)
            Next

            SetColumnByName(aliasProjectPositionConnected, dtProjectPositionConnected, drProjectPosition, CArtikelAlias, data.Name)


            '''Daten in die DB übertragen
            'project - position
            viewBoxInfo.Datasource.Write(dtProjectPositionConnected, ccProjectPosition.TableWrite, {"GUID"}.ToList, False)

        End If

    End Sub

    ''' <summary>
    ''' Maps an alias to its attribute column and strips a leading zero from the number, for example
    ''' Attribute05 becomes Attribute5 while Attribute10 is unchanged. Unknown aliases and missing
    ''' columns are skipped without error.
    ''' </summary>
    Private Sub SetColumnByName(aliasSet As AliasSetsUtil.AliasSet, dt As DataTable, row As DataRow, name As String, value As String)
        If aliasSet.Contains(name) Then
            Dim attrName As String = aliasSet.Attribute(name).Replace("Attribute0", "Attribute")
            If dt.Columns.Contains(attrName) Then
                row(attrName) = value
            End If
        End If
    End Sub

    ''' <summary>
    ''' Thread entry point: builds the view model and the title. For example, name "Cabinet" in Edit
    ''' mode gives "Cabinet-Bearbeiten", and an empty name in New mode gives "Neu". The dialog
    ''' result is stored for Run to read after Join.
    ''' </summary>
    Private Sub WindowShowThread(winData As SwoodCenterEditorWindowData)
        winData.Data = New EditorViewModel(winData)
        winData.Data.Title = winData.Data.Name
        If Not String.IsNullOrEmpty(winData.Data.Name) Then
            winData.Data.Title &= "-"
        End If
        If Editor = EditorEnum.New Then
            winData.Data.Title &= "Neu"
        Else
            winData.Data.Title &= "Bearbeiten"
        End If
        winData.Data.OK = WindowShow(winData.Data)
    End Sub

    ''' <summary>
    ''' ShowDialog yields a nullable Boolean; only a True result counts as confirmed, and False or
    ''' no result returns False.
    ''' </summary>
    Public Function WindowShow(data As EditorViewModel) As Boolean
        Dim window As New SwoodCenterEditorWindow With {.Title = data.Title, .DataContext = data}
        If window.ShowDialog() Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
