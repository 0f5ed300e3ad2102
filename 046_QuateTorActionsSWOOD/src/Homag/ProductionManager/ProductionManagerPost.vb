' Exports the data of one DPS task as a Production Manager project. Run checks its settings and
' reads the MetaData and ParentChild rows for the task ID from a SQL datasource. It joins those
' rows into MetaDataParentChild pairs and walks the tree: project rows become orders, position
' rows become entities, and part rows become nested entities, added recursively. ExportRow fills
' each node's properties from the mapping in the control XML node, while ExportEdges, ExportLayer
' and ExportImages add an edge diagram, layer sub-entities and image links.
' ProductionManagerUpdates writes the Typ values into the rows before that walk starts, and at the
' end project.xml is saved into the export directory, which is then zipped as a whole.
Imports System
Imports System.IO
Imports System.Data
Imports System.IO.Compression
Imports System.ComponentModel

Imports QuateTor.Actions.SWOOD.ERP
Imports QuateTor.Actions.SWOOD.ERP.StdXml
Imports QuateTor.Interfaces

Namespace Homag.ProductionManager
    <Action("{11FAED45-580B-4BBB-A56E-CFAAF1E6BC33}", Name:="HomagProductionManagerPostprocessor", Title:="HomagProductionManagerPostprocessor_Title", Description:="HomagProductionManagerPostprocessor_Description", Category:="Global_Category_SwoodExportPost", Position:=2, AllowSubAction:=False, UseTimeout:=False)>
    Public Class ProductionManagerPost
        Implements IAction

        ''' <summary>
        ''' Holds the task ID setting, which may contain a variable; Run resolves it through
        ''' context.Variable and uses it to filter both database tables by GUID.
        ''' </summary>
        Private _DpsTaskId As String = "%GUID%"
        ''' <summary>
        ''' DPS TaskID welche für die Identifikation der entsprechenden Daten in der Datenbank notwendig ist.
        ''' </summary>
        ''' <returns>DPS-TaskID (Default: %GUID%)</returns>
        <CategoryOrder("Global_Category_Input", 1)>
        <Required>
        <DisplayName("Global_DpsTaksId_DisplayName")>
        <Description("Global_DpsTaksId_Import_Description")>
        <PropertyOrder(1)>
        <Variable(False)>
        Public Property DpsTaskId() As String
            Get
                Return _DpsTaskId
            End Get
            Set(value As String)
                _DpsTaskId = value
            End Set
        End Property

        ''' <summary>
        ''' Holds the control XML path, which Run resolves and completes into a full path and then
        ''' passes to StdXmlProductionManager together with the node name.
        ''' </summary>
        Private _XmlFile As String = "OW.xml"
        ''' <summary>
        ''' Das Mapping sagt aus, welche Daten aus der Datenbank in unser XML geschrieben werden sollen.
        ''' </summary>
        ''' <returns>Relativer oder absoluter Pfad der Control XML (Default: OW.xml)</returns>
        <CategoryOrder("Global_Category_Input", 1)>
        <DisplayName("Global_XmlControlFile_DisplayName")>
        <Description("Global_XmlControlFile_Description")>
        <PropertyOrder(2)>
        <File(FileAttribute.FileDialog.OpenFile, "Global_XmlControlFile_DialogTitle",
            "Global_XmlControlFile_DialogFilter")>
        <Required>
        <SyntaxEditor(SyntaxEditorAttribute.SyntaxType.Xml, SyntaxEditorAttribute.IoType.Input, False,
            "Global_XmlControlFile_DisplayName",
            "Global_XmlControlFile_DialogTitle", "Global_XmlControlFile_DialogFilter")>
        <Variable(False)>
        Public Property XmlFile() As String
            Get
                Return _XmlFile
            End Get
            Set(value As String)
                _XmlFile = value
            End Set
        End Property

        ''' <summary>
        ''' Holds the name of the node inside the control XML whose mapping is used, so one control
        ''' file can carry different mappings for different interfaces.
        ''' </summary>
        Private _XmlNode As String = "productionManager"
        ''' <summary>
        ''' Im Mapping XML wird mit dem Control Node festgelegt, ob für eine weitere Schnittstelle ein anderes
        ''' Datenmapping geschrieben werden soll.
        ''' </summary>
        ''' <returns>XML-Node des Mapping (Default: productionManager)</returns>
        <CategoryOrder("Global_Category_Input", 1)>
        <DisplayName("Global_XmlNode_DisplayName")>
        <Description("Global_XmlNode_Description")>
        <PropertyOrder(3)>
        <Required>
        <Variable(False)>
        Public Property XmlNode() As String
            Get
                Return _XmlNode
            End Get
            Set
                _XmlNode = Value
            End Set
        End Property

        ''' <summary>
        ''' Holds the directory that receives project.xml and the image files; Run requires it to
        ''' exist, then zips its whole content.
        ''' </summary>
        Private _ExportPath As String = String.Empty
        ''' <summary>
        ''' Pfad zu den exportierten XML-Dateien.
        ''' </summary>
        ''' <returns>Export-Pfad</returns>
        <CategoryOrder("Global_Category_Input", 1)>
        <DisplayName("HomagProductionManagerPostprocessor_ExportPath_DisplayName")>
        <Description("HomagProductionManagerPostprocessor_ExportPath_Description")>
        <PropertyOrder(4)>
        <Required>
        <Variable(False)>
        Public Property ExportPath As String
            Get
                Return _ExportPath
            End Get
            Set(value As String)
                _ExportPath = value
            End Set
        End Property

        ''' <summary>
        ''' Holds the name of a variable rather than the data itself; Run fetches that variable with
        ''' Get and expects a Dictionary(Of String, Object) describing the SQL connection.
        ''' </summary>
        Private _Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue
        ''' <summary>
        ''' Datenquelle, die zum Lesen der Daten zu dem angegebenen Job verwendet werden soll
        ''' </summary>
        ''' <returns>Name der Datenquelle (Default: Data)</returns>
        <CategoryOrder("Global_Category_Datasource", 2)>
        <DisplayName("Global_Datasource_DisplayName")>
        <Description("Global_Datasource_Description")>
        <DefaultValue("Global_Datasource_DefaultValue")>
        <PropertyOrder(1)>
        <Required>
        <Variable(True)>
        Public Property Datasource() As String
            Get
                Return _Datasource
            End Get
            Set
                _Datasource = Value
            End Set
        End Property

        ''' <summary>
        ''' Holds the target zip path, which is resolved and completed like the control XML path; an
        ''' existing file at that path is replaced.
        ''' </summary>
        Private _ZipFile As String = ""
        ''' <summary>
        ''' Dateiname der Ziel-Datei
        ''' </summary>
        ''' <returns>Default: leer</returns>
        <CategoryOrder("Global_Category_Output", 3)>
        <DisplayName("HomagProductionManagerPostprocessor_ZipFile_DisplayName")>
        <Description("HomagProductionManagerPostprocessor_ZipFile_Description")>
        <PropertyOrder(1)>
        <Variable(False)>
        <Required>
        Public Property ZipFile As String
            Get
                Return _ZipFile
            End Get
            Set
                _ZipFile = Value
            End Set
        End Property

        Public Sub Run(context As IRunContext, options As IRunOptions) _
            Implements IAction.Run

            ' Only the raw setting is checked here; a value that resolves to Nothing is turned
            ' into an empty string further down rather than rejected.
            If String.IsNullOrEmpty(DpsTaskId) Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDpsTaksId)
            End If

            Dim taskId As String = context.Variable.Resolve(DpsTaskId)

            Dim xmlFilePath As String = context.PathCompletion(context.Variable.Resolve(XmlFile))
            ' The raw setting is checked for a missing entry, and the completed path below for a
            ' variable that resolved to nothing, so each case gets its own message.
            If String.IsNullOrEmpty(XmlFile) Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_XmlControlFileMustBeSubmitted)
            End If
            If String.IsNullOrEmpty(xmlFilePath) Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_NoXmlControlFileInVariable)
            End If

            Dim xmlNodeName As String = context.Variable.Resolve(XmlNode)
            If String.IsNullOrEmpty(xmlNodeName) Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_XmlControlNodeMustBeSubmitted)
            End If

            Dim zipFilePath As String = context.PathCompletion(context.Variable.Resolve(Me.ZipFile))
            If String.IsNullOrEmpty(zipFilePath) Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_ExportFileMustBeSubmitted)
            End If

            Dim exportDir As String = context.Variable.Resolve(Me.ExportPath)
            ' The three checks run in order: setting missing, variable resolved to empty,
            ' directory not on disk; the last message includes the resolved path.
            If String.IsNullOrEmpty(ExportPath) Then
                Throw New ApplicationException(My.Resources.Language.CreateReport_Msg_ExportPathMustBeSubmitted)
            ElseIf String.IsNullOrEmpty(exportDir) Then
                Throw New ApplicationException(My.Resources.Language.CreateReport_Msg_NoExportPathInVariable)
            ElseIf Not Directory.Exists(exportDir) Then
                Throw New ApplicationException(String.Format(My.Resources.Language.CreateReport_Run_DirectoryNotExists, exportDir))
            End If

            Dim source As Dictionary(Of String, Object) = Nothing
            ' CType throws an InvalidCastException when the variable holds something other than
            ' this dictionary, and yields Nothing when the variable is empty; the Nothing case is
            ' reported below.
            source = CType(context.Variable.Get(Me.Datasource), Dictionary(Of String, Object))
            If (source Is Nothing OrElse Not SqlUtil.CheckDatasource(source)) Then
                Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable,
                 Me.Datasource))
            End If
            Dim sql As SqlUtil = New SqlUtil(source)

            Dim ss As New StdXmlProductionManager(xmlFilePath, xmlNodeName)
            ' Single quotes are doubled so the ID stays inside the SQL string literal; for example
            ' a'b becomes a''b, and a Nothing ID becomes an empty literal.
            Dim taskIdSql As String = If(taskId, String.Empty).Replace("'", "''")
            Dim dtMD As DataTable = sql.Read(String.Format("SELECT * FROM MetaData WHERE GUID='{0}'", taskIdSql), False)
            Dim dtPC As DataTable = sql.Read(String.Format("SELECT * FROM ParentChild WHERE GUID='{0}'", taskIdSql), False)
            ' Both tables are handed to CheckColumnsExistsForPre before any column is read by name
            ' in the queries below.
            ss.CheckColumnsExistsForPre(dtMD, dtPC)

            ' The join below pairs each ParentChild row with the MetaData row of the same GUID
            ' whose DPSGUID equals its DPSGUIDChild; a ParentChild row without such a MetaData row
            ' is dropped from mdpcList.
            Dim project As New project
            'Daten-Logik aufbauen
            Dim mdpcList As List(Of MetaDataParentChild) = (From pc As DataRow In dtPC.Rows
                Join md As DataRow In dtMD.Rows On pc("GUID") Equals md("GUID") And pc("DPSGUIDChild") Equals md("DPSGUID")
                Select New MetaDataParentChild(md, pc)).ToList
            ' Runs before the export loop so that the Typ values it writes into the position and
            ' part rows are already in place when ExportRow reads them.
            ProductionManagerUpdates(mdpcList, ss)

            ' Each project data row becomes one order; its position rows are found below through
            ' their DPSGUIDParent.
            For Each pos_projektdaten As MetaDataParentChild In (From mdpc As MetaDataParentChild In mdpcList
                Where mdpc.pc(ss.ParentChild.Zeilentyp.Field).ToString.Equals(ss.ZeilentypProjektdaten,
                 StringComparison.OrdinalIgnoreCase)
                Select mdpc).ToList
                ' The order is added to the project first and its lists are created next, since
                ' ExportRow and ExportImages add into these lists.
                Dim order As New Order
                project.orders.Add(order)
                order.properties = New List(Of Param)
                order.entities = New List(Of Entity)
                order.images = New List(Of Image)

                ExportRow(mdpcList, pos_projektdaten, ss.Order, ss, order.properties)
                ExportImages(mdpcList, pos_projektdaten, ss, order.images, exportDir)

                'Für unterschiedliches Datum - Starke Vereinfachung wegen Zeitmangel bei Erstellung
                For Each param As Param In order.properties.Where(Function(p) p.name.Equals("OrderDate", StringComparison.OrdinalIgnoreCase))
                    If (String.IsNullOrEmpty(param.value)) Then param.value = Now.ToString("dd.MM.yyyy")
                Next
                ' Positions are ordered by Val of their position number, so numbers sort by value:
                ' 9 comes before 10, whereas a string sort would put 10 first. A non-numeric
                ' number gives 0 and sorts first.
                For Each pos_position As MetaDataParentChild In (From mdpc As MetaDataParentChild In mdpcList
                    Where mdpc.pc(ss.ParentChild.Zeilentyp.Field).ToString.Equals(ss.ZeilentypPositionsdaten,
                     StringComparison.OrdinalIgnoreCase) AndAlso
                     mdpc.pc("DPSGUIDParent").ToString.Equals(pos_projektdaten.pc("DPSGUIDChild"))
                    Select mdpc Order By Val(mdpc.pc(ss.ParentChild.PositionPosNr.Field))).ToList
                    Dim entity As New Entity
                    order.entities.Add(entity)
                    entity.properties = New List(Of Param)
                    entity.images = New List(Of Image)

                    ExportRow(mdpcList, pos_position, ss.Entity, ss, entity.properties)
                    ExportEdges(mdpcList, pos_position, ss, entity)
                    ExportLayer(mdpcList, pos_position, ss, entity)
                    ExportImages(mdpcList, pos_position, ss, entity.images, exportDir)
                    ' Starts the part recursion with this position's DPSGUIDChild, the key that
                    ' the child part rows carry as DPSGUIDParent.
                    ExportTeileRecursiv(mdpcList, pos_position.pc("DPSGUIDChild").ToString, ss, entity, exportDir)
                Next
            Next
            ' project.xml is written into the export directory before zipping, so it is part of
            ' the archive next to the image files.
            project.Save(IO.Path.Combine(exportDir, "project.xml"))

            ' CreateFromDirectory throws when the target file already exists, so an earlier
            ' archive is removed first.
            If File.Exists(zipFilePath) Then File.Delete(zipFilePath)
            IO.Compression.ZipFile.CreateFromDirectory(exportDir, zipFilePath)
        End Sub

        ''' <summary>
        ''' Collects the part rows whose DPSGUIDParent equals dpsguid, sorts them with
        ''' StdPost.TeileSort and adds each one as a child entity, then calls itself with the part's
        ''' DPSGUIDChild, so the nesting of entities follows the ParentChild tree. The recursion
        ''' ends at parts without child parts.
        ''' </summary>
        Private Sub ExportTeileRecursiv(mdpcList As List(Of MetaDataParentChild), dpsguid As String, erp As StdXmlProductionManager,
         entity As Entity, exportPath As String)
            Dim teile As List(Of MetaDataParentChild) = (From mdpc As MetaDataParentChild In mdpcList
                Where mdpc.pc(erp.ParentChild.Zeilentyp.Field).ToString.Equals(erp.ZeilentypTeiledaten,
                 StringComparison.OrdinalIgnoreCase) AndAlso mdpc.pc("DPSGUIDParent").ToString.Equals(dpsguid)).ToList
            If teile.Count > 0 Then
                teile.Sort(New StdPost.TeileSort(erp))
                For Each teil As MetaDataParentChild In teile
                    Dim teilEntity As New Entity
                    entity.entities.Add(teilEntity)
                    teilEntity.properties = New List(Of Param)
                    teilEntity.images = New List(Of Image)

                    ExportRow(mdpcList, teil, erp.Entity, erp, teilEntity.properties)
                    ExportEdges(mdpcList, teil, erp, teilEntity)
                    ExportLayer(mdpcList, teil, erp, teilEntity)
                    ExportImages(mdpcList, teil, erp, teilEntity.images, exportPath)
                    ExportTeileRecursiv(mdpcList, teil.pc("DPSGUIDChild").ToString, erp, teilEntity, exportPath)
                Next
            End If
        End Sub

        ''' <summary>
        ''' For each distinct row type listed among the configured image types, takes the child rows
        ''' of pos_teil of that type and exports each one whose ZeilentypId has a matching image
        ''' type. The owning row is passed as mdpcMain, so parameter values can be resolved against
        ''' the entity the image belongs to.
        ''' </summary>
        Private Sub ExportImages(mdpcList As List(Of MetaDataParentChild), pos_teil As MetaDataParentChild,
         erp As StdXmlProductionManager, images As List(Of Image), exportPath As String)
            For Each typeName As String In (From i As XmlType In erp.Images Select i.Zeilentyp).Distinct.ToList
                For Each row As MetaDataParentChild In StdPost.GetChildRows(mdpcList, pos_teil,
                    New XmlType(typeName), erp, False)
                    Dim imageErp As XmlType = GetImageXmlType(typeName, row.md(erp.MetaData.ZeilentypId.Field).ToString, erp)
                    ' Rows for which no image type matches are left out without an error.
                    If imageErp IsNot Nothing Then
                        Dim image As New Image
                        ExportRow(mdpcList, row, imageErp, erp, image.properties, pos_teil)
                        ' Paths are made relative only after all parameters of the image are
                        ' filled, since UpdateImage works on the finished property list.
                        UpdateImage(image, exportPath)
                        images.Add(image)
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        ''' Picks the image type for one row: the row type must match exactly, and the configured ID
        ''' must either be empty or equal the row's ID ignoring case. Sorting the IDs descending
        ''' puts a specific ID ahead of the empty one, so with the configured IDs empty and A, a row
        ''' with ID a gets the A type; Nothing is returned when nothing matches.
        ''' </summary>
        Private Function GetImageXmlType(zeilentyp As String, zeilentypId As String, erp As StdXmlProductionManager) _
         As XmlType
            Return (From i As XmlType In erp.Images
                Where i.Zeilentyp.Equals(zeilentyp) AndAlso (
                 String.IsNullOrEmpty(i.ZeilentypId) OrElse i.ZeilentypId.Equals(zeilentypId, StringComparison.OrdinalIgnoreCase))
                Order By i.ZeilentypId Descending).FirstOrDefault
        End Function

        ''' <summary>
        ''' Adds one child entity for each layer row under pos, ordered by the layer's ZeilentypId
        ''' as a string. Each child first receives the position's own entity properties and then the
        ''' layer's properties, and its number and description are extended with the layer ID.
        ''' </summary>
        Private Sub ExportLayer(mdpcList As List(Of MetaDataParentChild), pos As MetaDataParentChild,
         erp As StdXmlProductionManager, entity As Entity)
            For Each mdpcLayer As MetaDataParentChild In (From l As MetaDataParentChild In StdPost.GetChildRows(mdpcList, pos, erp.EntityLayer, erp, False)
                Order By l.md(erp.MetaData.ZeilentypId.Field).ToString)
                Dim teilEntity As New Entity
                entity.entities.Add(teilEntity)
                ' An empty list is passed instead of mdpcList, and the values are read from the
                ' position row pos, not from the layer row.
                ExportRow(New List(Of MetaDataParentChild), pos, erp.Entity, erp, teilEntity.properties)

                Dim layerParameterNames As List(Of String) = (From p As IXmlParameter In erp.EntityLayer.Parameter
                    Select p.Name).ToList
                'Layer addiert vorher schon Felder die wir wieder Löschen
                teilEntity.properties.RemoveAll(Function(item) layerParameterNames.Contains(item.name))

                ExportRow(New List(Of MetaDataParentChild), mdpcLayer, erp.EntityLayer, erp, teilEntity.properties)

                If (Not teilEntity.properties Is Nothing) Then
                    For Each param As Param In teilEntity.properties
                        Select Case param.name
                            Case "OrderItemNumber"
                                ' Appends the layer ID with every LAYER replaced by L ignoring
                                ' case; for layer ID Layer2 and number 12 the result is 12.L2.
                                param.value &= String.Format(".{0}", Replace(mdpcLayer(erp.MetaData.ZeilentypId, ""), "LAYER", "L", 1, -1, CompareMethod.Text))
                            Case "ArticleDescription"
                                ' For layer ID Layer2, a description Side becomes Side / Layer2.
                                param.value &= String.Format(" / {0}", mdpcLayer(erp.MetaData.ZeilentypId, ""))
                        End Select
                    Next
                End If
            Next
        End Sub

        ''' <summary>
        ''' Builds row types from the four edge parameters of the entity mapping, passes them to
        ''' Edges and stores the result in an EdgeDiagramm property, updating that property if
        ''' ExportRow already produced one.
        ''' </summary>
        Private Sub ExportEdges(mdpcList As List(Of MetaDataParentChild), pos_teil As MetaDataParentChild,
         erp As StdXmlProductionManager, entity As Entity)
            Dim paramEdgeFront As IXmlType = New XmlType(erp.Entity.GetParameterByName("EdgeFront"))
            Dim paramEdgeRight As IXmlType = New XmlType(erp.Entity.GetParameterByName("EdgeRight"))
            Dim paramEdgeBack As IXmlType = New XmlType(erp.Entity.GetParameterByName("EdgeBack"))
            Dim paramEdgeLeft As IXmlType = New XmlType(erp.Entity.GetParameterByName("EdgeLeft"))
            Dim edgeDiagramm As String = Edges(mdpcList, pos_teil, erp, paramEdgeFront, paramEdgeRight,
             paramEdgeBack, paramEdgeLeft)
            If Not String.IsNullOrEmpty(edgeDiagramm) Then
                Dim param As Param = entity.properties.Where(Function(p) p.name.Equals("EdgeDiagramm")).FirstOrDefault
                If param Is Nothing Then
                    param = New Param With {.name = "EdgeDiagramm"}
                    entity.properties.Add(param)
                End If
                param.value = edgeDiagramm
            End If
        End Sub

        ''' <summary>
        ''' Builds the edge diagram as four colon-separated groups for the front, back, left and
        ''' right edges. Each group is the pre-coating flag followed by the codes of that edge's two
        ''' corners from ExportEdgesGet_KantenEnde, and it is written only when both corner codes
        ''' are present, so the result holds at least the three colons.
        ''' </summary>
        Friend Shared Function Edges(mdpcList As List(Of MetaDataParentChild), pos_teil As MetaDataParentChild,
         erp As StdXml, paramEdgeFront As IXmlType, paramEdgeRight As IXmlType, paramEdgeBack As IXmlType,
         paramEdgeLeft As IXmlType) As String
            Dim edgeDiagramm As String = String.Empty

            ''Hintergrund: TK1 - Kb-Ende und TK2 - Kb-Anfang könnten doppelt belegt sein... müsste dann zusammengeführt werden
            Dim kbv As String = CStr(IIf(pos_teil(erp.MetaData.KantenVorBelag, "").Equals("1"), "1", "0"))
            Dim vorneLinks As String = pos_teil(erp.MetaData.KantenEckeVL, "")
            Dim hintenRechts As String = pos_teil(erp.MetaData.KantenEckeHR, "")
            Dim hintenLinks As String = pos_teil(erp.MetaData.KantenEckeHL, "")
            Dim vorneRechts As String = pos_teil(erp.MetaData.KantenEckeVR, "")

            ' Only the first child row per side is used; a missing side leaves its start and end
            ' values empty.
            Dim front As MetaDataParentChild = StdPost.GetChildRows(mdpcList, pos_teil, paramEdgeFront, erp, True).FirstOrDefault
            Dim right As MetaDataParentChild = StdPost.GetChildRows(mdpcList, pos_teil, paramEdgeRight, erp, True).FirstOrDefault
            Dim back As MetaDataParentChild = StdPost.GetChildRows(mdpcList, pos_teil, paramEdgeBack, erp, True).FirstOrDefault
            Dim left As MetaDataParentChild = StdPost.GetChildRows(mdpcList, pos_teil, paramEdgeLeft, erp, True).FirstOrDefault

            Dim fSchnitt As String = String.Empty
            Dim fBestueckung As String = String.Empty
            If front IsNot Nothing Then
                fSchnitt = front(erp.MetaData.KantenbearbeitungAnfang, "")
                fBestueckung = front(erp.MetaData.KantenbearbeitungEnde, "")
            End If
            Dim rSchnitt As String = String.Empty
            Dim rBestueckung As String = String.Empty
            If right IsNot Nothing Then
                rSchnitt = right(erp.MetaData.KantenbearbeitungAnfang, "")
                rBestueckung = right(erp.MetaData.KantenbearbeitungEnde, "")
            End If
            Dim bSchnitt As String = String.Empty
            Dim bBestueckung As String = String.Empty
            If back IsNot Nothing Then
                bSchnitt = back(erp.MetaData.KantenbearbeitungAnfang, "")
                bBestueckung = back(erp.MetaData.KantenbearbeitungEnde, "")
            End If
            Dim lSchnitt As String = String.Empty
            Dim lBestueckung As String = String.Empty
            If left IsNot Nothing Then
                lSchnitt = left(erp.MetaData.KantenbearbeitungAnfang, "")
                lBestueckung = left(erp.MetaData.KantenbearbeitungEnde, "")
            End If

            Dim sTmp As String = String.Empty
            ' For example, a flag of 0, front left corner 5 with no front start or left end values
            ' gives 2, and front right corner 1 with a front end value gives 3, so the group is
            ' 023. A corner code of 7 would give an empty code, two characters in total, and the
            ' group would be dropped.
            sTmp = kbv & ExportEdgesGet_KantenEnde(vorneLinks, fSchnitt, lBestueckung)
            sTmp &= ExportEdgesGet_KantenEnde(vorneRechts, fBestueckung, rSchnitt)
            If Len(sTmp) = 3 Then
                edgeDiagramm &= sTmp
            End If
            sTmp = kbv & ExportEdgesGet_KantenEnde(hintenRechts, bSchnitt, rBestueckung)
            sTmp &= ExportEdgesGet_KantenEnde(hintenLinks, bBestueckung, lSchnitt)
            ' The separator is appended even when the previous group was dropped, so the position
            ' of each group in the string stays fixed.
            edgeDiagramm &= ":"
            If Len(sTmp) = 3 Then
                edgeDiagramm &= sTmp
            End If
            sTmp = kbv & ExportEdgesGet_KantenEnde(hintenLinks, lSchnitt, bBestueckung)
            sTmp &= ExportEdgesGet_KantenEnde(vorneLinks, lBestueckung, fSchnitt)
            edgeDiagramm &= ":"
            If Len(sTmp) = 3 Then
                edgeDiagramm &= sTmp
            End If
            sTmp = kbv & ExportEdgesGet_KantenEnde(vorneRechts, rSchnitt, fBestueckung)
            sTmp &= ExportEdgesGet_KantenEnde(hintenRechts, rBestueckung, bSchnitt)
            edgeDiagramm &= ":"
            If Len(sTmp) = 3 Then
                edgeDiagramm &= sTmp
            End If

            Return edgeDiagramm
        End Function

        ''' <summary>
        ''' Maps a corner code and the processing values of the two edges meeting there to a diagram
        ''' code. Corner 5 gives 2 when both values are empty and 5 otherwise; corner 1 gives 0 or 3
        ''' and corner 3 gives 1 or 4, depending only on the first value; corner 4 gives 0 or 3,
        ''' depending only on the second value. Every other code gives an empty string, which makes
        ''' the caller drop the group.
        ''' </summary>
        Private Shared Function ExportEdgesGet_KantenEnde(ke As String, tkZeile1KbEnde As String,
         tkZeile2KbAnfang As String) As String
            Dim returnValue As String
            Select Case True
                Case ke = "5" AndAlso String.IsNullOrEmpty(tkZeile1KbEnde) AndAlso String.IsNullOrEmpty(tkZeile2KbAnfang) ' bearbeitete, oder doppekt bedeutet kann bearbeitet werden
                    returnValue = "2"
                Case ke = "5" AndAlso (Not String.IsNullOrEmpty(tkZeile1KbEnde) OrElse Not String.IsNullOrEmpty(tkZeile2KbAnfang)) ' bearbeitete, oder doppekt bedeutet kann bearbeitet werden
                    returnValue = "5"
                Case ke <> "0" AndAlso ke = "1" AndAlso String.IsNullOrEmpty(tkZeile1KbEnde) ' bearbeitete, oder doppekt bedeutet kann bearbeitet werden
                    returnValue = "0"
                Case ke <> "0" AndAlso ke = "1" AndAlso Not String.IsNullOrEmpty(tkZeile1KbEnde)
                    returnValue = "3"
                Case ke <> "0" AndAlso ke <> "2" AndAlso ke = "3" AndAlso String.IsNullOrEmpty(tkZeile1KbEnde)
                    returnValue = "1"
                Case ke <> "0" AndAlso ke <> "2" AndAlso ke = "3" AndAlso Not String.IsNullOrEmpty(tkZeile1KbEnde)
                    returnValue = "4"
                Case ke = "4" AndAlso String.IsNullOrEmpty(tkZeile2KbAnfang)
                    returnValue = "0"
                Case ke = "4" AndAlso Not String.IsNullOrEmpty(tkZeile2KbAnfang)
                    returnValue = "3"
                Case Else
                    returnValue = String.Empty
            End Select
            Return returnValue
        End Function

        ''' <summary>
        ''' Turns the image link properties into paths relative to the export directory, which is
        ''' also the root of the zip archive. For exportPath C:\exp the value C:\exp\img\a.png
        ''' becomes \img\a.png and then img\a.png.
        ''' </summary>
        Private Sub UpdateImage(image As Image, exportPath As String)
            If Not image.properties Is Nothing Then
                For Each param As Param In image.properties
                    Select Case param.name
                        Case "ImageLinkBinary", "ImageLinkPicture"
                            If Not String.IsNullOrEmpty(param.value) Then
                                ' String.Replace is case-sensitive and removes every occurrence,
                                ' not only a leading one.
                                param.value = param.value.Replace(exportPath, "")
                                If (param.value.StartsWith("\")) Then
                                    param.value = Mid(param.value, 2)
                                End If
                            End If
                    End Select
                Next
            End If
        End Sub

        ''' <summary>
        ''' Adds one property per mapped parameter of typeErp, in mapping order, with the value from
        ''' StdPost.GetValueByParameter. Parameters with an empty value are not added, so they do
        ''' not appear in the output. Without mdpcMain, the row itself serves as the main row.
        ''' </summary>
        Private Sub ExportRow(mdpcList As List(Of MetaDataParentChild), mdpc As MetaDataParentChild,
         typeErp As IXmlType, erp As StdXmlProductionManager, lstParam As List(Of Param),
         Optional mdpcMain As MetaDataParentChild = Nothing)

            If mdpcMain Is Nothing Then
                mdpcMain = mdpc
            End If

            For Each p As IXmlParameter In typeErp.Parameter
                Dim param As New Param With {.name = p.Name,
                    .value = StdPost.GetValueByParameter(mdpcList, mdpc, p, erp, mdpcMain, True)}
                If Not String.IsNullOrEmpty(param.value) Then
                    lstParam.Add(param)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Writes the Typ value into position and part rows through the MetaDataParentChild
        ''' indexer. Positions always get OrderItem; parts get Component, or ProductionOrder when
        ''' they have child rows of the carrier part type. The Typ parameter of the entity mapping
        ''' must name a table, a name and a field, otherwise an exception is thrown and nothing is
        ''' exported.
        ''' </summary>
        Private Sub ProductionManagerUpdates(mdpcList As List(Of MetaDataParentChild), erp As StdXmlProductionManager)
            Dim xpParentChildTyp As XmlParameter = CType(erp.Entity.GetParameterByName("Typ"), XmlParameter)

            If Not xpParentChildTyp Is Nothing AndAlso Not String.IsNullOrEmpty(xpParentChildTyp.Table) AndAlso
                Not String.IsNullOrEmpty(xpParentChildTyp.Name) AndAlso
                Not String.IsNullOrEmpty(xpParentChildTyp.Field) Then

                For Each item As MetaDataParentChild In (From mdpcPrjDt As MetaDataParentChild In mdpcList
                    Where mdpcPrjDt.pc(erp.ParentChild.Zeilentyp.Field).ToString.Equals(erp.ZeilentypPositionsdaten,
                     StringComparison.OrdinalIgnoreCase))
                    item(xpParentChildTyp, "") = "OrderItem"

                    ' The assignment in this branch writes the same value as above, so positions
                    ' end up as OrderItem with or without carrier children.
                    If StdPost.GetChildRows(mdpcList, item, New XmlType(erp.ZeilentypTeiledatenTraeger), erp, False).Count > 0 Then
                        item(xpParentChildTyp, "") = "OrderItem"
                    End If
                Next

                For Each item As MetaDataParentChild In (From mdpcPrjD As MetaDataParentChild In mdpcList
                    Where mdpcPrjD.pc(erp.ParentChild.Zeilentyp.Field).ToString.Equals(erp.ZeilentypTeiledaten,
                     StringComparison.OrdinalIgnoreCase))
                    item(xpParentChildTyp, "") = "Component"

                    If StdPost.GetChildRows(mdpcList, item, New XmlType(erp.ZeilentypTeiledatenTraeger), erp, False).Count > 0 Then
                        item(xpParentChildTyp, "") = "ProductionOrder"
                    End If
                Next
            Else
                ' The missing-parameter case is checked before the empty table, name or field
                ' case, so each gets its own message.
                If xpParentChildTyp Is Nothing Then
                    Throw New ApplicationException("Parameter 'Typ' im Knoten 'Entity nicht vorhanden")
                ElseIf String.IsNullOrEmpty(xpParentChildTyp.Table) OrElse
                    String.IsNullOrEmpty(xpParentChildTyp.Name) OrElse
                    String.IsNullOrEmpty(xpParentChildTyp.Field) Then
                    Throw New ApplicationException("TABELLE oder FELD in Parameter 'Typ' im Knoten 'Entity nicht angegeben")
                End If
            End If
        End Sub

    End Class
End Namespace
