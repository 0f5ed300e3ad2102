Friend Class XmlUtils
    ''' <summary>
    ''' Name of the root element that every writer creates and every reader looks up; a document
    ''' whose root has another name is rejected by the readers.
    ''' </summary>
    Private Const CRootNode As String = "ViewBox"
    ''' <summary>
    ''' Written into the Version attribute of every generated document; the object readers treat a
    ''' missing Version as "1" and pass the value on to the property reader.
    ''' </summary>
    Private Const CVersion As String = "1"
    ' Key of Password properties: written and read with the same one.
    Private Const CPasswordKey As String = "dps$$4"
#Region "Class"

    '-----------------------------------------------------------------------
    ' Class
    '-----------------------------------------------------------------------
    Friend Shared Function XmlToClass(ByVal xmlText As String, ByRef cls As [Class]) As Boolean
        ' Fills cls from a ViewBox document and returns True, or returns False when the text does
        ' not parse or has no ViewBox root; sections missing from the file are skipped, so cls
        ' keeps whatever it already held for them. The action lists, the class-area columns, the
        ' connected-class list and the structured-class list are appended to rather than replaced;
        ' the detail and link column lists follow the replacement rule described below.
        Dim XmlDoc As New Xml.XmlDocument
        ' Renames tags from the older layout before parsing; matching on the trailing "Name>"
        ' catches both the opening and the closing tag, e.g. <GuiTop>…</GuiTop> becomes
        ' <ClassArea>…</ClassArea>, so the section lookups below also find these older files.
        xmlText = Replace(xmlText, "DoubleclickActionTop>", "DoubleclickActionClassArea>")
        xmlText = Replace(xmlText, "DoubleclickActionBottom>", "DoubleclickActionLinkArea>")
        xmlText = Replace(xmlText, "GuiTop>", "ClassArea>")
        xmlText = Replace(xmlText, "GuiMaster>", "DetailArea>")
        xmlText = Replace(xmlText, "GuiBottom>", "LinkArea>")
        Try
            XmlDoc.LoadXml(xmlText)
        Catch ex As Exception
            ' Only a parse error is reported to the user; every later False return in this method
            ' is silent.
            MsgBox(My.Resources.Language.Msg_ErrorCreateXml & " (Class)" & vbCrLf & vbCrLf & ex.Message, vbCritical + vbOKOnly, My.Resources.Language.Global_Title)
            Return False
        End Try

        Dim sVersion As String = ""
        Dim xmlRoot As Xml.XmlElement
        Try
            ' SelectNodes on the document with the root name matches only a document element of
            ' that name, so the Else branch is taken for any other root.
            Dim xmlnode As Xml.XmlNodeList = XmlDoc.SelectNodes(CRootNode)
            If xmlnode.Count > 0 Then
                xmlRoot = xmlnode.Item(0)
                ' A missing or empty Version attribute reads as "1" through ReadNodeAttribute's
                ' default.
                sVersion = ReadNodeAttribute(xmlRoot, "Version", "1")
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
        ' cls is ByRef: a new [Class] is created only when the caller passes Nothing, otherwise
        ' the given instance is filled in place.
        If cls Is Nothing Then cls = New [Class]
        Dim xmlData As Xml.XmlElement = xmlRoot.SelectSingleNode("Data")
        If xmlData IsNot Nothing Then
            ' Scalar class properties come from the Data children; the two double-click actions
            ' are stored as Guid references and resolved by ActionFromXmlElement without a
            ' special-action fallback.
            XmlToPropertiesFromItemInstace(cls, xmlData, sVersion)
            cls.DoubleclickActionClassArea = ActionFromXmlElement(xmlData.SelectSingleNode("DoubleclickActionClassArea"))
            cls.DoubleclickActionLinkArea = ActionFromXmlElement(xmlData.SelectSingleNode("DoubleclickActionLinkArea"))
        End If

        Dim xmlDatasource As Xml.XmlElement = xmlRoot.SelectSingleNode("Datasource")
        If xmlDatasource IsNot Nothing Then
            Dim datasouce As IDatasource = Nothing
            ' An empty or missing Guid leaves the new Datasource wrapper with no Instance; the
            ' wrapper's own properties are still read from the element.
            If Not String.IsNullOrEmpty(ReadNodeAttribute(xmlDatasource, "Guid")) Then
                datasouce = DatasourceList.GetDatasourceByGuid(ReadNodeAttribute(xmlDatasource, "Guid"))
            End If
            Dim ds As New Datasource With {.Instance = datasouce}
            XmlToPropertiesFromItemInstace(ds, xmlDatasource, sVersion)
            cls.Datasource = ds
        End If

        ' The class area holds the action references and the column set shown for the class
        ' itself.
        Dim xmlClassArea As Xml.XmlElement = xmlRoot.SelectSingleNode("ClassArea")
        If xmlClassArea IsNot Nothing Then
            ' Each Action child is looked up by its Guid, and each of its Group children likewise;
            ' entries whose lookup returns Nothing are dropped, so only resolvable references end
            ' up on cls.
            For Each xmlAction As Xml.XmlElement In xmlClassArea.SelectNodes("Action")
                Dim act As Action = ActionList.GetActionByGuid(ReadNodeAttribute(xmlAction, "Guid"))
                If act IsNot Nothing Then
                    Dim ai As New ActionItem(act)
                    For Each xmlGroup As Xml.XmlElement In xmlAction.SelectNodes("Group")
                        Dim grp As Group = GroupList.GetGroupByGuid(ReadNodeAttribute(xmlGroup, "Guid"))
                        If grp IsNot Nothing Then
                            ai.Groups.Add(grp)
                        End If
                    Next
                    cls.ActionsClassArea.Add(ai)
                End If
            Next
            Dim xmlColumns As Xml.XmlElement = xmlClassArea.SelectSingleNode("Columns")
            If xmlColumns IsNot Nothing Then
                ' The class-area column set is read, its columns are appended to the existing
                ' list, and Standard is then forced to True whatever the file said.
                XmlToPropertiesFromItemInstace(cls.ColumnsClassArea, xmlColumns, sVersion)
                cls.ColumnsClassArea.Standard = True
                For Each xmlColumn As Xml.XmlElement In xmlColumns.SelectNodes("Column")
                    Dim col As New Column
                    XmlToPropertiesFromItemInstace(col, xmlColumn, sVersion)
                    cls.ColumnsClassArea.List.Add(col)
                Next
            End If
        End If

        ' The detail area stores only a column set, with no actions.
        Dim xmlDetailArea As Xml.XmlElement = xmlRoot.SelectSingleNode("DetailArea")
        If xmlDetailArea IsNot Nothing Then
            Dim xmlColumns As Xml.XmlElement = xmlDetailArea.SelectSingleNode("Columns")
            If xmlColumns IsNot Nothing Then
                XmlToPropertiesFromItemInstace(cls.ColumnsDetailArea, xmlColumns, sVersion)
                ' Detail columns replace the current list only when the stored set is non-standard
                ' and lists at least one Column; with Standard True or no Column children, the
                ' list already on cls is kept. This matches ClassToXml, which writes Column
                ' children only for non-standard sets.
                If cls.ColumnsDetailArea.Standard = False Then
                    If xmlColumns.SelectNodes("Column").Count > 0 Then
                        cls.ColumnsDetailArea.List.Clear()
                        For Each xmlColumn As Xml.XmlElement In xmlColumns.SelectNodes("Column")
                            Dim col As New Column
                            XmlToPropertiesFromItemInstace(col, xmlColumn, sVersion)
                            cls.ColumnsDetailArea.List.Add(col)
                        Next
                    End If
                End If
            End If
        End If

        ' The link area is read like the class area for actions and like the detail area for
        ' columns.
        Dim xmlLinkArea As Xml.XmlElement = xmlRoot.SelectSingleNode("LinkArea")
        If xmlLinkArea IsNot Nothing Then
            For Each xmlAction As Xml.XmlElement In xmlLinkArea.SelectNodes("Action")
                Dim act As Action = ActionList.GetActionByGuid(ReadNodeAttribute(xmlAction, "Guid"))
                If act IsNot Nothing Then
                    Dim ai As New ActionItem(act)
                    For Each xmlGroup As Xml.XmlElement In xmlAction.SelectNodes("Group")
                        Dim grp As Group = GroupList.GetGroupByGuid(ReadNodeAttribute(xmlGroup, "Guid"))
                        If grp IsNot Nothing Then
                            ai.Groups.Add(grp)
                        End If
                    Next
                    cls.ActionsLinkArea.Add(ai)
                End If
            Next
            Dim xmlColumns As Xml.XmlElement = xmlLinkArea.SelectSingleNode("Columns")
            If xmlColumns IsNot Nothing Then
                XmlToPropertiesFromItemInstace(cls.ColumnsLinkArea, xmlColumns, sVersion)
                ' Same replacement rule as the detail area: clear and refill only for a
                ' non-standard set with at least one stored Column.
                If cls.ColumnsLinkArea.Standard = False Then
                    If xmlColumns.SelectNodes("Column").Count > 0 Then
                        cls.ColumnsLinkArea.List.Clear()
                        For Each xmlColumn As Xml.XmlElement In xmlColumns.SelectNodes("Column")
                            Dim col As New Column
                            XmlToPropertiesFromItemInstace(col, xmlColumn, sVersion)
                            cls.ColumnsLinkArea.List.Add(col)
                        Next
                    End If
                End If
            End If
        End If

        ' A Connected entry is kept only when its Guid is in ClassList.ListGuids, compared
        ' case-insensitively; any other entry is skipped together with all its actions and
        ' columns.
        For Each xmlConnectClass As Xml.XmlElement In xmlRoot.SelectNodes("Connected")
            Dim guid = ReadNodeAttribute(xmlConnectClass, "Guid")
            If ClassList.ListGuids.Contains(guid, StringComparer.OrdinalIgnoreCase) Then
                ' The connected entry is built from this class's Guid and Name plus the stored
                ' Guid before its own properties are read over it.
                Dim cc As New ConnectedClass(cls.Guid, cls.Name, guid, "")
                XmlToPropertiesFromItemInstace(cc, xmlConnectClass, sVersion)

                For Each xmlAction As Xml.XmlElement In xmlConnectClass.SelectNodes("Action")
                    Dim act As Action = ActionList.GetActionByGuid(ReadNodeAttribute(xmlAction, "Guid"))
                    If act IsNot Nothing Then
                        Dim ai As New ActionItem(act)
                        For Each xmlGroup As Xml.XmlElement In xmlAction.SelectNodes("Group")
                            Dim grp As Group = GroupList.GetGroupByGuid(ReadNodeAttribute(xmlGroup, "Guid"))
                            If grp IsNot Nothing Then
                                ai.Groups.Add(grp)
                            End If
                        Next
                        cc.Actions.Add(ai)
                    End If
                Next
                ' ConnectionAddAction falls back to the special action only when the element is
                ' absent. ClassToXml always writes it (with Guid "" when unset), so the fallback
                ' applies only to XML written without that element, while an empty Guid gives
                ' Nothing.
                cc.ConnectionAddAction = ActionFromXmlElement(xmlConnectClass.SelectSingleNode("ConnectionAddAction"), SpecialActionEnum.ConnectionAddAction)
                cc.DoubleclickAction = ActionFromXmlElement(xmlConnectClass.SelectSingleNode("DoubleclickAction"))
                Dim xmlConnectColumns As Xml.XmlElement = xmlConnectClass.SelectSingleNode("Columns")
                If xmlConnectColumns IsNot Nothing Then
                    ' Connected columns are appended whatever Standard says; on save, a standard
                    ' set keeps only columns whose Attribute is above zero, so a reload restores
                    ' just those.
                    XmlToPropertiesFromItemInstace(cc.Columns, xmlConnectColumns, sVersion)
                    For Each xmlConnectColumn As Xml.XmlElement In xmlConnectColumns.SelectNodes("Column")
                        Dim col As New Column
                        XmlToPropertiesFromItemInstace(col, xmlConnectColumn, sVersion)
                        cc.Columns.List.Add(col)
                    Next
                End If
                ' ColumnAutorefresh is set to True only after the connected entry's columns are
                ' loaded, and the class's own flag is set the same way after everything else.
                cc.ColumnAutorefresh = True
                cls.ConnectedClasses.Add(cc)
            End If
        Next
        ' Structured groups form a three-level tree: the group, its member classes, and each
        ' member's columns, all keyed by Guid attributes rather than resolved against a list.
        For Each xmlStructured As Xml.XmlElement In xmlRoot.SelectNodes("Structured")
            Dim guid = ReadNodeAttribute(xmlStructured, "Guid")
            Dim s As New StructuredClass(guid, "", cls.Guid)
            XmlToPropertiesFromItemInstace(s, xmlStructured, sVersion)
            cls.StructuredClasses.Add(s)
            For Each XmlStructuredClass As Xml.XmlElement In xmlStructured.SelectNodes("StructuredClass")
                Dim guidClass = ReadNodeAttribute(XmlStructuredClass, "Guid")
                ' IsMain is True only when the attribute reads "True" in any letter case; a
                ' missing attribute gives "" and therefore False, which matches the
                ' Boolean.TrueString and FalseString values ClassToXml writes.
                Dim isMainClass = ReadNodeAttribute(XmlStructuredClass, "IsMain").Equals(Boolean.TrueString, StringComparison.OrdinalIgnoreCase)
                Dim sc As New StructuredClassItem(guidClass, isMainClass)
                XmlToPropertiesFromItemInstace(sc, XmlStructuredClass, sVersion)
                s.Classes.Add(sc)
                ' Column children of a structured class carry their own Guid attribute plus
                ' property elements, read back into StructuredClassColumn items in document order.
                For Each xmlColumn As Xml.XmlElement In XmlStructuredClass.SelectNodes("Column")
                    Dim guidColumn = ReadNodeAttribute(xmlColumn, "Guid")
                    Dim scc As New StructuredClassColumn(guidColumn)
                    XmlToPropertiesFromItemInstace(scc, xmlColumn, sVersion)
                    sc.Columns.Add(scc)
                Next
            Next
        Next
        cls.ColumnAutorefresh = True

        Return True
    End Function

    ''' <summary>
    ''' Serializes a class into the layout XmlToClass reads: Data, Datasource, ClassArea, DetailArea
    ''' and LinkArea once each, then one Connected element per connected class and one Structured
    ''' element per structured group. References to actions, groups, datasources and classes are
    ''' written as Guid attributes only.
    ''' </summary>
    Friend Shared Function ClassToXml(ByVal cls As [Class]) As String
        Dim XmlDoc As New Xml.XmlDocument
        Dim xmlDeclaration As Xml.XmlDeclaration = XmlDoc.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
        Dim xmlRoot As Xml.XmlElement = XmlDoc.CreateElement(CRootNode)
        ' Culture records the writer's UI culture; no reader in this class reads it back.
        xmlRoot.SetAttribute("Culture", System.Threading.Thread.CurrentThread.CurrentUICulture.Name)
        xmlRoot.SetAttribute("Version", CVersion)
        ' DocumentElement is still Nothing at this point, so InsertBefore with a Nothing reference
        ' node appends the declaration as the first child, and the root appended next follows it.
        XmlDoc.InsertBefore(xmlDeclaration, XmlDoc.DocumentElement)
        XmlDoc.AppendChild(xmlRoot)

        Dim xmlData As Xml.XmlElement = XmlDoc.CreateElement("Data")
        PropertiesFromItemInstaceToXml(cls, XmlDoc, xmlData)
        xmlRoot.AppendChild(xmlData)
        ' Double-click actions are written as empty elements holding only the action Guid, or Guid
        ' "" when unset, through ActionToXmlElement.
        ActionToXmlElement(cls.DoubleclickActionClassArea, "DoubleclickActionClassArea", XmlDoc, xmlData)
        ActionToXmlElement(cls.DoubleclickActionLinkArea, "DoubleclickActionLinkArea", XmlDoc, xmlData)

        Dim xmlDatasource As Xml.XmlElement = XmlDoc.CreateElement("Datasource")
        ' cls.Datasource itself must not be Nothing here; its Instance is optional and is written
        ' as its IViewBox Guid, the key that XmlToClass passes to
        ' DatasourceList.GetDatasourceByGuid.
        If cls.Datasource.Instance Is Nothing Then
            xmlDatasource.SetAttribute("Guid", "")
        Else
            xmlDatasource.SetAttribute("Guid", CType(cls.Datasource.Instance, IViewBox).Guid)
        End If
        PropertiesFromItemInstaceToXml(cls.Datasource, XmlDoc, xmlDatasource)
        xmlRoot.AppendChild(xmlDatasource)
        Dim xmlClassArea As Xml.XmlElement = XmlDoc.CreateElement("ClassArea")
        ' Only the action Guid and its group Guids are stored; the reader resolves them through
        ' ActionList and GroupList.
        For Each ai As ActionItem In cls.ActionsClassArea
            Dim xmlAction As Xml.XmlElement = XmlDoc.CreateElement("Action")
            xmlAction.SetAttribute("Guid", ai.Action.Guid)
            For Each grp As Group In ai.Groups
                Dim xmlGroup As Xml.XmlElement = XmlDoc.CreateElement("Group")
                xmlGroup.SetAttribute("Guid", grp.Guid)
                xmlAction.AppendChild(xmlGroup)
            Next
            xmlClassArea.AppendChild(xmlAction)
        Next
        ' The class-area Columns element and all its Column children are always written, although
        ' the reader then forces Standard to True.
        Dim xmlColumns As Xml.XmlElement = XmlDoc.CreateElement("Columns")
        PropertiesFromItemInstaceToXml(cls.ColumnsClassArea, XmlDoc, xmlColumns)
        For Each col As Column In cls.ColumnsClassArea.List
            Dim xmlColumn As Xml.XmlElement = XmlDoc.CreateElement("Column")
            PropertiesFromItemInstaceToXml(col, XmlDoc, xmlColumn)
            xmlColumns.AppendChild(xmlColumn)
        Next
        xmlClassArea.AppendChild(xmlColumns)
        xmlRoot.AppendChild(xmlClassArea)

        Dim xmlDetailArea As Xml.XmlElement = XmlDoc.CreateElement("DetailArea")
        Dim xmlDetailColumns As Xml.XmlElement = XmlDoc.CreateElement("Columns")
        PropertiesFromItemInstaceToXml(cls.ColumnsDetailArea, XmlDoc, xmlDetailColumns)
        ' Column children are written only for a non-standard detail set, so a standard set
        ' round-trips as just its Columns properties.
        If cls.ColumnsDetailArea.Standard = False Then
            For Each col As Column In cls.ColumnsDetailArea.List
                Dim xmlColumn As Xml.XmlElement = XmlDoc.CreateElement("Column")
                PropertiesFromItemInstaceToXml(col, XmlDoc, xmlColumn)
                xmlDetailColumns.AppendChild(xmlColumn)
            Next
        End If
        xmlDetailArea.AppendChild(xmlDetailColumns)
        xmlRoot.AppendChild(xmlDetailArea)

        Dim xmlLinkArea As Xml.XmlElement = XmlDoc.CreateElement("LinkArea")
        For Each ai As ActionItem In cls.ActionsLinkArea
            Dim xmlAction As Xml.XmlElement = XmlDoc.CreateElement("Action")
            xmlAction.SetAttribute("Guid", ai.Action.Guid)
            For Each grp As Group In ai.Groups
                Dim xmlGroup As Xml.XmlElement = XmlDoc.CreateElement("Group")
                xmlGroup.SetAttribute("Guid", grp.Guid)
                xmlAction.AppendChild(xmlGroup)
            Next
            xmlLinkArea.AppendChild(xmlAction)
        Next
        Dim xmlLinkColumns As Xml.XmlElement = XmlDoc.CreateElement("Columns")
        PropertiesFromItemInstaceToXml(cls.ColumnsLinkArea, XmlDoc, xmlLinkColumns)
        ' Same rule as the detail area: a standard link column set is stored without Column
        ' children.
        If cls.ColumnsLinkArea.Standard = False Then
            For Each col As Column In cls.ColumnsLinkArea.List
                Dim xmlColumn As Xml.XmlElement = XmlDoc.CreateElement("Column")
                PropertiesFromItemInstaceToXml(col, XmlDoc, xmlColumn)
                xmlLinkColumns.AppendChild(xmlColumn)
            Next
        End If
        xmlLinkArea.AppendChild(xmlLinkColumns)
        xmlRoot.AppendChild(xmlLinkArea)


        For Each cc As ConnectedClass In cls.ConnectedClasses
            Dim xmlConnectClass As Xml.XmlElement = XmlDoc.CreateElement("Connected")
            PropertiesFromItemInstaceToXml(cc, XmlDoc, xmlConnectClass)
            ' The Guid attribute is what XmlToClass checks against ClassList; the connected
            ' class's properties go in as child elements beside it.
            xmlConnectClass.SetAttribute("Guid", cc.Guid)
            For Each ai As ActionItem In cc.Actions
                Dim xmlAction As Xml.XmlElement = XmlDoc.CreateElement("Action")
                xmlAction.SetAttribute("Guid", ai.Action.Guid)
                For Each grp As Group In ai.Groups
                    Dim xmlGroup As Xml.XmlElement = XmlDoc.CreateElement("Group")
                    xmlGroup.SetAttribute("Guid", grp.Guid)
                    xmlAction.AppendChild(xmlGroup)
                Next
                xmlConnectClass.AppendChild(xmlAction)
            Next
            ActionToXmlElement(cc.ConnectionAddAction, "ConnectionAddAction", XmlDoc, xmlConnectClass)
            ActionToXmlElement(cc.DoubleclickAction, "DoubleclickAction", XmlDoc, xmlConnectClass)

            Dim xmlConnectColumns As Xml.XmlElement = XmlDoc.CreateElement("Columns")
            PropertiesFromItemInstaceToXml(cc.Columns, XmlDoc, xmlConnectColumns)
            ' For a standard connected set, only columns with Attribute above zero are saved; e.g.
            ' of three columns with Attribute 0, 2 and 0, only the middle one is written. A
            ' non-standard set writes every column.
            If cc.Columns.Standard Then
                For Each col As Column In cc.Columns.List.Where(Function(c) c.Attribute > 0)
                    Dim xmlColumn As Xml.XmlElement = XmlDoc.CreateElement("Column")
                    PropertiesFromItemInstaceToXml(col, XmlDoc, xmlColumn)
                    xmlConnectColumns.AppendChild(xmlColumn)
                Next
            Else
                For Each col As Column In cc.Columns.List
                    Dim xmlColumn As Xml.XmlElement = XmlDoc.CreateElement("Column")
                    PropertiesFromItemInstaceToXml(col, XmlDoc, xmlColumn)
                    xmlConnectColumns.AppendChild(xmlColumn)
                Next
            End If
            xmlConnectClass.AppendChild(xmlConnectColumns)
            xmlRoot.AppendChild(xmlConnectClass)
        Next
        For Each ClassStructured As StructuredClass In cls.StructuredClasses
            Dim xmlStructured As Xml.XmlElement = XmlDoc.CreateElement("Structured")
            PropertiesFromItemInstaceToXml(ClassStructured, XmlDoc, xmlStructured)
            xmlStructured.SetAttribute("Guid", ClassStructured.Guid)
            For Each c As StructuredClassItem In ClassStructured.Classes
                Dim xmlStructuredClass As Xml.XmlElement = XmlDoc.CreateElement("StructuredClass")
                xmlStructuredClass.SetAttribute("Guid", c.Guid)
                ' IsMain is written as Boolean.TrueString or FalseString, which XmlToClass
                ' compares case-insensitively.
                xmlStructuredClass.SetAttribute("IsMain", If(c.IsMainClass, Boolean.TrueString, Boolean.FalseString))
                PropertiesFromItemInstaceToXml(c, XmlDoc, xmlStructuredClass)
                xmlStructured.AppendChild(xmlStructuredClass)
                For Each sc As StructuredClassColumn In c.Columns
                    Dim xmlColumn As Xml.XmlElement = XmlDoc.CreateElement("Column")
                    xmlColumn.SetAttribute("Guid", sc.Guid)
                    PropertiesFromItemInstaceToXml(sc, XmlDoc, xmlColumn)
                    xmlStructuredClass.AppendChild(xmlColumn)
                Next
            Next
            xmlRoot.AppendChild(xmlStructured)
        Next

        ' InnerXml of the document includes the XML declaration ahead of the ViewBox root.
        Return XmlDoc.InnerXml
    End Function

