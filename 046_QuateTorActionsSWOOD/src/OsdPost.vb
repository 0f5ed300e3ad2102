' Writes one DPS task's data as an STK control file, as a workflow action. Run resolves its
' properties through the run context, reads the task's MetaData and ParentChild rows, and loads
' the field mapping from the XML control file. Before writing, CheckVirtualColumnForParameter adds
' columns and KantenOsd fills edge order and miter values into the shared rows; both must run
' before any ExportRow call, which reads those rows. Rows are then joined into MetaDataParentChild
' pairs and walked as a tree: project, positions, parts (recursively), edge sub-rows, then the
' position and project trailing sections. ExportRow writes each section as a caption followed by
' name/value line pairs, filtered by the selected Version through VersionOk.
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports QuateTor.Interfaces

''' <summary>
''' Action registered under a fixed GUID with sub-actions and timeouts disabled; the host sets the
''' properties below and then calls Run, and VersionOk reads the Version property during export.
''' </summary>
<ActionAttribute("{6130D9A7-E703-4763-AA13-18787B599C44}", Name:="OsdPostprocessor", Title:="OsdPostprocessor_Title", _
 Description:="OsdPostprocessor_Description", Category:="Global_Category_SwoodExportPost", Position:=1, _
 AllowSubAction:=False, UseTimeout:=False)> _
Public Class OsdPost
    Implements IAction

