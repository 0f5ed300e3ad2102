' Merges the bills of materials of two tasks into a third. The MetaData and ParentChild rows of
' the task in SolrotiaTaskIdSwx are copied. Head rows of the task in SolrotiaTaskIdSwood, meaning
' rows that are no child in their own ParentChild structure, are matched to those copies by the
' Index attributes. For each match, the head's child links are re-hung under the matched rows,
' TraverseParentChildAndCopy copies the subtree beneath them, and blank attributes of the matched
' rows are filled from the head. Everything is gathered in two in-memory tables with the database
' columns and written by sql.Insert only at the end, with the project-data row of the
' SolrotiaTaskIdSwood task placed first.
Imports QuateTor.Interfaces
Imports System.Xml
Imports System.ComponentModel
Imports QuateTor.Actions.SWOOD.My.Resources
Imports QuateTor.Actions.SWOOD.My.Resources.Language


Namespace SWOODHelper
    <Action("{B1AAD8F1-CBE2-4C17-8827-A379DAE4F67E}", Name:="BomMerge2", Title:="BomMerge2_Title", Description:="BomMerge2_Description", Category:="Global_Category_Swood2", Position:=7, AllowSubAction:=False, UseTimeout:=False)>
    Public Class BomMerge2
        Implements IAction

        ''' <summary>
        ''' Pairs a link name with the number of its AttributeNN column; Index marks the columns
        ''' used to match Swood heads against the copied rows.
        ''' </summary>
        Private Class AliasElement
            Public Property Name As String = ""
            Public Property Index As Boolean = False
            Public Property Parameter As Integer = 0

            ''' <summary>
            ''' Pads Parameter to at least two digits: 7 gives "Attribute07", 12 gives "Attribute12"
            ''' and 123 gives "Attribute123".
            ''' </summary>
            Public Function Attribute() As String
                Return $"Attribute{Parameter.ToString("00")}"
            End Function
        End Class


        Private _SwoodHelperXmlFile As String = "SWOODHelper.xml"
        ''' <summary>
        ''' Run resolves variables in this path and completes it with context.PathCompletion before
        ''' StdXmlPre2 loads it.
        ''' </summary>
        <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Position01)>
        <DisplayName(NameOf(Global_SwoodHelperXml_DisplayName))>
        <Description(NameOf(Global_SwoodHelperXml_Description))>
        <PropertyOrder(1)>
        <Variable(False)>
        <File(FileAttribute.FileDialog.OpenFileDialog, NameOf(Global_XmlControlFile_DialogTitle), NameOf(Global_XmlControlFile_DialogFilter))>
        <SyntaxEditor(SyntaxEditorAttribute.SyntaxType.XML, SyntaxEditorAttribute.IoType.xInput, False, NameOf(Global_SwoodHelperXml_DisplayName), NameOf(Global_SwoodHelperXml_DialogTitle), NameOf(Global_SwoodHelperXml_DialogFilter))>
        <RequiredAttribute()>
        Public Property SwoodHelperXmlFile As String
            Get
                Return _SwoodHelperXmlFile
            End Get
            Set(value As String)
                _SwoodHelperXmlFile = value
            End Set
        End Property

        Private _SolrotiaTaskIdSwood As String = ""
        ''' <summary>
        ''' Task whose MetaData rows supply the heads, their child links and the project-data row.
        ''' </summary>
        <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Position01)>
        <DisplayName(NameOf(BomMerge2_DpsTaskIdSwood_DisplayName))>
        <Description(NameOf(BomMerge2_DpsTaskIdSwood_Description))>
        <PropertyOrder(2)>
        <Variable(False)>
        <RequiredAttribute()>
        Public Property SolrotiaTaskIdSwood As String
            Get
                Return _SolrotiaTaskIdSwood
            End Get
            Set(value As String)
                _SolrotiaTaskIdSwood = value
            End Set
        End Property

        Private _SolrotiaTaskIdSwx As String = ""
        ''' <summary>
        ''' Task whose MetaData and ParentChild rows form the base of the merge.
        ''' </summary>
        <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Position01)>
        <DisplayName(NameOf(BomMerge2_DpsTaskIdSwx_DisplayName))>
        <Description(NameOf(BomMerge2_DpsTaskIdSwx_Description))>
        <PropertyOrder(3)>
        <Variable(False)>
        <RequiredAttribute()>
        Public Property SolrotiaTaskIdSwx As String
            Get
                Return _SolrotiaTaskIdSwx
            End Get
            Set(value As String)
                _SolrotiaTaskIdSwx = value
            End Set
        End Property

        Private _Datasource As String = Language.Global_Datasource_DefaultValue
        ''' <summary>
        ''' Holds the name of a variable, not a connection: Run fetches it with context.Variable.Get
        ''' and expects a Dictionary(Of String, Object).
        ''' </summary>
        <CategoryOrder("Global_Category_Datasource", CategoryOrderAttribute.CategoryPosition.Position02)>
        <DisplayName(NameOf(Global_Datasource_DisplayName))>
        <Description(NameOf(Global_Datasource_Description))>
        <DefaultValue(NameOf(Global_Datasource_DefaultValue))>
        <PropertyOrder(1)>
        <Variable(True)>
        <RequiredAttribute()>
        Public Property Datasource As String
            Get
                Return _Datasource
            End Get
            Set(value As String)
                _Datasource = value
            End Set
        End Property

        Private _SolrotiaTaskId As String = ""
        ''' <summary>
        ''' Written into the GUID column of every inserted row; Run throws while the unresolved
        ''' property is empty.
        ''' </summary>
        <CategoryOrder("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Position03)>
        <DisplayName(NameOf(BomMerge2_DpsTaskId_DisplayName))>
        <Description(NameOf(BomMerge2_DpsTaskId_Description))>
        <PropertyOrder(1)>
        <Variable(False)>
        <RequiredAttribute()>
        Public Property SolrotiaTaskId As String
            Get
                Return _SolrotiaTaskId
            End Get
            Set(value As String)
                _SolrotiaTaskId = value
            End Set
        End Property

        Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

            If String.IsNullOrEmpty(SolrotiaTaskId) Then
                Throw New ApplicationException(Language.Global_Msg_NoDpsTaksId)
            End If

            'XML-Pfad aus dem Context lesen
            Dim filename As String = context.PathCompletion(context.Variable.Resolve(SwoodHelperXmlFile))

            'XML-Pfad leer
            If String.IsNullOrEmpty(SwoodHelperXmlFile) Then
                Throw New ApplicationException(Language.SwoodXmlImport_Msg_XmlFileMustBeSubmitted)
            End If

            'Es wurde keine XML-Datei in der Variable angegeben
            If String.IsNullOrEmpty(filename) Then
                Throw New ApplicationException(String.Format(Language.SwoodXmlImport_Msg_NoXmlFileInVariable, SwoodHelperXmlFile))
            End If

            'Lese die Datenquelle
            Dim rundc As Dictionary(Of String, Object) = CType(context.Variable.Get(Datasource), Dictionary(Of String, Object))
            ' A missing variable and a dictionary that SqlUtil.CheckDatasource rejects both end in
            ' the same message; a value of another type already fails in CType.
            If rundc Is Nothing OrElse Not SqlUtil.CheckDatasource(rundc) Then
                Throw New ApplicationException(String.Format(Language.Global_Msg_NoDatasourceInVariable, Datasource))
            End If

            'SQL-Utility erzeugen
            Dim sql As SqlUtil = New SqlUtil(rundc)

            'SolrotiaTaskIdSwood bauen
            Dim dpstaskidswood As String = context.Variable.Resolve(SolrotiaTaskIdSwood)
            Dim dpstaskidswx As String = context.Variable.Resolve(SolrotiaTaskIdSwx)
            Dim dpstaskid As String = context.Variable.Resolve(SolrotiaTaskId)
            Dim stdsw As StdXmlPre2 = New StdXmlPre2(filename)

            'Liste mit zusätzlichen Attributen, die in die Tabelle MetaData geschrieben werden sollen
            Dim lstAttributes = GetMetaDataAttributes(context, stdsw)

            'Daten aus der DB lesen
            Dim dtMeta1 As DataTable = sql.Read($"SELECT * FROM MetaData WHERE {MetaData.GUID}='{EscapeQuotes(dpstaskidswx)}'", False)
            ' dtKalk1 also serves IsRootRow as the list of Swx parents.
            Dim dtKalk1 As DataTable = sql.Read($"SELECT * FROM ParentChild WHERE {ParentChild.GUID}='{EscapeQuotes(dpstaskidswx)}'", False)

            'SWOOD-Bauteile die in SWX nicht vorhanden sind
            Dim dtMetaExtra As DataTable = sql.Read($"SELECT * FROM MetaData WHERE {MetaData.GUID}='{EscapeQuotes(dpstaskidswood)}' AND {stdsw.Documents.HerkunftZeile.Field}<>'{EscapeQuotes(stdsw.Zeilentyp.Projektdaten)}' AND NOT EXISTS (SELECT * FROM ParentChild WHERE ParentChild.{ParentChild.GUID}=MetaData.{MetaData.GUID} AND ParentChild.{ParentChild.DPSGUIDChild}=MetaData.{MetaData.DPSGUID})", False)
            ' dtMetaExtra (above) keeps Swood rows that never appear as a child, minus the
            ' project-data row; this query keeps the rows that do appear as a child, the pool
            ' TraverseParentChildAndCopy copies from.
            Dim dtMetaExtraChilds As DataTable = sql.Read($"SELECT * FROM MetaData WHERE {MetaData.GUID}='{EscapeQuotes(dpstaskidswood)}' AND EXISTS (SELECT * FROM ParentChild WHERE ParentChild.{ParentChild.GUID}=MetaData.{MetaData.GUID} AND ParentChild.{ParentChild.DPSGUIDChild}=MetaData.{MetaData.DPSGUID})", False)
            Dim dtKalkExtraChilds As DataTable = sql.Read($"SELECT * FROM ParentChild WHERE {ParentChild.GUID}='{EscapeQuotes(dpstaskidswood)}'", False)

            'Tabellen erzeugen
            Dim dtMeta2 As DataTable = sql.Read($"SELECT * FROM MetaData WHERE 1=0", False)
            ' WHERE 1=0 yields no rows but the table's columns, so NewRow works on these tables
            ' and sql.Insert can take them.
            Dim dtKalk2 As DataTable = sql.Read($"SELECT * FROM ParentChild WHERE 1=0", False)

            'Einträge in Tabelle MetaData sammeln und einfügen --------------------------------------------------------
            For Each rowx As DataRow In dtMeta1.Rows

                ' Only GUID, DPSGUID and the listed AttributeNN columns are set; every other
                ' MetaData column keeps its default.
                Dim newrow As DataRow = dtMeta2.NewRow
                newrow(MetaData.GUID) = dpstaskid
                dtMeta2.Rows.Add(newrow)
                newrow(MetaData.DPSGUID) = rowx(MetaData.DPSGUID)

                ' All listed attributes are copied. Empty ones are filled from the swood head in
                ' the fill step at the end of the head loop.
                For Each alias1 As AliasElement In lstAttributes
                    newrow(alias1.Attribute) = rowx(alias1.Attribute)
                Next

            Next

            ' dv1 shows the merged copies, so the rows it collects are the rows that get inserted,
            ' and the fill step below changes them in place.
            Dim dv1 As DataView = New DataView(dtMeta2)
            Dim dv2 As DataView = Nothing

            ' dv2 is set only when both queries returned a table; without it heads are still
            ' matched and filled, but no links are copied.
            If dtMetaExtraChilds IsNot Nothing AndAlso dtKalkExtraChilds IsNot Nothing Then
                Dim dv11 As DataView = New DataView(dtMetaExtraChilds)
                dv2 = New DataView(dtKalkExtraChilds)
            End If

            For Each rowhead As DataRow In dtMetaExtra.Rows

                Dim filter As String = ""

                ' Only the three entries GetMetaDataAttributes marks with Index take part. With
                ' Parameters 1, 2, 3 and a head whose third value is DBNull the filter reads
                ' ISNULL(Attribute01,'')='a' AND ISNULL(Attribute02,'')='b' AND
                ' ISNULL(Attribute03,'')=''; EscapeQuotes turns DBNull into an empty string and
                ' ISNULL maps null columns to '', so missing values on both sides match.
                For Each alias1 As AliasElement In lstAttributes.Where(Function(itm) itm.Index)
                    If Not String.IsNullOrEmpty(filter) Then
                        filter &= " AND "
                    End If
                    filter &= $"ISNULL({alias1.Attribute},'')='{EscapeQuotes(rowhead(alias1.Attribute))}'"
                Next

                dv1.RowFilter = filter

                Dim lstRows As List(Of DataRow) = New List(Of DataRow)

                If dv1.Count > 0 Then
                    For Each rowView1 As DataRowView In dv1
                        lstRows.Add(rowView1.Row)
                    Next
                End If

                'Jetzt baue ich die Kalkulationsstruktur auf
                If dv2 IsNot Nothing AndAlso lstRows.Count > 0 Then
                    ' Picks the Swood links whose parent is this head, that is its direct
                    ' children.
                    dv2.RowFilter = $"{ParentChild.DPSGUIDParent}='{rowhead(MetaData.DPSGUID)}'"
                    For Each rk As DataRowView In dv2

                        Dim isroot As Boolean = False

                        'Prüfen, ob es ein neuer Root-Knoten ist
                        For Each rowc As DataRow In lstRows

                            ' For a head that is not a Bauteil the link is copied under every
                            ' matched row; for a Bauteil head, only under matched rows that
                            ' already have a parent in dtKalk1, so a matched Swx root gets no new
                            ' children.
                            If (Not rowhead(stdsw.Documents.HerkunftZeile.Field).Equals(stdsw.HerkunftZeile.Bauteil)) OrElse (Not IsRootRow(dtKalk1, rowc(MetaData.DPSGUID))) Then
                                Dim newrow As DataRow = dtKalk2.NewRow
                                'Zeile übernehemen
                                newrow.ItemArray = rk.Row.ItemArray
                                'GUID überschreiben
                                newrow(ParentChild.GUID) = dpstaskid
                                ' The copy keeps the child and all other columns of the Swood
                                ' link; only the task GUID and the parent change.
                                newrow(ParentChild.DPSGUIDParent) = rowc(MetaData.DPSGUID)
                                dtKalk2.Rows.Add(newrow)
                                isroot = True
                            End If
                        Next

                        If isroot Then
                            ' Fresh views are passed so the traversal's RowFilter changes leave
                            ' dv2, which the enclosing loop is still enumerating, untouched. The
                            ' subtree is copied once, however many matched rows received the link.
                            TraverseParentChildAndCopy(dtMeta2, dtKalk2, New DataView(dtMetaExtraChilds), New DataView(dtKalkExtraChilds), dpstaskid, rk(ParentChild.DPSGUIDChild).ToString)
                        End If

                    Next

                End If

                'Abschließend die Attribute auffüllen
                For Each rowc As DataRow In lstRows
                    For Each alias1 As AliasElement In lstAttributes
                        ' Only empty values are replaced, so values already in the copied Swx row
                        ' win; DBNull counts as empty because its ToString is empty.
                        If String.IsNullOrEmpty(rowc(alias1.Attribute).ToString) Then
                            rowc(alias1.Attribute) = rowhead(alias1.Attribute)
                        End If
                    Next
                Next

            Next

            ' The Swx links follow the links built from the heads, changed only in their GUID.
            For Each rowp As DataRow In dtKalk1.Rows
                Dim newrow As DataRow = dtKalk2.NewRow
                newrow.ItemArray = rowp.ItemArray
                newrow(ParentChild.GUID) = dpstaskid
                dtKalk2.Rows.Add(newrow)
            Next

            'Jetzt das Projektdaten-Bauteil einfügen
            Dim dtProjectData As DataTable = sql.Read($"SELECT * FROM MetaData WHERE {MetaData.GUID}='{EscapeQuotes(dpstaskidswood)}' AND {stdsw.Documents.HerkunftZeile.Field}='{EscapeQuotes(stdsw.Zeilentyp.Projektdaten)}'", False)
            ' Only the first project-data row is used; InsertAt 0 makes it the first row of
            ' dtMeta2.
            If dtProjectData.Rows.Count > 0 Then
                Dim newrow As DataRow = dtMeta2.NewRow
                newrow.ItemArray = dtProjectData.Rows(0).ItemArray
                newrow(MetaData.GUID) = dpstaskid
                dtMeta2.Rows.InsertAt(newrow, 0)
            End If

            sql.Insert(dtMeta2)
            sql.Insert(dtKalk2)
        End Sub

        ''' <summary>
        ''' Starts with the three Index entries from erp.Documents, then adds each item of the
        ''' Assembly, Part and Multibody link sets whose name is not yet listed, compared ignoring
        ''' case, so the first entry with a name keeps its column.
        ''' </summary>
        Private Function GetMetaDataAttributes(context As IRunContext, erp As StdXmlPre2) As List(Of AliasElement)
            'Liste mit zusätzlichen Attributen, die in die Tabelle MetaData geschrieben werden sollen
            Dim lstAttributes As List(Of AliasElement) = New List(Of AliasElement) From {
                    New AliasElement With {.Name = erp.Documents.Dateiname.Name, .Parameter = erp.Documents.Dateiname.Attribute, .Index = True},
                    New AliasElement With {.Name = erp.Documents.Konfiguration.Name, .Parameter = erp.Documents.Konfiguration.Attribute, .Index = True},
                    New AliasElement With {.Name = erp.Documents.Zuschnittselement.Name, .Parameter = erp.Documents.Zuschnittselement.Attribute, .Index = True}
                    }

            Dim tblset As TableLinkSets2 = New TableLinkSets2(erp)
            For Each tblset1 As TableLinkSets2.TableLinkSet2 In {tblset.Assembly, tblset.Part, tblset.Multibody}.ToList
                For Each item1 As TableLinkSets2.TableLinkSetItem2 In tblset1.Items
                    Dim tlitem1 As TableLinkSets2.TableLinkSetItem2 = item1
                    If lstAttributes.Where(Function(item) item.Name.Equals(tlitem1.Name, StringComparison.OrdinalIgnoreCase)).FirstOrDefault Is Nothing Then
                        ' Substring(9) drops the nine-character "Attribute" prefix: "Attribute07"
                        ' gives Val("07") = 7. Nothing numeric after the prefix gives 0, and a
                        ' value shorter than nine characters makes Substring throw.
                        lstAttributes.Add(New AliasElement With {.Name = tlitem1.Name, .Parameter = CInt(Val(tlitem1.Attribute.Substring(9)))})
                    End If
                Next
            Next

            Return lstAttributes
        End Function


        ''' <summary>
        ''' Copies, under the merged task GUID, the Swood MetaData rows of solrotiaGuidChild and
        ''' then each Swood link below it, recursing into every link's child so the subtree is
        ''' copied depth first; it stops at nodes that are no parent in the links.
        ''' </summary>
        Private Sub TraverseParentChildAndCopy(dtMetaDataMerged As DataTable, dtParentChildMerged As DataTable, dvMetaDataSwoodAdd As DataView, dvParentChildSwoodAdd As DataView, solrotiaTaskIdMerged As String, solrotiaGuidChild As String)

            dvMetaDataSwoodAdd.RowFilter = $"{MetaData.DPSGUID}='{solrotiaGuidChild}'"
            For Each rowmd As DataRowView In dvMetaDataSwoodAdd
                Dim newrow As DataRow = dtMetaDataMerged.NewRow
                newrow.ItemArray = rowmd.Row.ItemArray
                newrow(MetaData.GUID) = solrotiaTaskIdMerged
                dtMetaDataMerged.Rows.Add(newrow)
            Next

            dvParentChildSwoodAdd.RowFilter = $"{ParentChild.DPSGUIDParent}='{solrotiaGuidChild}'"
            For Each rowpc As DataRowView In dvParentChildSwoodAdd
                Dim newrow As DataRow = dtParentChildMerged.NewRow
                newrow.ItemArray = rowpc.Row.ItemArray
                newrow(ParentChild.GUID) = solrotiaTaskIdMerged
                dtParentChildMerged.Rows.Add(newrow)
                TraverseParentChildAndCopy(dtMetaDataMerged, dtParentChildMerged, dvMetaDataSwoodAdd, dvParentChildSwoodAdd, solrotiaTaskIdMerged, CStr(newrow(ParentChild.DPSGUIDChild)))
            Next

        End Sub

        ''' <summary>
        ''' True when no Swx link names dpsguid as its child, meaning the row has no parent in
        ''' dtKalk1.
        ''' </summary>
        Private Function IsRootRow(dtParentChild As DataTable, dpsguid As String)
            Return New DataView(dtParentChild) With {.RowFilter = $"{ParentChild.DPSGUIDChild}='{dpsguid}'"}.Count = 0
        End Function

        ''' <summary>
        ''' Doubles single quotes so a value fits inside a '...' literal of SQL text or a DataView
        ''' filter: O'Neil becomes O''Neil. Nothing and DBNull both give an empty string.
        ''' </summary>
        Private Shared Function EscapeQuotes(value As Object) As String
            Return Convert.ToString(value).Replace("'", "''")
        End Function

    End Class
End Namespace