#End Region

#Region "Datasource"

    '-----------------------------------------------------------------------
    ' Datasource
    '-----------------------------------------------------------------------
    Friend Shared Function XmlToDatasource(ByVal xmlText As String, ByRef datasource As IDatasource) As Boolean
        ' Loads a datasource from a ViewBox document. When datasource is Nothing, the concrete
        ' type is created from the Data element's Type attribute, as written by DatasourceToXml;
        ' when an instance is passed, Type is ignored and that instance's properties are
        ' overwritten in place.
        Dim XmlDoc As New Xml.XmlDocument
        Try
            XmlDoc.LoadXml(xmlText)
        Catch ex As Exception
            MsgBox(My.Resources.Language.Msg_ErrorCreateXml & " (Datasource)" & vbCrLf & vbCrLf & ex.Message, vbCritical + vbOKOnly, My.Resources.Language.Global_Title)
            Return False
        End Try

        Dim sVersion As String = ""
        Dim xmlRoot As Xml.XmlElement
        Try
            Dim xmlnode As Xml.XmlNodeList = XmlDoc.SelectNodes(CRootNode)
            If xmlnode.Count > 0 Then
                xmlRoot = xmlnode.Item(0)
                sVersion = ReadNodeAttribute(xmlRoot, "Version", "1")
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
        Dim xmlData As Xml.XmlElement = xmlRoot.SelectSingleNode("Data")
        If xmlData IsNot Nothing Then
            If datasource Is Nothing Then
                Dim typename As String = ReadNodeAttribute(xmlData, "Type")
                ' The older full type name is mapped to the current DatabaseSql type, so documents
                ' written under that name still create an instance.
                If typename.Equals("ViewBox.Lib.DatabaseSql") Then
                    typename = GetType(DatabaseSql).FullName
                End If
                datasource = ViewBoxList.CreateDatabaseByTypename(typename)
                ' A type name the factory cannot create makes it return Nothing, and the load
                ' fails without a message.
                If datasource Is Nothing Then
                    Return False
                End If
            End If
            XmlToPropertiesFromItemInstace(datasource, xmlData, sVersion)
        Else
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Writes the datasource's properties under Data, together with a Type attribute holding the
    ''' runtime type's full name, so XmlToDatasource can recreate the same concrete class.
    ''' </summary>
    Friend Shared Function DatasourceToXml(ByVal datasource As IDatasource) As String
        Dim XmlDoc As New Xml.XmlDocument
        Dim xmlDeclaration As Xml.XmlDeclaration = XmlDoc.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
        Dim xmlRoot As Xml.XmlElement = XmlDoc.CreateElement(CRootNode)
        xmlRoot.SetAttribute("Culture", System.Threading.Thread.CurrentThread.CurrentUICulture.Name)
        xmlRoot.SetAttribute("Version", CVersion)
        XmlDoc.InsertBefore(xmlDeclaration, XmlDoc.DocumentElement)
        XmlDoc.AppendChild(xmlRoot)
        Dim xmlData As Xml.XmlElement = XmlDoc.CreateElement("Data")
        xmlData.SetAttribute("Type", datasource.GetType.ToString)
        PropertiesFromItemInstaceToXml(datasource, XmlDoc, xmlData)
        xmlRoot.AppendChild(xmlData)
        Return XmlDoc.InnerXml
    End Function