#Region "Properties"
#Region "Input Properties"
    ''' <summary>
    ''' Resolved through context variables in Run; the result selects the rows of both tables by
    ''' their GUID column.
    ''' </summary>
    <DisplayName("Global_DpsTaksId_DisplayName")> _
    <Description("Global_DpsTaksId_Import_Description")> _
    <PropertyOrder(1)> _
    <Required()> _
    <Variable(False)> _
    <CategoryOrder("Global_Category_Input", 1)> _
    Public Property DpsTaskId As String = "%GUID%"

    ''' <summary>
    ''' Resolved through variables and then completed by context.PathCompletion; together with
    ''' XmlNode it selects the mapping that StdXmlOsd loads.
    ''' </summary>
    <DisplayName("Global_XmlControlFile_DisplayName")> _
    <Description("Global_XmlControlFile_Description")> _
    <PropertyOrder(2)> _
    <Required()> _
    <FileAttribute(FileAttribute.FileDialog.Open, "Global_XmlControlFile_DialogTitle", "Global_XmlControlFile_DialogFilter")> _
    <SyntaxEditor(SyntaxEditorAttribute.SyntaxType.XML, SyntaxEditorAttribute.IoType.Input, False, "Global_XmlControlFile_DisplayName", "Global_XmlControlFile_DialogTitle", "Global_XmlControlFile_DialogFilter")> _
    <Variable(False)> _
    <CategoryOrder("Global_Category_Input", 1)> _
    Public Property XmlFile As String = "OW.xml"

    ''' <summary>
    ''' Name of the node inside the control file that holds the OSD mapping.
    ''' </summary>
    <DisplayName("Global_XmlNode_DisplayName")> _
    <Description("Global_XmlNode_Description")> _
    <PropertyOrder(3)> _
    <Required()> _
    <Variable(False)> _
    <CategoryOrder("Global_Category_Input", 1)> _
    Public Property XmlNode As String = "ERP-OSD"

    ''' <summary>
    ''' Controls the value written after #version and, through VersionOk, which types and parameters
    ''' ExportRow writes.
    ''' </summary>
    <DisplayName("OsdExport_Version_DisplayName")> _
    <Description("OsdExport_Version_Description")> _
    <PropertyOrder(4)> _
    <CategoryOrder("Global_Category_Input", 1)> _
    Public Property Version As VersionEnum = VersionEnum.Version_7_3_2_XXL

    'Eigenschaft Datasource
    <CategoryOrder("Global_Category_Datasource", 2)> _
    <DisplayName("Global_Datasource_DisplayName")> _
    <Description("Global_Datasource_Description")> _
    <DefaultValue("Global_Datasource_DefaultValue")> _
    <PropertyOrder(1)> _
    <Required()> _
    <Variable(True)> _
    Public Property Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue

#End Region
#Region "Output Properties"
    'Export to STK
    <DisplayName("OsdPostprocessor_StkFile_DisplayName")> _
    <Description("OsdPostprocessor_StkFile_Description")> _
    <CategoryOrder("Global_Category_Output", 3)> _
    <PropertyOrder(1)> _
    <Variable(False)> _
    <Required()> _
    Public Property StkFile As String = ""

#End Region
#End Region
#Region "Run"
    ''' <summary>
    ''' Validates the inputs and throws ApplicationException with a localized message on any missing
    ''' one. It then prepares the rows, writes the file sequentially, and closes it even when
    ''' writing fails.
    ''' </summary>
    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run
        'Prüfung der Eigenschaften
        If String.IsNullOrEmpty(Me.DpsTaskId) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDpsTaksId)
        ' Emptiness is tested on the raw property; the resolved value is used only to build the
        ' SQL filters.
        Dim dpsTaskId = context.Variable.Resolve(Me.DpsTaskId)
        Dim xmlFile = context.PathCompletion(context.Variable.Resolve(Me.XmlFile))
        If String.IsNullOrEmpty(Me.XmlFile) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_XmlControlFileMustBeSubmitted)
        If String.IsNullOrEmpty(xmlFile) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoXmlControlFileInVariable)
        Dim xmlNode = context.Variable.Resolve(Me.XmlNode)
        If String.IsNullOrEmpty(xmlNode) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_XmlControlNodeMustBeSubmitted)
        Dim stkFile = context.PathCompletion(context.Variable.Resolve(Me.StkFile))
        If String.IsNullOrEmpty(stkFile) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_ExportFileMustBeSubmitted)

        'Datasource aus Variable holen
        Dim ds As Dictionary(Of String, Object) = Nothing
        ' The variable must hold a Dictionary(Of String, Object); any other type makes CType throw
        ' InvalidCastException before the check below.
        ds = CType(context.Variable.Get(Me.Datasource), Dictionary(Of String, Object))
        ' A missing dictionary, or one that SqlUtil.CheckDatasource rejects, stops the run with a
        ' message that names the variable.
        If ds Is Nothing OrElse Not SqlUtil.CheckDatasource(ds) Then Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Me.Datasource))
        Dim db = New SqlUtil(ds)

        ' Every OSD type and parameter used below comes from this mapping object.
        Dim osd = New ERP.StdXmlOsd(xmlFile, xmlNode)

        'Die Daten anhand DpsTaskId aus der Datasource taskdata holen
        Dim dpsTaskIdSql = If(dpsTaskId, "").Replace("'", "''")
        ' Single quotes are doubled so the GUID stays inside the SQL literal, e.g. a'b becomes
        ' a''b.
        Dim dtMD = db.Read(String.Format("SELECT * FROM MetaData WHERE GUID='{0}'", dpsTaskIdSql), False)
        Dim dtPC = db.Read(String.Format("SELECT * FROM ParentChild WHERE GUID='{0}'", dpsTaskIdSql), False)

        ' The column check runs on the raw tables, before any virtual columns are added.
        osd.CheckColumnsExistsForPre(dtMD, dtPC)

        'Virtuelle Spalten füllen und in die Tabellen eintragen
        Dim typs As ERP.StdXmlOsd.XmlTypeOsd() = {osd.Teiledaten.KantenskizzeKantehinten, osd.Teiledaten.KantenskizzeKantelinks, osd.Teiledaten.KantenskizzeKanteoben, osd.Teiledaten.KantenskizzeKanterechts, osd.Teiledaten.KantenskizzeKanteunten, osd.Teiledaten.KantenskizzeKantevorn}
        ' Each of the six edge sides gets the three virtual parameters, while veneer gets only the
        ' processing order. This must precede KantenOsd and ExportRow, which read the para.Field
        ' values set here.
        For Each typ In typs
            CheckVirtualColumnForParameter(dtMD, dtPC, typ, "#gehrung_vorgaenger")
            CheckVirtualColumnForParameter(dtMD, dtPC, typ, "#gehrung_nachfolger")
            CheckVirtualColumnForParameter(dtMD, dtPC, typ, "#bearbeitungsreihenfolge")
        Next
        CheckVirtualColumnForParameter(dtMD, dtPC, osd.Teiledaten.KantenskizzeFurnier, "#bearbeitungsreihenfolge")

        ' öffnet die Führungsdatei
        Dim fileStk = New StreamWriter(stkFile, False, Encoding.Default) With {.NewLine = Nothing}
        ' The StreamWriter was created before Try with append False, so an existing file is
        ' overwritten; Finally closes it on every path.
        Try

        'Version schreiben
        fileStk.WriteLine("//Version//")
        ' A Version value without a matching case leaves nothing after #version.
        fileStk.WriteLine("#version")
        Select Case Version
            Case VersionEnum.Version_7_3_2_XXL
                fileStk.WriteLine("XXL")
            Case VersionEnum.Version_7_3_2_XL
                fileStk.WriteLine("XL")
            Case VersionEnum.Version_7_3_2_S
                fileStk.WriteLine("S")
        End Select

        ' Pairs each ParentChild row with the MetaData row of the same GUID whose DPSGUID equals
        ' its DPSGUIDChild. ParentChild rows without a match are dropped, and several matches
        ' yield several pairs.
        Dim mdpcList As List(Of ERP.StdXml.MetaDataParentChild) = (From pc As DataRow In dtPC.Rows Join md As DataRow In dtMD.Rows On pc("GUID") Equals md("GUID") And pc("DPSGUIDChild") Equals md("DPSGUID") Select New ERP.StdXml.MetaDataParentChild(md, pc)).ToList

        'Kantenverleimung an den Teilen ändern
        KantenOsd(mdpcList, osd)

        'Projektdaten
        For Each rowPC In (From mdpc In mdpcList Where mdpc.pc(osd.ParentChild.Zeilentyp.Field).ToString.Equals(osd.Projektdaten.Zeilentyp, StringComparison.OrdinalIgnoreCase) Select mdpc).ToList
            'Projektdaten
            ExportRow(mdpcList, rowPC, osd.Projektdaten, "//Projektdaten//", osd, fileStk, True)
            'Positionsdaten
            For Each mdpc In (From md In mdpcList Where md.pc(osd.ParentChild.Zeilentyp.Field).ToString.Equals(osd.Positionsdaten.Zeilentyp, StringComparison.OrdinalIgnoreCase) AndAlso md.pc("DPSGUIDParent").ToString.Equals(rowPC.pc("DPSGUIDChild")) Select md).OrderBy(Function(item) Val(item.pc(osd.ParentChild.PositionPosNr.Field))).ToList
                ' Positions are the children of the current project row, ordered numerically by
                ' Val of their position number, so "10" follows "9", and non-numeric numbers (Val
                ' 0) come first. Only Projektdaten forces its caption; other sections appear only
                ' when they have a value.
                ExportRow(mdpcList, mdpc, osd.Positionsdaten, "//Positionsdaten//", osd, fileStk, False)
                ' Belagsdaten is read from the same pair as the position; only the mapped
                ' parameters differ.
                ExportRow(mdpcList, mdpc, osd.Positionsdaten.Belagsdaten, "//Belagsdaten//", osd, fileStk, False)

                'Teiledaten
                Dim teileList = GetTeileList(mdpcList, mdpc.pc("DPSGUIDChild").ToString, osd)
                ' GetTeileList returns parts depth-first with their sub-parts; this comparer then
                ' reorders the whole flat list.
                teileList.Sort(New StdPost.TeileSort(osd))
                For Each mdpcTeile In teileList
                    'Teiledaten
                    ExportRow(mdpcList, mdpcTeile, osd.Teiledaten, "//Teiledaten//", osd, fileStk, False)

                    'Kantenskizze-Kanten
                    Dim mdpcSub As ERP.StdXml.MetaDataParentChild = Nothing
                    ' Edge sides are looked up among the part's children and written in a fixed
                    ' order: left, right, front, back, top, bottom, veneer. At most one row per
                    ' side is written, the first match.
                    mdpcSub = GetSubRow(mdpcList, mdpcTeile, osd.Teiledaten.KantenskizzeKantelinks, osd)
                    If mdpcSub IsNot Nothing Then ExportRow(mdpcList, mdpcSub, osd.Teiledaten.KantenskizzeKantelinks, "//Kantenskizze-Kantelinks//", osd, fileStk, False)
                    mdpcSub = GetSubRow(mdpcList, mdpcTeile, osd.Teiledaten.KantenskizzeKanterechts, osd)
                    If mdpcSub IsNot Nothing Then ExportRow(mdpcList, mdpcSub, osd.Teiledaten.KantenskizzeKanterechts, "//Kantenskizze-Kanterechts//", osd, fileStk, False)
                    mdpcSub = GetSubRow(mdpcList, mdpcTeile, osd.Teiledaten.KantenskizzeKantevorn, osd)
                    If mdpcSub IsNot Nothing Then ExportRow(mdpcList, mdpcSub, osd.Teiledaten.KantenskizzeKantevorn, "//Kantenskizze-Kantevorne//", osd, fileStk, False)
                    mdpcSub = GetSubRow(mdpcList, mdpcTeile, osd.Teiledaten.KantenskizzeKantehinten, osd)
                    If mdpcSub IsNot Nothing Then ExportRow(mdpcList, mdpcSub, osd.Teiledaten.KantenskizzeKantehinten, "//Kantenskizze-Kantehinten//", osd, fileStk, False)
                    mdpcSub = GetSubRow(mdpcList, mdpcTeile, osd.Teiledaten.KantenskizzeKanteoben, osd)
                    If mdpcSub IsNot Nothing Then ExportRow(mdpcList, mdpcSub, osd.Teiledaten.KantenskizzeKanteoben, "//Kantenskizze-Kanteoben//", osd, fileStk, False)
                    mdpcSub = GetSubRow(mdpcList, mdpcTeile, osd.Teiledaten.KantenskizzeKanteunten, osd)
                    If mdpcSub IsNot Nothing Then ExportRow(mdpcList, mdpcSub, osd.Teiledaten.KantenskizzeKanteunten, "//Kantenskizze-Kanteunten//", osd, fileStk, False)
                    mdpcSub = GetSubRow(mdpcList, mdpcTeile, osd.Teiledaten.KantenskizzeFurnier, osd)
                    If mdpcSub IsNot Nothing Then ExportRow(mdpcList, mdpcSub, osd.Teiledaten.KantenskizzeFurnier, "//Kantenskizze-Furnier//", osd, fileStk, False)

                    'Kantenskizze-Richtung
                    ExportRow(mdpcList, mdpcTeile, osd.Teiledaten.KantenskizzeRichtung, "//Kantenskizze-Richtung//", osd, fileStk, False)
                    'Freie Felder
                    ExportRow(mdpcList, mdpcTeile, osd.Teiledaten.FreieFelder, "//Freie-Felder//", osd, fileStk, False)
                    'NC-Destination
                    ExportRow(mdpcList, mdpcTeile, osd.Teiledaten.NcDestination, "//NC-Destination//", osd, fileStk, False)
                    'ErpArbeitsgang
                    ExportRow(mdpcList, mdpcTeile, osd.Teiledaten.Arbeitsgaenge, "//Arbeitsgaenge//", osd, fileStk, False)
                Next

                'Fremdleistung
                ExportRow(mdpcList, mdpc, osd.Positionsdaten.Fremdleistung, "//Fremdleistung//", osd, fileStk, False)
                'Sollstunden
                ExportRow(mdpcList, mdpc, osd.Positionsdaten.Sollstunden, "//Sollstunden//", osd, fileStk, False)
                'Endberechnung
                ExportRow(mdpcList, mdpc, osd.Positionsdaten.Endberechnung, "//Endberechnung//", osd, fileStk, False)
            Next

            'Projektinfo
            ExportRow(mdpcList, rowPC, osd.Projektdaten.Projektinfo, "//Projektinfo//", osd, fileStk, False)
        Next

        ' Flushes before Close so buffered lines reach the file.
        fileStk.Flush()
        Finally
        fileStk.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Recursively collects part rows whose Zeilentyp is the part type and whose parent is guid,
    ''' each followed directly by its own sub-parts. For position P with parts A and B, where A has
    ''' sub-part A1, the result is A, A1, B. Children of other row types are not descended into.
    ''' </summary>
    Private Function GetTeileList(ByVal mdpcList As List(Of ERP.StdXml.MetaDataParentChild), ByVal guid As String, ByVal osd As ERP.StdXmlOsd) As List(Of ERP.StdXml.MetaDataParentChild)
        Dim mdpcT = (From mdpc In mdpcList Where mdpc.pc(osd.ParentChild.Zeilentyp.Field).ToString.Equals(osd.Teiledaten.Zeilentyp, StringComparison.OrdinalIgnoreCase) AndAlso mdpc.pc("DPSGUIDParent").ToString.Equals(guid)).ToList

        Dim mdpcTL = New List(Of ERP.StdXml.MetaDataParentChild)

        For Each mdpcT1 In mdpcT
            ' A new pair wraps the same md and pc rows, so edits made through either pair reach
            ' the same DataRows.
            mdpcTL.Add(New ERP.StdXml.MetaDataParentChild(mdpcT1.md, mdpcT1.pc))

            Dim mdpcTiL = GetTeileList(mdpcList, CStr(mdpcT1.pc("DPSGUIDChild")), osd)
            If mdpcTiL.Count > 0 Then mdpcTL.AddRange(mdpcTiL)
        Next

        Return mdpcTL
    End Function
    ''' <summary>
    ''' Finds the first row whose MetaData Zeilentyp and ZeilentypId match typeOsd
    ''' (case-insensitive) and whose parent is the given row's DPSGUIDChild, or returns Nothing. The
    ''' GUID comparison is case-sensitive.
    ''' </summary>
    Private Function GetSubRow(ByVal mdpcList As List(Of ERP.StdXml.MetaDataParentChild), ByVal mdpc As ERP.StdXml.MetaDataParentChild, ByVal typeOsd As ERP.StdXmlOsd.XmlTypeOsd, ByVal osd As ERP.StdXmlOsd) As ERP.StdXml.MetaDataParentChild
        Dim dpsGuidParent = mdpc.pc("DPSGUIDChild").ToString
        Return (From item In mdpcList Where item.md(osd.MetaData.Zeilentyp.Field).ToString.Equals(typeOsd.Zeilentyp, StringComparison.OrdinalIgnoreCase) AndAlso item.md(osd.MetaData.ZeilentypId.Field).ToString.Equals(typeOsd.ZeilentypId, StringComparison.OrdinalIgnoreCase) AndAlso item.pc("DPSGUIDParent").ToString.Equals(dpsGuidParent) Select item).FirstOrDefault
    End Function

    ''' <summary>
    ''' Werte für Parameter in STK-Datei schreiben
    ''' </summary>
    Private Sub ExportRow(ByVal mdpcList As List(Of ERP.StdXml.MetaDataParentChild), ByVal mdpc As ERP.StdXml.MetaDataParentChild, ByVal typeOsd As ERP.StdXmlOsd.XmlTypeOsd, ByVal caption As String, ByVal osd As ERP.StdXmlOsd, ByVal sw As StreamWriter, Optional ByVal alwaysWriteCaption As Boolean = False)
        ' A type outside the selected version tier writes nothing, not even its caption.
        If Not VersionOk(typeOsd.Version) Then Exit Sub
        ' capt stays True while the caption is still unwritten; the caption is written lazily
        ' before the first value, so sections without values leave no trace in the file.
        Dim capt As Boolean = True
        If alwaysWriteCaption Then
            ' An empty line separates each section from the one before.
            sw.WriteLine("")
            sw.WriteLine(caption)
            capt = False
        End If
        For Each param As ERP.StdXmlOsd.XmlParameterOsd In typeOsd.Parameter
            If Not VersionOk(param.Version) Then Continue For
            ' se records whether a data value was written; the default value is used only when
            ' none was.
            Dim se As Boolean = False
            If Not String.IsNullOrEmpty(param.Table) AndAlso Not String.IsNullOrEmpty(param.Field) Then
                Dim rowItem As DataRow = Nothing
                ' A parameter with a TypeName takes its value from a child row found by GetSubRow
                ' with a type built from the parameter, rather than from mdpc itself.
                If Not String.IsNullOrEmpty(param.TypeName) Then
                    Dim mdpcSub = GetSubRow(mdpcList, mdpc, New ERP.StdXmlOsd.XmlTypeOsd(param), osd)
                    If mdpcSub IsNot Nothing Then
                        ' Table names other than MetaData or ParentChild leave rowItem Nothing, so
                        ' only the default can be written.
                        Select Case param.Table.ToLower
                            Case "metadata"
                                rowItem = mdpcSub.md
                            Case "parentchild"
                                rowItem = mdpcSub.pc
                        End Select
                    End If
                Else
                    Select Case param.Table.ToLower
                        Case "metadata"
                            rowItem = mdpc.md
                        Case "parentchild"
                            rowItem = mdpc.pc
                    End Select
                End If
                ' A missing column, or an empty or DBNull value (DBNull converts to an empty
                ' string), falls through to the default value.
                If rowItem IsNot Nothing AndAlso rowItem.Table.Columns.Contains(param.Field) AndAlso Not String.IsNullOrEmpty(rowItem(param.Field).ToString) Then
                    'Caption schreiben, falls noch nicht geschrieben, da in diesem Typ min. 1 Wert
                    If capt Then
                        sw.WriteLine("")
                        sw.WriteLine(caption)
                        capt = False
                    End If
                    ' Every entry is two lines: the parameter name, then its value.
                    sw.WriteLine(param.Name)
                    sw.WriteLine(rowItem(param.Field).ToString())
                    se = True
                End If
            End If
            ' A parameter without a Table or Field can still emit a fixed default value.
            If Not se AndAlso Not String.IsNullOrEmpty(param.Defaultvalue) Then
                'Caption schreiben, falls noch nicht geschrieben, da in diesem Typ min. 1 Wert
                If capt Then
                    sw.WriteLine("")
                    sw.WriteLine(caption)
                    capt = False
                End If
                sw.WriteLine(param.Name)
                sw.WriteLine(param.Defaultvalue)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Version tiers are cumulative: S covers S, XL covers S and XL, and XXL covers everything.
    ''' With Version set to XL, a parameter tagged S passes and one tagged XXL is skipped. A Version
    ''' outside the three cases returns False, which hides everything.
    ''' </summary>
    Private Function VersionOk(ByVal vers As VersionEnum) As Boolean
        Select Case Version
            Case VersionEnum.Version_7_3_2_S
                Return vers = VersionEnum.Version_7_3_2_S
            Case VersionEnum.Version_7_3_2_XL
                Return vers = VersionEnum.Version_7_3_2_S Or vers = VersionEnum.Version_7_3_2_XL
            Case VersionEnum.Version_7_3_2_XXL
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Fehlende Spalten in dtParentChild/dtMetaData können für virtuelle Parameter genutzt und in die Tabellen geschrieben werden
    ''' </summary>
    Private Sub CheckVirtualColumnForParameter(ByVal dtMetaData As DataTable, ByVal dtParentChild As DataTable, ByVal typ As ERP.StdXmlOsd.XmlTypeOsd, ByVal parameter As String)
        ' Acts only on types configured with both a Zeilentyp and a ZeilentypId, and only on
        ' parameters that name a Table but no Field. Such a parameter gets a new string column
        ' named from the type name plus the parameter name without "#", e.g. type X and
        ' #gehrung_vorgaenger give X_gehrung_vorgaenger.
        If Not String.IsNullOrEmpty(typ.Zeilentyp) AndAlso Not String.IsNullOrEmpty(typ.ZeilentypId) Then
            Dim para = typ.GetParameterByName(parameter)
            If para IsNot Nothing AndAlso Not String.IsNullOrEmpty(para.Table) AndAlso String.IsNullOrEmpty(para.Field) Then
                Dim fieldName = String.Format("{0}_{1}", typ.Name, para.Name.Replace("#", ""))
                ' The Exit Sub after the MetaData branch makes sure at most one table receives the
                ' column. If the column already exists, Field is left unset.
                If para.Table.Equals("MetaData", StringComparison.OrdinalIgnoreCase) AndAlso Not dtMetaData.Columns.Contains(fieldName) Then
                    para.Field = fieldName
                    dtMetaData.Columns.Add(fieldName, GetType(String))
                    Exit Sub
                End If
                If para.Table.Equals("ParentChild", StringComparison.OrdinalIgnoreCase) AndAlso Not dtParentChild.Columns.Contains(fieldName) Then
                    para.Field = fieldName
                    dtParentChild.Columns.Add(fieldName, GetType(String))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rewrites edge rows in memory before export. For each edge row that comes from SWOOD-XML, has
    ''' an article, and is of a configured edge type, it sets the processing order and, for the side
    ''' edges, the miter flags toward the previous and next edge, taken from the parent part's
    ''' corner values.
    ''' </summary>
    Private Sub KantenOsd(ByVal mdpcList As List(Of ERP.StdXml.MetaDataParentChild), ByVal erp As ERP.StdXmlOsd)
        Dim list As List(Of String) = New List(Of String) From {erp.Teiledaten.KantenskizzeKantehinten.Zeilentyp, erp.Teiledaten.KantenskizzeKantelinks.Zeilentyp, erp.Teiledaten.KantenskizzeKanteoben.Zeilentyp, erp.Teiledaten.KantenskizzeKanterechts.Zeilentyp, erp.Teiledaten.KantenskizzeKanteunten.Zeilentyp, erp.Teiledaten.KantenskizzeKantevorn.Zeilentyp, erp.Teiledaten.KantenskizzeFurnier.Zeilentyp}
        ' Duplicate and empty edge types are removed, so unconfigured sides match no rows.
        list = (From item In list Distinct).ToList
        list.RemoveAll(Function(item) String.IsNullOrEmpty(item))

        'Kantenteile vorfiltern
        Dim mdpcTeile = (From mdpc In mdpcList Where mdpc.pc("Attribute01").ToString.Equals("<SWOOD-XML>") AndAlso list.Contains(mdpc.pc(erp.ParentChild.Zeilentyp.Field).ToString) AndAlso Not String.IsNullOrEmpty(mdpc.md(erp.MetaData.Artikel.Field).ToString)).ToList

        'Internen Werkstoff ermitteln
        Dim mdpcWerkstoffIntern = From mdpc In mdpcList Where Not mdpc.pc("Attribute01").ToString.Equals("<SWOOD-XML>") AndAlso mdpc.pc(erp.ParentChild.Zeilentyp.Field).ToString.Equals(erp.ZeilentypTeiledaten) AndAlso mdpc.md(erp.MetaData.KantenVorBelag.Field).ToString.Equals("1", StringComparison.OrdinalIgnoreCase)
        ' Collects the DPSGUIDs of part rows that do not come from SWOOD-XML and have
        ' KantenVorBelag "1"; edges under these parts count as internal material.
        Dim werkstoffIntern = (From mdpc In mdpcWerkstoffIntern Select dpsGuid = mdpc.md("DPSGUID").ToString).Distinct.ToList

        For Each mdpcTeil In mdpcTeile
            ' The edge row's parent is matched case-insensitively against the internal-material
            ' list.
            Dim istWerkstoffIntern As Boolean = werkstoffIntern.Contains(CStr(mdpcTeil.pc("DPSGUIDParent")), StringComparer.OrdinalIgnoreCase)
            Dim re As String = mdpcTeil(erp.ParentChild.Zeilentyp, "")
            If re = erp.Teiledaten.KantenskizzeKantehinten.Zeilentyp OrElse re = erp.Teiledaten.KantenskizzeKantelinks.Zeilentyp OrElse re = erp.Teiledaten.KantenskizzeKanteoben.Zeilentyp OrElse re = erp.Teiledaten.KantenskizzeKanterechts.Zeilentyp OrElse re = erp.Teiledaten.KantenskizzeKanteunten.Zeilentyp OrElse re = erp.Teiledaten.KantenskizzeKantevorn.Zeilentyp Then
                Dim eckeVL As Boolean = False, eckeVR As Boolean = False, eckeHL As Boolean = False, eckeHR As Boolean = False
                ' The corner flags are taken from the parent part; a corner counts as mitred when
                ' its value is "5". A missing parent leaves every flag False, so both miter values
                ' become "0".
                Dim mdpc = DirectCast(GetRowByDpsGuid(mdpcList, mdpcTeil.DpsGuidParent), ERP.StdXml.MetaDataParentChild)
                If mdpc IsNot Nothing Then
                    eckeVL = mdpc(erp.MetaData.KantenEckeVL, "").Equals("5")
                    eckeVR = mdpc(erp.MetaData.KantenEckeVR, "").Equals("5")
                    eckeHL = mdpc(erp.MetaData.KantenEckeHL, "").Equals("5")
                    eckeHR = mdpc(erp.MetaData.KantenEckeHR, "").Equals("5")
                End If

                ' Maps the row's current order to the OSD order, which depends on whether the
                ' parent is internal material.
                Dim be As String = BearbeitungsreihenfolgeOsd(mdpcTeil(erp.MetaData.Reihenfolge, ""), istWerkstoffIntern)
                ' The side is matched by both Zeilentyp and ZeilentypId; a row with no matching
                ' side is skipped, so neither its order nor its miters are set.
                Dim typ = (From item In {erp.Teiledaten.KantenskizzeKantehinten, erp.Teiledaten.KantenskizzeKantelinks, erp.Teiledaten.KantenskizzeKanteoben, erp.Teiledaten.KantenskizzeKanterechts, erp.Teiledaten.KantenskizzeKanteunten, erp.Teiledaten.KantenskizzeKantevorn} Where item.Zeilentyp.Equals(mdpcTeil(erp.MetaData.Zeilentyp, "")) AndAlso item.ZeilentypId.Equals(mdpcTeil(erp.MetaData.ZeilentypId, ""))).FirstOrDefault
                If typ Is Nothing Then Continue For

                'Setzt die Bearbeitungsreihenfolge passend
                Dim para = typ.GetParameterByName("#bearbeitungsreihenfolge")
                Dim rowItem = If(para Is Nothing, Nothing, GetRowByParameter(mdpcTeil, para))
                ' Writes into the shared DataRow, which ExportRow reads later; the column is the
                ' one named by para.Field.
                If rowItem IsNot Nothing Then rowItem(para.Field) = be

                'Gehrung zu Vorgänger und Nachfolger setzen
                Dim paraVor = typ.GetParameterByName("#gehrung_vorgaenger")
                Dim paraNach = typ.GetParameterByName("#gehrung_nachfolger")
                Dim eckeV As String = "", eckeH As String = ""
                ' Corners are assigned going around the part: front goes from VL to VR, right from
                ' VR to HR, back from HR to HL, and left from HL to VL. For example, a right edge
                ' whose parent has KantenEckeVR "5" and KantenEckeHR "3" gets "1" before and "0"
                ' after. Any other ZeilentypId leaves both values empty.
                Select Case typ.ZeilentypId.ToUpper
                    Case "F" 'Vorne
                        eckeV = If(eckeVL, "1", "0")
                        eckeH = If(eckeVR, "1", "0")
                    Case "B" 'Hinten
                        eckeV = If(eckeHR, "1", "0")
                        eckeH = If(eckeHL, "1", "0")
                    Case "L" 'links
                        eckeV = If(eckeHL, "1", "0")
                        eckeH = If(eckeVL, "1", "0")
                    Case "R" 'rechts
                        eckeV = If(eckeVR, "1", "0")
                        eckeH = If(eckeHR, "1", "0")
                End Select

                Dim rowItemVor As DataRow = GetRowByParameter(mdpcTeil, paraVor)
                Dim rowItemNach As DataRow = GetRowByParameter(mdpcTeil, paraNach)
                ' A miter value is written only when the field is set, does not start with
                ' "Attribute", and exists as a column in the row's table.
                If rowItemVor IsNot Nothing AndAlso Not String.IsNullOrEmpty(paraVor.Field) AndAlso Not paraVor.Field.StartsWith("Attribute", StringComparison.OrdinalIgnoreCase) AndAlso rowItemVor.Table.Columns.Contains(paraVor.Field) Then rowItemVor(paraVor.Field) = eckeV
                If rowItemNach IsNot Nothing AndAlso Not String.IsNullOrEmpty(paraNach.Field) AndAlso Not paraNach.Field.StartsWith("Attribute", StringComparison.OrdinalIgnoreCase) AndAlso rowItemNach.Table.Columns.Contains(paraNach.Field) Then rowItemNach(paraNach.Field) = eckeH
            ElseIf re = erp.Teiledaten.KantenskizzeFurnier.Zeilentyp Then
                'Überprüft und setzt die Bearbeitungsreihenfolge "Furnier" passend
                Dim para = erp.Teiledaten.KantenskizzeFurnier.GetParameterByName("#bearbeitungsreihenfolge")
                ' The veneer order does not depend on the current order: it is "5" under internal
                ' material and "1" otherwise.
                If para IsNot Nothing Then
                    Dim rowItem = GetRowByParameter(mdpcTeil, para)
                    If rowItem IsNot Nothing Then rowItem(para.Field) = If(istWerkstoffIntern, "5", "1")
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the first pair whose MetaData DPSGUID matches case-insensitively, or Nothing;
    ''' callers cast the Object result back to MetaDataParentChild.
    ''' </summary>
    Private Function GetRowByDpsGuid(ByVal mdpcList As List(Of ERP.StdXml.MetaDataParentChild), ByVal dpsGuid As String) As Object
        Return (From item In mdpcList Where item.md("DPSGUID").ToString.Equals(dpsGuid, StringComparison.OrdinalIgnoreCase)).FirstOrDefault
    End Function

    ''' <summary>
    ''' Liefert die Bearbeitungsreihenfolge für die Kanten
    ''' </summary>
    ''' <param name="rhf">Die aktuell vorhandene Reihenfolge</param>
    ''' <param name="anleimer">Der Teil ist ein Anleimer</param>
    ''' <returns>Die Reihenfolge OSD-Version</returns>
    Private Function BearbeitungsreihenfolgeOsd(ByVal rhf As String, ByVal anleimer As Boolean) As String
        ' Orders "1" to "4" are kept for internal material and shifted up by one otherwise, e.g.
        ' "2" becomes "3". Any other input returns "", which ExportRow treats as empty, so the
        ' default value applies.
        Select Case rhf
            Case "4"
                Return If(anleimer, "4", "5")
            Case "3"
                Return If(anleimer, "3", "4")
            Case "2"
                Return If(anleimer, "2", "3")
            Case "1"
                Return If(anleimer, "1", "2")
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Selects md or pc by a case-insensitive table name; any other name returns Nothing.
    ''' </summary>
    Private Function GetRowByParameter(ByVal mdpc As ERP.StdXml.MetaDataParentChild, ByVal para As ERP.StdXml.XmlParameter) As DataRow
        Dim rowItem As DataRow = Nothing
        Select Case para.Table.ToLower
            Case "metadata"
                rowItem = mdpc.md
            Case "parentchild"
                rowItem = mdpc.pc
        End Select
        Return rowItem
    End Function
#End Region

#Region "Enums"
    ''' <summary>
    ''' Numbered 1 to 3 from smallest to largest tier; VersionOk compares tiers case by case, not
    ''' numerically, and Description supplies the label.
    ''' </summary>
    Public Enum VersionEnum
        <Description("S")>
        Version_7_3_2_S = 1

        <Description("XL")>
        Version_7_3_2_XL = 2

        <Description("XXL")>
        Version_7_3_2_XXL = 3
    End Enum

#End Region

End Class