#End Region

#Region "Action"

    '-----------------------------------------------------------------------
    ' Action
    '-----------------------------------------------------------------------
    Friend Shared Function XmlToAction(ByVal xmlText As String, ByRef action As Action, ByRef changed As Boolean) As Boolean
        ' Loads an action. changed is reset to False first and becomes True only when an inline
        ' job was moved out to a file, which tells the caller the loaded action now differs from
        ' the text it came from.
        Dim XmlDoc As New Xml.XmlDocument
        changed = False
        Try
            XmlDoc.LoadXml(xmlText)
        Catch ex As Exception
            MsgBox(My.Resources.Language.Msg_ErrorCreateXml & " (Action)" & vbCrLf & vbCrLf & ex.Message, vbCritical + vbOKOnly, My.Resources.Language.Global_Title)
            Return False
        End Try

        Dim sVersion As String = ""
        Dim xmlRoot As Xml.XmlElement
        Try
            Dim xmlnode As Xml.XmlNodeList = XmlDoc.SelectNodes(CRootNode)
            If xmlnode.Count > 0 Then
                xmlRoot = xmlnode.Item(0)
                sVersion = ReadNodeAttribute(xmlRoot, "Version", "1")
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
        Dim xmlData As Xml.XmlElement = xmlRoot.SelectSingleNode("Data")
        If xmlData Is Nothing Then
            Return False
        End If

        If action Is Nothing Then action = New Action
        XmlToPropertiesFromItemInstace(action, xmlData, sVersion)
        ' Path.GetDirectoryName serves only as a test: when it throws for the Job text, Job is
        ' treated as inline XML rather than as a file path.
        If Not String.IsNullOrEmpty(action.Job) Then
            Try
                System.IO.Path.GetDirectoryName(action.Job)
            Catch ex As Exception
                Dim xml As New Xml.XmlDocument
                Try
                    ' The inline job is saved next to the running assembly as the action name plus
                    ' ".dpsjob", e.g. an action named Print gives Print.dpsjob in that folder, and
                    ' Job is rewritten to that full path. If the text is not valid XML or cannot
                    ' be saved, Job stays as loaded, changed stays False, and the method still
                    ' returns True.
                    xml.LoadXml(action.Job)
                    Dim filename As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location), action.Name & ".dpsjob")
                    xml.Save(filename)
                    action.Job = filename
                    changed = True
                Catch exc As Exception

                End Try
            End Try

        End If
        Return True
    End Function

    ''' <summary>
    ''' Writes only the action's own properties under Data; whatever Job holds, an inline text or a
    ''' file path, is stored as is.
    ''' </summary>
    Friend Shared Function ActionToXml(ByVal action As Action) As String
        Dim XmlDoc As New Xml.XmlDocument
        Dim xmlDeclaration As Xml.XmlDeclaration = XmlDoc.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
        Dim xmlRoot As Xml.XmlElement = XmlDoc.CreateElement(CRootNode)
        xmlRoot.SetAttribute("Culture", System.Threading.Thread.CurrentThread.CurrentUICulture.Name)
        xmlRoot.SetAttribute("Version", CVersion)
        XmlDoc.InsertBefore(xmlDeclaration, XmlDoc.DocumentElement)
        XmlDoc.AppendChild(xmlRoot)
        Dim xmlData As Xml.XmlElement = XmlDoc.CreateElement("Data")
        PropertiesFromItemInstaceToXml(action, XmlDoc, xmlData)
        xmlRoot.AppendChild(xmlData)
        Return XmlDoc.InnerXml
    End Function

    ''' <summary>
    ''' Same envelope handling as the other single-object readers: ActionsSettings is created when
    ''' Nothing, and a missing Data element returns False.
    ''' </summary>
    Friend Shared Function XmlToActionsSettings(ByVal xmlText As String, ByRef actionsSettings As ActionsSettings) As Boolean
        Dim XmlDoc As New Xml.XmlDocument
        Try
            XmlDoc.LoadXml(xmlText)
        Catch ex As Exception
            MsgBox(My.Resources.Language.Msg_ErrorCreateXml & " (ActionsSettings)" & vbCrLf & vbCrLf & ex.Message, vbCritical + vbOKOnly, My.Resources.Language.Global_Title)
            Return False
        End Try

        Dim sVersion As String = ""
        Dim xmlRoot As Xml.XmlElement
        Try
            Dim xmlnode As Xml.XmlNodeList = XmlDoc.SelectNodes(CRootNode)
            If xmlnode.Count > 0 Then
                xmlRoot = xmlnode.Item(0)
                sVersion = ReadNodeAttribute(xmlRoot, "Version", "1")
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
        Dim xmlData As Xml.XmlElement = xmlRoot.SelectSingleNode("Data")
        If xmlData IsNot Nothing Then
            If actionsSettings Is Nothing Then actionsSettings = New ActionsSettings
            XmlToPropertiesFromItemInstace(actionsSettings, xmlData, sVersion)
        Else
            Return False
        End If
        Return True
    End Function

    Friend Shared Function ActionsSettingsToXml(ByVal actionsSettings As ActionsSettings) As String
        Dim XmlDoc As New Xml.XmlDocument
        Dim xmlDeclaration As Xml.XmlDeclaration = XmlDoc.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
        Dim xmlRoot As Xml.XmlElement = XmlDoc.CreateElement(CRootNode)
        xmlRoot.SetAttribute("Culture", System.Threading.Thread.CurrentThread.CurrentUICulture.Name)
        xmlRoot.SetAttribute("Version", CVersion)
        XmlDoc.InsertBefore(xmlDeclaration, XmlDoc.DocumentElement)
        XmlDoc.AppendChild(xmlRoot)
        Dim xmlData As Xml.XmlElement = XmlDoc.CreateElement("Data")
        PropertiesFromItemInstaceToXml(actionsSettings, XmlDoc, xmlData)
        xmlRoot.AppendChild(xmlData)
        Return XmlDoc.InnerXml
    End Function

#End Region

#Region "Icon"

    '-----------------------------------------------------------------------
    ' Icon
    '-----------------------------------------------------------------------
    Friend Shared Function XmlToIcon(ByVal xmlText As String, ByRef icon As Icon) As Boolean
        ' Reads an Icon through the shared property reader; image-typed properties, if any, come
        ' back from base64 through the Bitmap and Svg branches of that reader.
        Dim XmlDoc As New Xml.XmlDocument
        Try
            XmlDoc.LoadXml(xmlText)
        Catch ex As Exception
            MsgBox(My.Resources.Language.Msg_ErrorCreateXml & " (Icon)" & vbCrLf & vbCrLf & ex.Message, vbCritical + vbOKOnly, My.Resources.Language.Global_Title)
            Return False
        End Try

        Dim sVersion As String = ""
        Dim xmlRoot As Xml.XmlElement
        Try
            Dim xmlnode As Xml.XmlNodeList = XmlDoc.SelectNodes(CRootNode)
            If xmlnode.Count > 0 Then
                xmlRoot = xmlnode.Item(0)
                sVersion = ReadNodeAttribute(xmlRoot, "Version", "1")
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
        Dim xmlData As Xml.XmlElement = xmlRoot.SelectSingleNode("Data")
        If xmlData IsNot Nothing Then
            If icon Is Nothing Then icon = New Icon
            XmlToPropertiesFromItemInstace(icon, xmlData, sVersion)
        Else
            Return False
        End If
        Return True
    End Function

    Friend Shared Function IconToXml(ByVal icon As Icon) As String
        Dim XmlDoc As New Xml.XmlDocument
        Dim xmlDeclaration As Xml.XmlDeclaration = XmlDoc.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
        Dim xmlRoot As Xml.XmlElement = XmlDoc.CreateElement(CRootNode)
        xmlRoot.SetAttribute("Culture", System.Threading.Thread.CurrentThread.CurrentUICulture.Name)
        xmlRoot.SetAttribute("Version", CVersion)
        XmlDoc.InsertBefore(xmlDeclaration, XmlDoc.DocumentElement)
        XmlDoc.AppendChild(xmlRoot)

        Dim xmlData As Xml.XmlElement = XmlDoc.CreateElement("Data")
        PropertiesFromItemInstaceToXml(icon, XmlDoc, xmlData)
        xmlRoot.AppendChild(xmlData)

        Return XmlDoc.InnerXml
    End Function

#End Region

#Region "User"

    '-----------------------------------------------------------------------
    ' User
    '-----------------------------------------------------------------------
    Friend Shared Function XmlToUser(ByVal xmlText As String, ByRef usr As User) As Boolean
        ' Loads a user from Data and then resolves its group memberships.
        Dim XmlDoc As New Xml.XmlDocument
        Try
            XmlDoc.LoadXml(xmlText)
        Catch ex As Exception
            MsgBox(My.Resources.Language.Msg_ErrorCreateXml & " (User)" & vbCrLf & vbCrLf & ex.Message, vbCritical + vbOKOnly, My.Resources.Language.Global_Title)
            Return False
        End Try

        Dim sVersion As String = ""
        Dim xmlRoot As Xml.XmlElement
        Try
            Dim xmlnode As Xml.XmlNodeList = XmlDoc.SelectNodes(CRootNode)
            If xmlnode.Count > 0 Then
                xmlRoot = xmlnode.Item(0)
                sVersion = ReadNodeAttribute(xmlRoot, "Version", "1")
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
        Dim xmlData As Xml.XmlElement = xmlRoot.SelectSingleNode("Data")
        If xmlData IsNot Nothing Then
            If usr Is Nothing Then usr = New User
            XmlToPropertiesFromItemInstace(usr, xmlData, sVersion)
        Else
            Return False
        End If
        ' Group memberships are read after the Data properties and appended to usr.Groups; Guids
        ' that GroupList cannot resolve are skipped, and an absent Groups element leaves the list
        ' untouched.
        Dim xmlGroups As Xml.XmlElement = xmlRoot.SelectSingleNode("Groups")
        If xmlGroups IsNot Nothing Then
            For Each xmlGroup As Xml.XmlElement In xmlGroups.SelectNodes("Group")
                Dim grp As Group = GroupList.GetGroupByGuid(ReadNodeAttribute(xmlGroup, "Guid"))
                If grp IsNot Nothing Then
                    usr.Groups.Add(grp)
                End If
            Next
        End If
        Return True
    End Function

    Friend Shared Function UserToXml(ByVal usr As User) As String
        Dim XmlDoc As New Xml.XmlDocument
        Dim xmlDeclaration As Xml.XmlDeclaration = XmlDoc.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
        Dim xmlRoot As Xml.XmlElement = XmlDoc.CreateElement(CRootNode)
        xmlRoot.SetAttribute("Culture", System.Threading.Thread.CurrentThread.CurrentUICulture.Name)
        xmlRoot.SetAttribute("Version", CVersion)
        XmlDoc.InsertBefore(xmlDeclaration, XmlDoc.DocumentElement)
        XmlDoc.AppendChild(xmlRoot)

        Dim xmlData As Xml.XmlElement = XmlDoc.CreateElement("Data")
        PropertiesFromItemInstaceToXml(usr, XmlDoc, xmlData)
        xmlRoot.AppendChild(xmlData)

        ' The Groups element is always written, empty when the user belongs to no group.
        Dim xmlGroups As Xml.XmlElement = XmlDoc.CreateElement("Groups")
        For Each grp As Group In usr.Groups
            Dim xmlGroup As Xml.XmlElement = XmlDoc.CreateElement("Group")
            xmlGroup.SetAttribute("Guid", grp.Guid)
            xmlGroups.AppendChild(xmlGroup)
        Next
        xmlRoot.AppendChild(xmlGroups)
        Return XmlDoc.InnerXml
    End Function

#End Region


#Region "GROUPS"

    '-----------------------------------------------------------------------
    ' Gruppen
    '-----------------------------------------------------------------------
    Friend Shared Function XmlToGroup(ByVal xmlText As String, ByRef grp As Group) As Boolean
        ' A group needs only its Data properties; it is created when Nothing and filled in place
        ' otherwise.
        Dim XmlDoc As New Xml.XmlDocument
        Try
            XmlDoc.LoadXml(xmlText)
        Catch ex As Exception
            MsgBox(My.Resources.Language.Msg_ErrorCreateXml & " (Group)" & vbCrLf & vbCrLf & ex.Message, vbCritical + vbOKOnly, My.Resources.Language.Global_Title)
            Return False
        End Try

        Dim sVersion As String = ""
        Dim xmlRoot As Xml.XmlElement
        Try
            Dim xmlnode As Xml.XmlNodeList = XmlDoc.SelectNodes(CRootNode)
            If xmlnode.Count > 0 Then
                xmlRoot = xmlnode.Item(0)
                sVersion = ReadNodeAttribute(xmlRoot, "Version", "1")
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
        Dim xmlData As Xml.XmlElement = xmlRoot.SelectSingleNode("Data")
        If xmlData IsNot Nothing Then
            If grp Is Nothing Then grp = New Group
            XmlToPropertiesFromItemInstace(grp, xmlData, sVersion)
        Else
            Return False
        End If
        Return True
    End Function

    Friend Shared Function GroupToXml(ByVal grp As Group) As String
        Dim XmlDoc As New Xml.XmlDocument
        Dim xmlDeclaration As Xml.XmlDeclaration = XmlDoc.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
        Dim xmlRoot As Xml.XmlElement = XmlDoc.CreateElement(CRootNode)
        xmlRoot.SetAttribute("Culture", System.Threading.Thread.CurrentThread.CurrentUICulture.Name)
        xmlRoot.SetAttribute("Version", CVersion)
        XmlDoc.InsertBefore(xmlDeclaration, XmlDoc.DocumentElement)
        XmlDoc.AppendChild(xmlRoot)

        Dim xmlData As Xml.XmlElement = XmlDoc.CreateElement("Data")
        PropertiesFromItemInstaceToXml(grp, XmlDoc, xmlData)
        xmlRoot.AppendChild(xmlData)

        Return XmlDoc.InnerXml
    End Function

#End Region

#Region "Export"

    '-----------------------------------------------------------------------
    ' Export Item
    '-----------------------------------------------------------------------
    Friend Shared Function ExportItemsToXml(ByVal lst As List(Of ExportItem)) As String
        ' Bundles already serialized items into one document. Each item becomes an element named
        ' after its Type, with GUID and Name attributes and its XML text inside a CDATA section,
        ' so the nested markup is not parsed as part of the outer document. Type must be a valid
        ' XML element name, since CreateElement rejects anything else.
        Dim XmlDoc As New Xml.XmlDocument
        Dim xmlDeclaration As Xml.XmlDeclaration = XmlDoc.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
        Dim xmlRoot As Xml.XmlElement = XmlDoc.CreateElement(CRootNode)
        xmlRoot.SetAttribute("Culture", System.Threading.Thread.CurrentThread.CurrentUICulture.Name)
        xmlRoot.SetAttribute("Version", CVersion)
        XmlDoc.InsertBefore(xmlDeclaration, XmlDoc.DocumentElement)
        XmlDoc.AppendChild(xmlRoot)

        Dim xmlExports As Xml.XmlElement = XmlDoc.CreateElement("Exports")
        For Each e As ExportItem In lst
            Dim xmlE As Xml.XmlElement = XmlDoc.CreateElement(e.Type)
            xmlE.SetAttribute("GUID", e.Guid)
            xmlE.SetAttribute("Name", e.Name)
            Dim xmlcd As Xml.XmlCDataSection = XmlDoc.CreateCDataSection(e.Xml)
            xmlE.AppendChild(xmlcd)
            xmlExports.AppendChild(xmlE)
        Next
        xmlRoot.AppendChild(xmlExports)
        Return XmlDoc.InnerXml
    End Function

    ''' <summary>
    ''' Reads an export bundle into lst, creating it when Nothing and appending otherwise; no
    ''' Version is read. lst is created before the root check, so it may exist even when False is
    ''' returned.
    ''' </summary>
    Friend Shared Function XmlToExportItems(ByVal xmlText As String, ByRef lst As List(Of ExportItem)) As Boolean
        Dim XmlDoc As New Xml.XmlDocument
        Try
            XmlDoc.LoadXml(xmlText)
        Catch ex As Exception
            MsgBox(My.Resources.Language.Msg_ErrorCreateXml & " (Import)" & vbCrLf & vbCrLf & ex.Message, vbCritical + vbOKOnly, My.Resources.Language.Global_Title)
            Return False
        End Try

        If lst Is Nothing Then lst = New List(Of ExportItem)
        Dim xmlRoot As Xml.XmlElement
        Try
            Dim xmlnode As Xml.XmlNodeList = XmlDoc.SelectNodes(CRootNode)
            If xmlnode.Count > 0 Then
                xmlRoot = xmlnode.Item(0)
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
        Dim xmlExports As Xml.XmlElement = xmlRoot.SelectSingleNode("Exports")
        If xmlExports IsNot Nothing Then
            ' Every child of Exports is taken as one item. Its element name becomes the type and
            ' its first child is read as the CDATA payload, e.g. <Item GUID="g"
            ' Name="n"><![CDATA[…]]></Item> gives ExportItem("Item", "g", "n", …).
            For Each xmlExport As Xml.XmlElement In xmlExports.ChildNodes
                Dim type As String = xmlExport.Name
                Dim guid As String = xmlExport.GetAttribute("GUID")
                Dim itemname As String = xmlExport.GetAttribute("Name")
                ' The cast expects the CDATA section written by ExportItemsToXml as the element's
                ' first child.
                Dim xmlitem As String = (CType(xmlExport.FirstChild, Xml.XmlCDataSection)).Data
                lst.Add(New ExportItem(type, guid, itemname, xmlitem))
            Next
        End If
        Return True
    End Function

#End Region

#Region "PropertieHelper"

    ''' <summary>
    ''' Flags describing how one property is stored. The values are powers of two so that
    ''' GetPropertyInfo can Or them, but the reader and writer use Select Case on the whole value,
    ''' so only a property carrying exactly one flag gets the special handling. E.g. an enum
    ''' property with a ListAttribute yields 1 Or 4 = 5 and takes the Case Else path.
    ''' </summary>
    Private Enum PropertyInfoEnum
        [Enum] = 1
        Password = 2
        List = 4
        Bitmap = 8
        Ignore = 16
        Type = 32
        Svg = 64
    End Enum


    ''' <summary>
    ''' Result of GetPropertyInfo for one property: Info holds the flags, List holds the
    ''' ListAttribute values when present, and ListIndex holds the 1-based position of the current
    ''' value in List, with 0 meaning no match or no value.
    ''' </summary>
    Private Class PropInfo
        Property Info As PropertyInfoEnum = 0
        Property List As List(Of String)
        Property ListIndex As Integer = 0
    End Class

    ''' <summary>
    ''' Fills itemInstace from the child elements of prop that are named after its public
    ''' properties. Properties that cannot be written or that carry IgnoreSaveAttribute are skipped;
    ''' generic lists are rebuilt from repeated elements; everything else is parsed from one child's
    ''' text according to GetPropertyInfo. A property with no matching element, or with empty text,
    ''' keeps its current value, so a value saved as Nothing (an empty element) never clears
    ''' anything. version is only passed down to nested calls.
    ''' </summary>
    Private Overloads Shared Sub XmlToPropertiesFromItemInstace(ByVal itemInstace As Object, ByVal prop As Xml.XmlElement, ByVal version As String)
        Dim pis() As Reflection.PropertyInfo = itemInstace.GetType.GetProperties()
        Dim i As Integer
        Dim pi As Reflection.PropertyInfo
        For i = 0 To pis.Length - 1
            pi = pis(i)
            If pi.CanWrite Then
                If pi.GetCustomAttributes(GetType(IgnoreSaveAttribute), False).Count = 0 Then
                    ' A generic IList property is rebuilt as a new instance of the property's
                    ' type, which needs a parameterless constructor, from every child element
                    ' bearing the property's name; e.g. three such children give three entries.
                    If GetType(System.Collections.IList).IsAssignableFrom(pi.PropertyType) AndAlso pi.PropertyType.IsGenericType Then
                        Dim listType As Type = pi.PropertyType
                        Dim list = Activator.CreateInstance(listType)
                        For Each node As Xml.XmlElement In prop.SelectNodes(pi.Name)
                            Dim itemType = listType.GetGenericArguments()(0)
                            Dim obj As Object = Nothing
                            Dim sValue As String
                            ' Item types that are neither sealed nor abstract are created and
                            ' filled recursively from the element's own children. Sealed types,
                            ' which include String and every value type, are parsed from the
                            ' element's text instead.
                            If Not itemType.IsSealed And Not itemType.IsAbstract Then
                                obj = Activator.CreateInstance(itemType)
                                XmlToPropertiesFromItemInstace(obj, node, version)
                            Else
                                sValue = node.InnerText
                                ' The storage flags here come from the list property itself, its
                                ' type and its attributes, not from the item type.
                                Dim propInfo As PropInfo = GetPropertyInfo(pi, sValue)
                                Select Case propInfo.Info
                                    Case PropertyInfoEnum.Enum
                                        If IsNumeric(sValue) Then
                                            obj = [Enum].Parse(pi.PropertyType, sValue)
                                        Else
                                            obj = CType([Enum].Parse(pi.PropertyType.UnderlyingSystemType, sValue), [System].Enum)
                                        End If
                                    Case PropertyInfoEnum.Password
                                        obj = Convert.ChangeType(Crypto.Decrypt(sValue, CPasswordKey), itemType, System.Globalization.CultureInfo.InvariantCulture)
                                    Case PropertyInfoEnum.List
                                        ' Same Index lookup as in the scalar branch below, but
                                        ' reading the Index attribute of the first element with
                                        ' the property's name.
                                        If propInfo.ListIndex = 0 Then
                                            Dim nIndex As Integer = CInt(ReadNodeTextAttribute(node, pi.Name, "Index", "0"))
                                            If nIndex > 0 Then sValue = GetString(propInfo.List(nIndex - 1), itemInstace)
                                        End If
                                        obj = Convert.ChangeType(sValue, itemType, System.Globalization.CultureInfo.InvariantCulture)
                                    Case PropertyInfoEnum.Bitmap
                                        Dim ms As New IO.MemoryStream(Convert.FromBase64String(sValue))
                                        obj = New Bitmap(ms)
                                    Case PropertyInfoEnum.Ignore
                                    Case PropertyInfoEnum.Type
                                    Case Else
                                        obj = ConvertToPropType(sValue, itemType)
                                End Select
                            End If
                            list.add(obj)
                        Next
                        Try
                            ' The new list is assigned only when at least one entry was read, so a
                            ' missing set keeps the list already on the object. ConvertToPropType
                            ' hands the list back as is because it already has the property's
                            ' type, and any exception here leaves the property as it was.
                            If list.count > 0 Then
                                pi.SetValue(itemInstace, ConvertToPropType(list, pi.PropertyType), Nothing)
                            End If
                        Catch ex As Exception
                        End Try
                    Else
                        ' A scalar property is read from the first child element with the
                        ' property's name; a missing or empty element yields "", and the property
                        ' is then left alone.
                        Dim sValue As String = ReadNodeText(prop, pi.Name, "")
                        If sValue.Length > 0 Then
                            ' Each property is converted inside its own Try, so text that fails to
                            ' parse or convert leaves only that property at its prior value, and
                            ' the loop continues with the next one.
                            Try
                                Dim propInfo As PropInfo = GetPropertyInfo(pi, sValue)
                                Select Case propInfo.Info
                                    Case PropertyInfoEnum.Enum
                                        ' Enums are saved as numbers, e.g. a member with value 2
                                        ' is stored as "2" and parsed back to that member;
                                        ' non-numeric text is parsed as a member name, and a name
                                        ' that does not parse is ignored.
                                        If IsNumeric(sValue) Then
                                            pi.SetValue(itemInstace, [Enum].Parse(pi.PropertyType, sValue), Nothing)
                                        Else
                                            Try
                                                pi.SetValue(itemInstace, TryCast([Enum].Parse(pi.PropertyType.UnderlyingSystemType, sValue), [System].Enum), Nothing)
                                            Catch
                                            End Try
                                        End If
                                    Case PropertyInfoEnum.Password
                                        ' Password text is decrypted with the same CPasswordKey
                                        ' that PropertiesFromItemInstaceToXml encrypts with, then
                                        ' converted to the property's type.
                                        pi.SetValue(itemInstace, Convert.ChangeType(Crypto.Decrypt(sValue, CPasswordKey), pi.PropertyType, System.Globalization.CultureInfo.InvariantCulture), Nothing)
                                    Case PropertyInfoEnum.List
                                        ' When the stored text is not one of the ListAttribute
                                        ' values (ListIndex 0), a positive 1-based Index attribute
                                        ' picks the entry, which GetString turns into the current
                                        ' language's text. E.g. with values {"A","B"} and text
                                        ' saved in another language plus Index="2", the property
                                        ' gets GetString("B"); text that is in the list, or has no
                                        ' Index, is used as is.
                                        If propInfo.ListIndex = 0 Then
                                            Dim nIndex As Integer = CInt(ReadNodeTextAttribute(prop, pi.Name, "Index", "0"))
                                            If nIndex > 0 Then sValue = GetString(propInfo.List(nIndex - 1), itemInstace)
                                        End If
                                        pi.SetValue(itemInstace, Convert.ChangeType(sValue, pi.PropertyType, System.Globalization.CultureInfo.InvariantCulture), Nothing)
                                    Case PropertyInfoEnum.Bitmap
                                        Dim bitmapData As Byte() = Convert.FromBase64String(sValue)
                                        ' The stream is not disposed here, because a Bitmap
                                        ' created from a stream needs that stream to stay open for
                                        ' as long as the Bitmap is used.
                                        Dim ms As New IO.MemoryStream(bitmapData)
                                        pi.SetValue(itemInstace, New Bitmap(ms), Nothing)
                                    Case PropertyInfoEnum.Svg
                                        Dim bitmapData As Byte() = Convert.FromBase64String(sValue)
                                        Dim ms As New IO.MemoryStream(bitmapData)
                                        ' SvgDocument.Open from the Svg library parses the SVG
                                        ' from the decoded base64 bytes the writer produced.
                                        Dim svg As Svg.SvgDocument = Global.Svg.SvgDocument.Open(Of Svg.SvgDocument)(ms)
                                        pi.SetValue(itemInstace, svg, Nothing)
                                    Case PropertyInfoEnum.Ignore
                                    Case PropertyInfoEnum.Type
                                    Case Else
                                        ' Everything else goes through ConvertToPropType with the
                                        ' invariant culture, e.g. "1.5" becomes 1.5 for a Double
                                        ' whatever the user's locale, matching the invariant text
                                        ' the writer produced.
                                        pi.SetValue(itemInstace, ConvertToPropType(sValue, pi.PropertyType), Nothing)
                                End Select
                            Catch
                            End Try
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Converts value to type using the invariant culture, unwrapping Nullable(Of T) to T first;
    ''' e.g. "42" with target Integer? becomes the Integer 42. Nothing is accepted only for a
    ''' nullable target and throws for any other, DBNull gives Nothing, and a Nothing type returns
    ''' Nothing.
    ''' </summary>
    Private Shared Function ConvertToPropType(ByVal value As Object, ByVal type As Type) As Object
        Dim obj As Object = Nothing
        If type IsNot Nothing Then
            Dim valType As Type = Nullable.GetUnderlyingType(type)
            Dim isNullable As Boolean = (valType IsNot Nothing)
            If isNullable = False Then
                valType = type
            End If
            If value Is Nothing And isNullable = False Then
                Throw New Exception("Cant attrib null on non nullable. ")
            End If
            ' Convert.ChangeType returns a non-convertible value unchanged when it already has the
            ' target type, which is how the rebuilt list passes through.
            obj = If(value Is Nothing OrElse Convert.IsDBNull(value), Nothing, Convert.ChangeType(value, valType, System.Globalization.CultureInfo.InvariantCulture))
        End If
        Return obj
    End Function

    ''' <summary>
    ''' Builds the storage flags for one property: type tests first (enum, Bitmap, SvgDocument),
    ''' then its attributes. A Type-typed property replaces any earlier flag instead of adding to
    ''' it; IgnoreSaveAttribute replaces everything and ends the scan; password and list attributes
    ''' are Or'ed in.
    ''' </summary>
    Private Overloads Shared Function GetPropertyInfo(ByVal pi As Reflection.PropertyInfo, ByVal value As Object) As PropInfo
        Dim info As New PropInfo
        If pi.PropertyType.IsEnum Then info.Info = info.Info Or PropertyInfoEnum.Enum
        If pi.PropertyType Is GetType(Bitmap) Then info.Info = info.Info Or PropertyInfoEnum.Bitmap
        If pi.PropertyType Is GetType(Svg.SvgDocument) Then info.Info = info.Info Or PropertyInfoEnum.Svg
        If pi.PropertyType Is GetType(Type) Then info.Info = PropertyInfoEnum.Type
        Dim customAttributes As Object() = pi.GetCustomAttributes(False)
        If customAttributes.Length > 0 Then
            Dim i As Integer
            For i = 0 To customAttributes.Length - 1
                Select Case True
                    Case TypeOf (customAttributes(i)) Is IgnoreSaveAttribute
                        info.Info = PropertyInfoEnum.Ignore
                        Exit For
                    Case TypeOf (customAttributes(i)) Is System.ComponentModel.PasswordPropertyTextAttribute
                        info.Info = info.Info Or PropertyInfoEnum.Password
                    Case TypeOf (customAttributes(i)) Is ListAttribute
                        info.Info = info.Info Or PropertyInfoEnum.List
                        info.List = CType(customAttributes(i), ListAttribute).Values
                        ' ListIndex is 1-based: with List {"A","B","C"} and value "B", IndexOf
                        ' gives 1, so ListIndex is 2; a value not in List gives -1 + 1 = 0.
                        If value IsNot Nothing Then
                            info.ListIndex = info.List.IndexOf(Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture)) + 1
                        End If
                End Select
            Next
        End If
        Return info
    End Function

    ''' <summary>
    ''' Looks up name in the "&lt;assembly name&gt;.Language" resources of the assembly that defines
    ''' cls's type. If those resources cannot be loaded, or have no entry for name, the name itself
    ''' is returned; a Nothing name stays Nothing. E.g. an entry "B" with no resource comes back as
    ''' "B".
    ''' </summary>
    Private Shared Function GetString(ByVal name As String, ByVal cls As Object) As String
        Dim str As String = Nothing
        If name IsNot Nothing Then
            Dim mng As Resources.ResourceManager
            Try
                Dim a As Reflection.Assembly = cls.GetType.Assembly
                mng = New Resources.ResourceManager(a.GetName.Name & ".Language", a)
                ' GetResourceSet with tryParents True throws when no resources exist for that base
                ' name, so a missing resource file sets mng to Nothing here instead of failing at
                ' the lookup; GetString then uses the current UI culture.
                mng.GetResourceSet(System.Globalization.CultureInfo.CurrentCulture, True, True)
            Catch ex As Exception
                mng = Nothing
            End Try
            If mng IsNot Nothing Then str = mng.GetString(name)
            If str Is Nothing Then str = name
        End If
        Return str
    End Function


    ''' <summary>
    ''' Writes each readable public property of itemInstace, except those with IgnoreSaveAttribute,
    ''' as a child element of parentNode named after the property, in the text form that
    ''' XmlToPropertiesFromItemInstace parses back. A Nothing value is written as an empty element,
    ''' which the reader treats as absent.
    ''' </summary>
    Private Shared Sub PropertiesFromItemInstaceToXml(ByVal itemInstace As Object, ByVal xmlDoc As Xml.XmlDocument, ByVal parentNode As Xml.XmlElement)
        Dim pis() As Reflection.PropertyInfo = itemInstace.GetType.GetProperties()
        Dim i As Integer
        Dim pi As Reflection.PropertyInfo
        Dim node As Xml.XmlElement
        For i = 0 To pis.Length - 1
            pi = pis(i)
            If pi.CanRead Then
                Dim sav As Boolean = True
                If pi.GetCustomAttributes(GetType(IgnoreSaveAttribute), False).Count = 0 Then
                    node = xmlDoc.CreateElement(pi.Name)
                    Dim Value As Object = pi.GetValue(itemInstace, Nothing)
                    If Value Is Nothing Then
                        node.AppendChild(xmlDoc.CreateTextNode(""))
                    Else
                        Dim propInfo As PropInfo = GetPropertyInfo(pi, Value)
                        Select Case propInfo.Info
                            Case PropertyInfoEnum.Enum
                                ' Enums are written as their numeric value via Long, e.g. the
                                ' third member of an enum with default numbering as "2"; the
                                ' reader's IsNumeric branch parses this.
                                node.AppendChild(xmlDoc.CreateTextNode(Convert.ToString(CType(Value, Long), System.Globalization.CultureInfo.InvariantCulture)))
                            Case PropertyInfoEnum.Password
                                ' Passwords are stored only in encrypted form, keyed with
                                ' CPasswordKey so the reader can decrypt them.
                                Value = Crypto.Encrypt(CType(Value, String), CPasswordKey)
                                node.AppendChild(xmlDoc.CreateTextNode(Convert.ToString(Value, System.Globalization.CultureInfo.InvariantCulture)))
                            Case PropertyInfoEnum.List
                                ' The value's text is written with a 1-based Index taken directly
                                ' from ListIndex when the raw value is a list entry, otherwise
                                ' from the first entry whose localized text equals the value. A
                                ' value matching neither gets no Index, and the reader then keeps
                                ' its text as is.
                                Dim vKey As String = Convert.ToString(Value, System.Globalization.CultureInfo.InvariantCulture)
                                node.AppendChild(xmlDoc.CreateTextNode(vKey))
                                If propInfo.ListIndex > 0 Then
                                    node.SetAttribute("Index", propInfo.ListIndex.ToString)
                                Else
                                    For Each s As String In propInfo.List
                                        If GetString(s, itemInstace) = vKey Then
                                            node.SetAttribute("Index", (propInfo.List.IndexOf(s) + 1).ToString)
                                            Exit For
                                        End If
                                    Next
                                End If
                            Case PropertyInfoEnum.Bitmap
                                Dim obj As Bitmap = DirectCast(Value, Bitmap)
                                Dim converter As System.ComponentModel.TypeConverter = System.ComponentModel.TypeDescriptor.GetConverter(GetType(Bitmap))
                                ' Bitmaps are turned into a byte array by the Bitmap TypeConverter
                                ' and stored as base64 text.
                                node.AppendChild(xmlDoc.CreateTextNode(Convert.ToBase64String(DirectCast(converter.ConvertTo(obj, GetType(Byte())), Byte()))))
                            Case PropertyInfoEnum.Svg
                                Dim data As Byte() = Nothing
                                Using ms As New IO.MemoryStream()
                                    ' The SVG is written to memory and its bytes stored as base64,
                                    ' which the Svg branch of the reader decodes.
                                    CType(Value, Svg.SvgDocument).Write(ms, True)
                                    ms.Position = 0
                                    data = ms.ToArray
                                End Using
                                node.AppendChild(xmlDoc.CreateTextNode(Convert.ToBase64String(data)))
                            Case PropertyInfoEnum.Ignore
                                sav = False
                            Case Else
                                node.AppendChild(xmlDoc.CreateTextNode(Convert.ToString(Value, System.Globalization.CultureInfo.InvariantCulture)))
                        End Select
                    End If
                    If sav Then parentNode.AppendChild(node)
                End If
            End If
        Next
    End Sub


#End Region

#Region "Class - Aktion"

    ''' <summary>
    ''' Always appends the element, using Guid "" for Nothing, so ActionFromXmlElement can tell an
    ''' action saved as none from an element that was never written.
    ''' </summary>
    Private Shared Sub ActionToXmlElement(ByVal action As Action, ByVal nameNode As String, ByVal xmlDoc As Xml.XmlDocument, ByVal parentNode As Xml.XmlElement)
        Dim node As Xml.XmlElement = xmlDoc.CreateElement(nameNode)
        If action IsNot Nothing Then
            node.SetAttribute("Guid", action.Guid)
        Else
            node.SetAttribute("Guid", "")
        End If
        parentNode.AppendChild(node)
    End Sub

    ''' <summary>
    ''' Resolves an action reference. A present element with a Guid is looked up in ActionList; a
    ''' present element with an empty Guid gives Nothing; only a missing element falls back to
    ''' ActionList.GetSpecialAction, and only when specialAction is above zero, so the default 0
    ''' means no fallback.
    ''' </summary>
    Private Shared Function ActionFromXmlElement(ByVal xmlElement As Xml.XmlElement, Optional ByVal specialAction As SpecialActionEnum = CType(0, SpecialActionEnum)) As Action
        Dim action As Action = Nothing
        If xmlElement IsNot Nothing Then
            If Not String.IsNullOrEmpty(ReadNodeAttribute(xmlElement, "Guid")) Then
                action = ActionList.GetActionByGuid(ReadNodeAttribute(xmlElement, "Guid"))
            End If
        Else
            If CInt(specialAction) > 0 Then
                action = ActionList.GetSpecialAction(specialAction)
            End If
        End If
        Return action
    End Function


#End Region

#Region "READ"

    ''' <summary>
    ''' Returns the inner text of the first node that nodeName selects under node, or defaultValue
    ''' when there is none or its text is empty; the match is assigned to an XmlElement, so nodeName
    ''' must select elements.
    ''' </summary>
    Private Shared Shadows Function ReadNodeText(ByVal node As Xml.XmlNode, ByVal nodeName As String, Optional defaultValue As String = "") As String
        Dim xmlNode As Xml.XmlElement = node.SelectSingleNode(nodeName)
        Dim strText As String = ""
        If xmlNode IsNot Nothing Then
            strText = xmlNode.InnerText
        End If
        If strText.Length = 0 Then strText = defaultValue
        Return strText
    End Function

    Private Shared Shadows Function ReadNodeAttribute(ByVal node As Xml.XmlElement, ByVal attributeName As String, Optional defaultValue As String = "") As String
        Dim strText As String = defaultValue
        ' GetAttribute yields "" for a missing attribute, so an absent and an empty attribute both
        ' give defaultValue; e.g. a root without Version reads as "1" in the readers above.
        If node.GetAttribute(attributeName).Length > 0 Then
            strText = node.GetAttribute(attributeName)
        End If
        ' Zur Sicherheit
        If strText.Length = 0 Then strText = defaultValue
        Return strText
    End Function

    ''' <summary>
    ''' Reads an attribute of the child element name under xmlAction, such as the Index attribute on
    ''' a List property's element; a missing child or attribute, or any exception from the lookup,
    ''' gives defaultValue.
    ''' </summary>
    Private Shared Function ReadNodeTextAttribute(ByVal xmlAction As Xml.XmlElement, ByVal name As String, ByVal attribute As String, Optional ByVal defaultValue As String = "") As String
        Try
            Dim xmlNode As Xml.XmlElement = xmlAction.SelectSingleNode(name)
            If xmlNode Is Nothing Then
                Return defaultValue
            End If
            Dim strText As String = xmlNode.GetAttribute(attribute)
            If strText Is Nothing OrElse strText.Length = 0 Then strText = defaultValue
            Return strText
        Catch ex As Exception
            Return defaultValue
        End Try
    End Function

#End Region


End Class
