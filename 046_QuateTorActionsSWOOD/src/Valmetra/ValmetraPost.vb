' Exports one task's project tree from the MetaData and ParentChild tables into a text file of
' comma-separated quoted fields, one line per exported row. Run checks and resolves the settings,
' reads both tables for the task GUID and joins them into MetaDataParentChild items. It then walks
' the first project row: its positions in position-number order, and for positions without an
' article number their parts through ExportTeileRecursiv, which also writes each part's NC rows,
' optional layer rows and subparts depth first. ExportRow turns one row into a line from the
' parameters of its row type, handing the Beläge and Kanten fields to GetBelaege and GetKanten.
' LayerzeileData carries values from a part line to its layer lines, so the part line must be
' built first.
Imports System.Text
Imports QuateTor.Actions.SWOOD.ERP
Imports QuateTor.Interfaces
Imports System.Drawing.Design
Imports System.ComponentModel.Design
Imports System.ComponentModel

Namespace Valmetra
<Action("{B6DC3FE9-A6C9-491C-A219-FE8370C106B2}", Name:="ValmetraPostprocessor",
        Title:="ValmetraPostprocessor_Title", Description:="ValmetraPostprocessor_Description", Category:="Global_Category_SwoodExportPost",
        Position:=4, AllowSubAction:=False, UseTimeout:=False)>
Partial Public Class ValmetraPost
  Implements IAction

  ''' <summary>
  ''' Separator placed between the quoted fields of one output line.
  ''' </summary>
  Private Const CDelimiter = ","
  ''' <summary>
  ''' Default corner processing table, one Name=Code per line. GetEckbearbeitung parses it into the
  ''' dictionary that ReadKantenInfo consults, e.g. Gehrung=10 maps Gehrung to 10.
  ''' </summary>
  Private Const CEckbearbneitung As String = "Gehrung=10" & vbCrLf &
                                 "Rund=20" & vbCrLf &
                                 "Fase=30"

  ''DPS-Variable mit der TaskId (als GUID)
  ''<remarks>Variable</remarks>
  <CategoryOrder("Global_Category_Input", 1)>
  <DisplayName("Global_DpsTaksId_DisplayName")>
  <Description("Global_DpsTaksId_Import_Description")>
  <PropertyOrder(1)>
  <Required>
  <Variable(False)>
  Public Property DpsTaskId As String = "%GUID%"

  ''Die Datei mit den XML Knotenbeschreibungen
  ''<remarks>Variable</remarks>
  <CategoryOrder("Global_Category_Input", 1)>
  <DisplayName("Global_XmlControlFile_DisplayName")>
  <Description("Global_XmlControlFile_Description")>
  <PropertyOrder(2)>
  <Required>
  <File(FileAttribute.FileDialog.Open, "Global_XmlControlFile_DialogTitle", "Global_XmlControlFile_DialogFilter")>
  <SyntaxEditor(SyntaxEditorAttribute.SyntaxType.Xml, SyntaxEditorAttribute.IoType.Open, False, "Global_XmlControlFile_DisplayName", "Global_XmlControlFile_DialogTitle", "Global_XmlControlFile_DialogFilter")>
  <Variable(False)>
  Public Property XmlFile As String = "OW.xml"

  ''der XML Knoten, der für diese Aktion relevant ist
  ''<remarks>Variable</remarks>
  <CategoryOrder("Global_Category_Input", 1)>
  <DisplayName("Global_XmlNode_DisplayName")>
  <Description("Global_XmlNode_Description")>
  <PropertyOrder(3)>
  <Required>
  <Variable(False)>
  Public Property XmlNode As String = "Valmetra"

  ''' <summary>
  ''' When True, Run marks a project whose parts list type is Projekt as a main position. ExportRow
  ''' then builds PosNr., TeileNr. and Menge from the PA number.
  ''' </summary>
  Private _MainPosition As Boolean = False
  <CategoryOrder("Global_Category_Options", 2)>
  <DisplayName("ValmetraPostprocessor_MainPosition_DisplayName")>
  <Description("ValmetraPostprocessor_MainPosition_Description")>
  <PropertyOrder(1)>
  Public Property MainPosition As Boolean
    Get
      Return _MainPosition
    End Get
    Set(ByVal value As Boolean)
      _MainPosition = value
    End Set
  End Property

  ''' <summary>
  ''' Material written for a placeholder edge. When empty, GetKanten writes only the edges that
  ''' exist.
  ''' </summary>
  Private _DummyEdge As String = String.Empty
  <CategoryOrder("Global_Category_Options", 2)>
  <DisplayName("ValmetraPostprocessor_DummyEdge_DisplayName")>
  <Description("ValmetraPostprocessor_DummyEdge_Description")>
  <PropertyOrder(2)>
  <Variable(False)>
  Public Property DummyEdge As String
    Get
      Return _DummyEdge
    End Get
    Set(ByVal value As String)
      _DummyEdge = value
    End Set
  End Property

  ''' <summary>
  ''' Run passes this text through context.Variable.Resolve before GetEckbearbeitung parses it.
  ''' </summary>
  Private _CornerProcessing As String = CEckbearbneitung
  <CategoryOrder("Global_Category_Options", 2)>
  <DisplayName("ValmetraPostprocessor_CornerProcessing_DisplayName")>
  <Description("ValmetraPostprocessor_CornerProcessing_Description")>
  <PropertyOrder(3)>
  <Editor(GetType(MultilineStringEditor), GetType(UITypeEditor))>
  <SyntaxEditor("ValmetraPostprocessor_CornerProcessing_DisplayName")>
  <Variable(False)>
  Public Property CornerProcessing As String
    Get
      Return _CornerProcessing
    End Get
    Set(ByVal value As String)
      _CornerProcessing = value
    End Set
  End Property

  ''' <summary>
  ''' When True, each layer child row of a part gets a line of its own, numbered below the part's
  ''' TeileNr.
  ''' </summary>
  Private _LayerRows As Boolean = False
  <CategoryOrder("Global_Category_Options", 2)>
  <DisplayName("ValmetraPostprocessor_LayerRows_DisplayName")>
  <Description("ValmetraPostprocessor_LayerRows_Description")>
  <PropertyOrder(4)>
  Public Property LayerRows As Boolean
    Get
      Return _LayerRows
    End Get
    Set(ByVal value As Boolean)
      _LayerRows = value
    End Set
  End Property

  ''Übergabeparameter - Konfigurationsdatei für die Datenbankverbindung
  ''<remarks>Variable</remarks>
  <CategoryOrder("Global_Category_Datasource", 3)>
  <DisplayName("Global_Datasource_DisplayName")>
  <Description("Global_Datasource_Description")>
  <DefaultValue("Global_Datasource_DefaultValue")>
  <PropertyOrder(1)>
  <Required>
  <Variable(True)>
  Public Property Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue

  ''Die Pfad und Dateiname für den Export
  ''<remarks>Variable</remarks>
  <CategoryOrder("Global_Category_Output", 4)>
  <DisplayName("ValmetraPostprocessor_ExportFile_DisplayName")>
  <Description("ValmetraPostprocessor_ExportFile_Description")>
  <PropertyOrder(1)>
  <Required>
  <Variable(False)>
  Public Property ExportFile As String = ""


  ''' <summary>
  ''' Ausführen des Postprozessors
  ''' </summary>
  ''' <param name="context">I RunContext context</param>
  ''' <param name="options">I RunOption options (DirectCast(options, IRunOption))</param>
  Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

    'TASKID aufbereiten
    If String.IsNullOrEmpty(Me.DpsTaskId) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDpsTaksId)
    ' Resolved once and used, with single quotes doubled, as the GUID filter of both table
    ' queries.
    Dim taskGuid = context.Variable.Resolve(Me.DpsTaskId)
    'XML Control File aufbereiten
    Dim xmlControlFile = context.PathCompletion(context.Variable.Resolve(Me.XmlFile))
    If String.IsNullOrEmpty(Me.XmlFile) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_XmlControlFileMustBeSubmitted)
    If String.IsNullOrEmpty(xmlControlFile) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoXmlControlFileInVariable)
    Dim xmlControlNode = context.Variable.Resolve(Me.XmlNode)
    If String.IsNullOrEmpty(xmlControlNode) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_XmlControlNodeMustBeSubmitted)
    'Exportdatei prüfen
    Dim exportFileFullName = context.PathCompletion(context.Variable.Resolve(Me.ExportFile))
    If String.IsNullOrEmpty(exportFileFullName) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_ExportFileMustBeSubmitted)
    'Datasource aus dem Kontext holen
    Dim datasourceConfig As Dictionary(Of String, Object) = Nothing
    ' The Datasource setting names a context variable whose value must be a dictionary that
    ' SqlUtil.CheckDatasource accepts. Otherwise Run stops with an exception before any query
    ' runs.
    datasourceConfig = CType(context.Variable.Get(Me.Datasource), Dictionary(Of String, Object))
    If datasourceConfig Is Nothing OrElse Not SqlUtil.CheckDatasource(datasourceConfig) Then
      Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Me.Datasource))
    End If
    Dim sqlHelper = New SqlUtil(datasourceConfig)
    Dim erp = New StdXmlValmetra(xmlControlFile, xmlControlNode)

    'Daten aus der Datenbank holen
    Dim sqlGuid = Replace(taskGuid, "'", "''")
    ' Single quotes in the GUID are doubled so the value stays inside the SQL string literal.
    Dim mdTab = sqlHelper.Read(String.Format("SELECT * FROM MetaData WHERE GUID='{0}'", sqlGuid), False)
    Dim pcTab = sqlHelper.Read(String.Format("SELECT * FROM ParentChild WHERE GUID='{0}'", sqlGuid), False)
    erp.CheckColumnsExistsForPre(mdTab, pcTab)

    ' Only a .c2hx target, matched regardless of case, gets a Projektdaten line at the top.
    Dim exportToC2HX = System.IO.Path.GetExtension(exportFileFullName).Equals(".c2hx", StringComparison.OrdinalIgnoreCase)


    Dim exportData As New StringBuilder()
    Dim isMainPosition As Boolean = False
    ' Both settings are resolved once here and passed unchanged through every ExportRow call.
    Dim dummyKante As String = context.Variable.Resolve(Me.DummyEdge)
    Dim eckbearbeitung = GetEckbearbeitung(context.Variable.Resolve(Me.CornerProcessing))
    ' Inner join: each ParentChild row pairs with the MetaData row that has the same GUID and
    ' whose DPSGUID equals its DPSGUIDChild; unmatched rows are dropped. The anonymous keys use
    ' Key so they compare by value.
    Dim mdpcList = (From pc In pcTab.Rows Select DirectCast(pc, DataRow)).Join((From md In mdTab.Rows Select DirectCast(md, DataRow)),
      Function(pc) New With {Key .Key0 = pc("GUID"), Key .Key1 = pc("DPSGUIDChild")},
      Function(md) New With {Key .Key0 = md("GUID"), Key .Key1 = md("DPSGUID")},
      Function(pc, md) New StdXml.MetaDataParentChild(md, pc)).ToList
    ' The loop ends with Exit For, so only the first project row found is exported.
    For Each mdpc In mdpcList.Where(Function(item) item(erp.ParentChild.Zeilentyp, "").Equals(erp.ZeilentypProjektdaten, StringComparison.OrdinalIgnoreCase)).Select(Function(item) item).ToList()
      If exportToC2HX Then
        ExportRow(mdpcList, mdpc, erp.Projektdaten, erp, exportData, isMainPosition, Nothing, False, dummyKante, eckbearbeitung, Nothing)
      End If
      ' isMainPosition stays False unless MainPosition is set. It is passed as isPA to every row
      ' below.
      If Me.MainPosition Then
        isMainPosition = (StdPre.GetStucklistenTyp(mdpc(erp.MetaData.Stuecklistentyp, ""), StdPre.StuecklistentypEnum.Projekt) = StdPre.StuecklistentypEnum.Projekt)
      End If
      ' With a main position, the project row itself is written once as a position line with
      ' isPArow True, which ExportRow uses for PosNr. and Menge.
      If isMainPosition Then ExportRow(mdpcList, mdpc, erp.Positionsdaten, erp, exportData, isMainPosition, Nothing, True, dummyKante, eckbearbeitung, Nothing)

      ' Positions are the children of the project row's DPSGUIDChild, sorted with Val, so "10"
      ' follows "9" and a number without leading digits counts as 0.
      For Each mpd In mdpcList.Where(Function(item) item(erp.ParentChild.Zeilentyp, "").Equals(erp.ZeilentypPositionsdaten, StringComparison.OrdinalIgnoreCase) AndAlso item.DpsGuidParent.Equals(mdpc.pc("DPSGUIDChild"))).
                                         Select(Function(item) item).OrderBy(Function(item) Val(item(erp.ParentChild.PositionPosNr, ""))).ToList()
        ' A position with an article number is written as an article position, and its parts are
        ' not exported.
        If Not String.IsNullOrEmpty(mpd(erp.MetaData.Artikelnummer, "")) Then
          ExportRow(mdpcList, mpd, erp.Artikelpositionsdaten, erp, exportData, isMainPosition, Nothing, False, dummyKante, eckbearbeitung, Nothing)
        Else
          ExportRow(mdpcList, mpd, erp.Positionsdaten, erp, exportData, isMainPosition, Nothing, False, dummyKante, eckbearbeitung, Nothing)
          ExportTeileRecursiv(mdpcList, mpd, erp, exportData, isMainPosition, dummyKante, eckbearbeitung)
        End If
      Next
      ' After this first project, the collected text replaces the whole export file in a single
      ' WriteAllText call.
      Exit For
    Next

    'Der Datei schreiben
    System.IO.File.WriteAllText(exportFileFullName, exportData.ToString, Encoding.Default)
  End Sub

  ''' <summary>
  ''' Writes the parts below one row and recurses into each part, so the output is depth first: the
  ''' part line, its NC lines, its layer lines, then its subparts.
  ''' </summary>
  Private Sub ExportTeileRecursiv(mdpcList As List(Of StdXml.MetaDataParentChild), mdpc As StdXml.MetaDataParentChild, erp As StdXmlValmetra, exp As StringBuilder, ByVal isPA As Boolean, dummyKante As String, eckbearbeitung As Dictionary(Of String, String))
    Dim dpsGuid = mdpc.DpsGuid
    ' Parts are matched by this row's DpsGuid, whereas Run matches positions by the project's
    ' DPSGUIDChild.
    Dim teilRows = mdpcList.Where(Function(item) item(erp.ParentChild.Zeilentyp, "").Equals(erp.ZeilentypTeiledaten, StringComparison.OrdinalIgnoreCase) AndAlso item.DpsGuidParent.Equals(dpsGuid)).ToList
    ' A row without child parts ends the recursion on this branch.
    If teilRows.Count <= 0 Then Exit Sub
    teilRows.Sort(New StdPost.TeileSort(erp))
    For Each teileMdpc In teilRows
      Dim isPunkttechnik = False

      ' A part without an article number whose Material value is empty is treated as Punkttechnik.
      ' Parts with an article number never are.
      If String.IsNullOrEmpty(teileMdpc(erp.MetaData.Artikelnummer, "")) Then
        Dim materialDicke = erp.Teiledaten.GetParameterByName("Material")
        isPunkttechnik = String.IsNullOrEmpty(StdPost.GetValueByParameter(mdpcList, teileMdpc, materialDicke, erp, Nothing, False))
      End If

      ' A new LayerzeileData is created for each part; ExportRow stores this part's TeileNr.,
      ' Menge and Teiletext in it while writing the part line.
      Dim layerRowData As New LayerzeileData
      ' Punkttechnik parts get only a Sondermaterialdaten line, with no NC or layer lines.
      If (isPunkttechnik) Then
        ExportRow(mdpcList, teileMdpc, erp.Sondermaterialdaten, erp, exp, isPA, Nothing, False, dummyKante, eckbearbeitung, Nothing)
      Else
        ExportRow(mdpcList, teileMdpc, erp.Teiledaten, erp, exp, isPA, Nothing, False, dummyKante, eckbearbeitung, layerRowData)
        ' NC children are sorted by type id as text and receive the part as mdpcMain.
        For Each ncMdpc In StdPost.GetChildRows(mdpcList, teileMdpc, erp.NC, erp, False).OrderBy(Function(item) item(erp.MetaData.ZeilentypId, ""))
          ExportRow(mdpcList, ncMdpc, erp.NC, erp, exp, isPA, teileMdpc, False, dummyKante, eckbearbeitung, Nothing)
        Next
        If Me.LayerRows Then
          Dim seq = 0
          ' Layer rows are sorted by the number left after removing LAYER in any case, so Layer2
          ' comes before LAYER10. The full type id then breaks ties.
          For Each layerMdpc In StdPost.GetChildRows(mdpcList, teileMdpc, New StdXml.XmlType(erp.ZeilentypTeiledatenLayer), erp, False).OrderBy(Function(item) Val(Replace(item(erp.MetaData.ZeilentypId, ""), "LAYER", "", 1, -1, CompareMethod.Text))).ThenBy(Function(item) item(erp.MetaData.ZeilentypId, ""))
            seq += 1
            ' Each layer line gets its own copy, keeping the part's Menge. For example, part 12
            ' with text Seite gives layers 12.1 and 12.2, the first with text "Seite - Schicht
            ' 12.1".
            Dim teileLayerData = layerRowData.Clone()
            teileLayerData.TeileNr = String.Format("{0}.{1}", layerRowData.TeileNr, seq)
            teileLayerData.Teiletext = String.Format("{0} - Schicht {1}", layerRowData.Teiletext, teileLayerData.TeileNr)

            ExportRow(mdpcList, layerMdpc, erp.TeiledatenLayer, erp, exp, isPA, teileMdpc, False, dummyKante, eckbearbeitung, teileLayerData)
          Next
        End If
      End If
      ' Recursion runs for every part, so subparts of Punkttechnik parts are exported as well.
      ExportTeileRecursiv(mdpcList, teileMdpc, erp, exp, isPA, dummyKante, eckbearbeitung)
    Next

  End Sub

  ''' <summary>
  ''' Builds one output line from the parameters of rowtype in their order. Each parameter yields
  ''' exactly one quoted field, and additional parameters follow as Name=value fields.
  ''' </summary>
  Private Sub ExportRow(mdpcList As List(Of StdXml.MetaDataParentChild), mdpc As StdXml.MetaDataParentChild, rowtype As StdXmlValmetra.XmlTypeValmetra, erp As StdXmlValmetra, exp As StringBuilder, ByVal isPA As Boolean, mdpcMain As StdXml.MetaDataParentChild, isPArow As Boolean, dummyKante As String, eckbearbeitung As Dictionary(Of String, String), layerRowData As LayerzeileData)
    Dim row As String = String.Empty
    For Each para In rowtype.Parameter
      ' Every field after the first is preceded by the delimiter. Row is never empty after the
      ' first field, because even an empty value is written as two quotes.
      If Not String.IsNullOrEmpty(row) Then row &= CDelimiter
      ' Nothing means no special rule applied, and the value then comes from
      ' StdPost.GetValueByParameter below. An empty string set by a rule is kept and not replaced.
      Dim value As String = Nothing
      Select Case para.Name
        Case "Beläge"
          ' The special cases apply only to the row types they test. For any other row type the
          ' value stays Nothing and the generic lookup is used.
          If rowtype Is erp.Teiledaten Then
            value = Me.GetBelaege(mdpcList, mdpc, para, erp)
          End If
        Case "Kanten"
          If rowtype Is erp.Teiledaten Then
            ' The view for the edges comes from the Beläge parameter of the same row type. Without
            ' one, the default options h=TOP v=BOTTOM make GetKanten use the Unten view.
            Dim belege = rowtype.Parameter.Where(Function(p) p.Name.Equals("Beläge")).FirstOrDefault()
            If IsNothing(belege) Then
              belege = New StdXml.XmlParameter("MetaData", False, "Beläge") With {.Options = "h=TOP v=BOTTOM"}
            End If
            value = Me.GetKanten(mdpcList, mdpc, para, belege, dummyKante, eckbearbeitung, erp)
          End If
        Case "Material"
          If rowtype Is erp.Teiledaten Then
            ' The part's article number takes precedence; the Material parameter is evaluated only
            ' when it is empty.
            value = mdpc(erp.MetaData.Artikelnummer, "")
            If String.IsNullOrEmpty(value) Then
              value = StdPost.GetValueByParameter(mdpcList, mdpc, para, erp, mdpcMain, True)
            End If
          End If
        Case "PosNr."
          ' Example: PA number 7 and position number 3 give 7.3 on a position line, and just 7 on
          ' the project's own line. For a main position, 1 is passed as the fallback PA number.
          If MainPosition AndAlso (rowtype Is erp.Positionsdaten OrElse rowtype Is erp.Artikelpositionsdaten) Then
            If isPA Then
              value = mdpc(erp.MetaData.PANummer, "1")
              If Not isPArow Then
                value &= String.Format(".{0}", StdPost.GetValueByParameter(mdpcList, mdpc, para, erp, mdpcMain, True))
              End If
            Else
              ' Without a main position, the PA prefix is used only when the row has a PA number.
              ' Otherwise the generic value is written.
              Dim mainpanr = mdpc(erp.MetaData.PANummer, "")
              If Not String.IsNullOrEmpty(mainpanr) Then
                value = String.Format("{0}.{1}", mainpanr, StdPost.GetValueByParameter(mdpcList, mdpc, para, erp, mdpcMain, True))
              End If
            End If
          End If
        Case "TeileNr."
          If MainPosition Then
            If rowtype Is erp.Teiledaten OrElse rowtype Is erp.Sondermaterialdaten Then
              ' TeileNr. gets the PA prefix the same way as PosNr., except when the parameter
              ' reads the PositionLfdNr field.
              If Not para.Field.Equals(erp.ParentChild.PositionLfdNr.Field) Then
                If isPA Then
                  value = String.Format("{0}.{1}", mdpc(erp.MetaData.PANummer, "1"), StdPost.GetValueByParameter(mdpcList, mdpc, para, erp, mdpcMain, True))
                Else
                  Dim mainpanr = mdpc(erp.MetaData.PANummer, "")
                  If Not String.IsNullOrEmpty(mainpanr) Then
                    value = String.Format("{0}.{1}", mainpanr, StdPost.GetValueByParameter(mdpcList, mdpc, para, erp, mdpcMain, True))
                  End If
                End If
              End If
            End If
          End If
          ' Layer lines without a field of their own take the number built in ExportTeileRecursiv.
          If rowtype Is erp.TeiledatenLayer AndAlso String.IsNullOrEmpty(para.Field) AndAlso Not layerRowData Is Nothing Then
            value = layerRowData.TeileNr
          End If
        Case "Menge"
          ' Menge on the project's own position line is 1, or BMenge when BMengeVon is PA or PAP,
          ' with a BMenge of 0 raised to 1.
          If MainPosition Then
            If isPArow Then
              value = "1"
              Dim belegeMengeVon = mdpc(erp.MetaData.BMengeVon, "")
              If belegeMengeVon = "PA" OrElse belegeMengeVon = "PAP" Then
                value = mdpc(erp.MetaData.BMenge, "1")
                If value.Equals("0") Then value = "1"
              End If
            End If
          End If
          If rowtype Is erp.TeiledatenLayer AndAlso String.IsNullOrEmpty(para.Field) AndAlso Not layerRowData Is Nothing Then
            value = layerRowData.Menge
          End If
        Case "Teiletext"
          If rowtype Is erp.TeiledatenLayer AndAlso String.IsNullOrEmpty(para.Field) AndAlso Not layerRowData Is Nothing Then
            value = layerRowData.Teiletext
          End If
      End Select
      ' The generic value fills every field that no rule set.
      If value Is Nothing Then value = StdPost.GetValueByParameter(mdpcList, mdpc, para, erp, mdpcMain, True)
      ' Each value is quoted with inner quotes doubled, e.g. 5"x becomes "5""x". Nothing becomes
      ' "".
      row &= String.Format("""{0}""", If(value, String.Empty).Replace("""", """"""))
      ' After writing, the values placed on a part line are recorded for that part's layer lines.
      ' This happens only for Teiledaten rows that have a LayerzeileData.
      Select Case para.Name
        Case "TeileNr."
          If (rowtype Is erp.Teiledaten AndAlso Not layerRowData Is Nothing) Then
            layerRowData.TeileNr = value
          End If
          Exit Select
        Case "Menge"
          If (rowtype Is erp.Teiledaten AndAlso Not layerRowData Is Nothing) Then
            layerRowData.Menge = value
          End If
          Exit Select
        Case "Teiletext"
          If (rowtype Is erp.Teiledaten AndAlso Not layerRowData Is Nothing) Then
            layerRowData.Teiletext = value
          End If
          Exit Select
      End Select
    Next
    ' Additional parameters produce a field only for non-empty values, so the number of fields can
    ' vary from line to line.
    If Not rowtype.AdditionalParameter Is Nothing Then
      For Each para In rowtype.AdditionalParameter.Parameter
        Dim value = StdPost.GetValueByParameter(mdpcList, mdpc, para, erp, mdpcMain, True)
        If Not String.IsNullOrEmpty(value) Then
          If Not String.IsNullOrEmpty(row) Then row &= CDelimiter
          If Not String.IsNullOrEmpty(value) Then row &= String.Format("""{0}={1}""", para.Name, value.Replace("""", """"""))
        End If
      Next
    End If
    ' Each call adds exactly one line.
    exp.AppendLine(row)
  End Sub

  ''' <summary>
  ''' Builds the Beläge field from child rows of the parameter's row type. The row whose type id
  ''' equals option v (default BOTTOM) adds v plus its Artikel, and the row matching option h
  ''' (default TOP) adds h plus its Artikel, e.g. "vA hB". A missing row or an empty Artikel adds
  ''' nothing.
  ''' </summary>
  Private Function GetBelaege(mdpcList As List(Of StdXml.MetaDataParentChild), mdpc As StdXml.MetaDataParentChild, para As IXmlParameter, erp As StdXmlValmetra) As String
    Dim belag As String = String.Empty

    Dim belagRows = StdPost.GetChildRows(mdpcList, mdpc, New StdXml.XmlType(para), erp, False)

    Dim belag_Oben As StdXml.MetaDataParentChild = Nothing

    Dim obenStr = Me.GetOptionFromParameter(para, "v", "BOTTOM")
    Dim untenStr = Me.GetOptionFromParameter(para, "h", "TOP")

    ' Type ids are compared regardless of case, and only the first match counts.
    belag_Oben = belagRows.Where(Function(item) item(erp.MetaData.ZeilentypId, "").Equals(obenStr, StringComparison.OrdinalIgnoreCase)).FirstOrDefault()
    If Not belag_Oben Is Nothing Then
      Dim artikel = belag_Oben(erp.MetaData.Artikel, "")
      If Not String.IsNullOrEmpty(artikel) Then
        belag &= String.Format(" v{0}", artikel)
      End If
    End If

    belag_Oben = belagRows.Where(Function(item) item(erp.MetaData.ZeilentypId, "").Equals(untenStr, StringComparison.OrdinalIgnoreCase)).FirstOrDefault()
    If Not belag_Oben Is Nothing Then
      Dim artikel = belag_Oben(erp.MetaData.Artikel, "")
      If Not String.IsNullOrEmpty(artikel) Then
        belag &= String.Format(" h{0}", artikel)
      End If
    End If
    ' Trim removes the leading space of the first entry.
    Return belag.Trim()
  End Function

  ''' <summary>
  ''' Builds the Kanten field from a Kanten set. Edges are written space-separated in the letter
  ''' order l, r, o, u, so the order in the output does not follow the ring.
  ''' </summary>
  Private Function GetKanten(ByVal mdpcList As List(Of StdXml.MetaDataParentChild), ByVal mdpc As StdXml.MetaDataParentChild, ByVal para As IXmlParameter, ByVal paraBelaege As IXmlParameter, dummyKante As String, eckbearbeitung As Dictionary(Of String, String), erp As StdXmlValmetra) As String
    Dim kantengruppe = String.Empty

    Dim obenUntenAnsicht As Kanten.Ansicht = Kanten.Ansicht.Unten
    ' Option values are compared case-sensitively; any combination other than v=TOP with h=BOTTOM
    ' keeps the Unten view.
    If Me.GetOptionFromParameter(paraBelaege, "v", "BOTTOM").Equals("TOP") AndAlso Me.GetOptionFromParameter(paraBelaege, "h", "TOP").Equals("BOTTOM") Then
      obenUntenAnsicht = Kanten.Ansicht.Oben
    End If

    '1=Vorsatze; Nach #KANTEN_VOR_BELAG Suchen
    Dim materialParameter As IXmlParameter = erp.MetaData.Artikel
    ' A parameter with both a table and a field supplies the edge material column; otherwise the
    ' Artikel column is used.
    If Not String.IsNullOrEmpty(para.Field) AndAlso Not String.IsNullOrEmpty(para.Table) Then
      materialParameter = New StdXml.XmlParameter(para.Table, para.Field, "", "", "", "", "", False, "Artikel")
    End If
    Dim rowTypeBeleg = New StdXml.XmlType(para)
    ' A KantenVorBelag value of 1 makes every edge type A; anything else makes it U.
    Dim kantenSatz = New Kanten(mdpcList, mdpc, eckbearbeitung, obenUntenAnsicht, mdpc(erp.MetaData.KantenVorBelag, ""), materialParameter, rowTypeBeleg, erp)

    ' Without a placeholder edge, only existing edges are written, e.g. "lABS/2:UK rABS/2".
    If String.IsNullOrEmpty(dummyKante) Then
      For Each knteLr In New String() {"l", "r", "o", "u"}
        Dim aktKante = kantenSatz.GetValmetraKante(knteLr)
        If aktKante Is Nothing Then Continue For
        If aktKante.Valmetra.Exists Then
          kantengruppe &= String.Format(" {0}{1}{2}{3}", aktKante.Valmetra.Kante, aktKante.Valmetra.Mat, aktKante.Valmetra.Dicke, aktKante.Valmetra.KantenauspraegungEnde)
        End If
      Next
    Else
      For Each knteLr In New String() {"l", "r", "o", "u"}
        Dim aktKante = kantenSatz.GetValmetraKante(knteLr)
        If aktKante Is Nothing Then Continue For
        If aktKante.Valmetra.Exists Then
          ' An existing edge with an existing neighbour gets its own end processing if set,
          ' otherwise the neighbour's start processing.
          If aktKante.DanachKante.Valmetra.Exists Then
            If Not String.IsNullOrEmpty(aktKante.Valmetra.EckbearbeitungEnde) Then
              kantengruppe &= String.Format(" {0}{1}{2}{3}{4}", aktKante.Valmetra.Kante, aktKante.Valmetra.Mat, aktKante.Valmetra.Dicke, aktKante.Valmetra.KantenauspraegungEnde, aktKante.Valmetra.EckbearbeitungEnde)
            Else
              kantengruppe &= String.Format(" {0}{1}{2}{3}{4}", aktKante.Valmetra.Kante, aktKante.Valmetra.Mat, aktKante.Valmetra.Dicke, aktKante.Valmetra.KantenauspraegungEnde, aktKante.DanachKante.Valmetra.EckbearbeitungAnfang)
            End If
          Else
            ' An existing edge whose next edge is missing gets a forced suffix instead of
            ' KantenauspraegungEnde: L when KanteLbeiDummy is set, otherwise K.
            If aktKante.Valmetra.KanteLbeiDummy Then
              kantengruppe &= String.Format(" {0}{1}{2}:{3}L{4}", aktKante.Valmetra.Kante, aktKante.Valmetra.Mat, aktKante.Valmetra.Dicke, aktKante.Valmetra.Kantentyp, aktKante.Valmetra.EckbearbeitungEnde)
            Else
              kantengruppe &= String.Format(" {0}{1}{2}:{3}K{4}", aktKante.Valmetra.Kante, aktKante.Valmetra.Mat, aktKante.Valmetra.Dicke, aktKante.Valmetra.Kantentyp, aktKante.Valmetra.EckbearbeitungEnde)
            End If
          End If
        Else
          ' A missing edge is written as the placeholder material with thickness 0, but only when
          ' the next edge exists. For example, placeholder D, type U and a next-edge start
          ' processing of 10 give "lD/0:UK10". A missing edge followed by another missing edge
          ' writes nothing.
          If aktKante.DanachKante.Valmetra.Exists Then
            kantengruppe &= String.Format(" {0}{1}/0:{2}K{3}", aktKante.Valmetra.Kante, dummyKante, aktKante.Valmetra.Kantentyp, aktKante.DanachKante.Valmetra.EckbearbeitungAnfang)
          End If
        End If
      Next

    End If
    Return kantengruppe.Trim()
  End Function

  ''' <summary>
  ''' Parses the corner processing text. It splits lines at CR LF and skips lines that are blank,
  ''' lack an =, start with = or have an empty value. Keys and values are trimmed, the first entry
  ''' of a key wins, and lookups ignore case. Example: "Rund = 20" maps Rund to 20.
  ''' </summary>
  Private Function GetEckbearbeitung(eckbearbeitung As String) As Dictionary(Of String, String)
    Dim res As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Dim cfgArr = Split(eckbearbeitung, vbCrLf)
    For Each row In cfgArr
      If String.IsNullOrWhiteSpace(row) Then Continue For
      Dim p = row.IndexOf("=")
      If p <= 0 Then Continue For
      Dim key = row.Substring(0, p).Trim()
      Dim value = row.Substring(p + 1).Trim()
      If String.IsNullOrEmpty(value) Then Continue For
      If res.ContainsKey(key) Then Continue For
      res.Add(key, value)
    Next

    Return res
  End Function

  ''' <summary>
  ''' Reads a name=value pair from the space-separated Options of a parameter. The first token whose
  ''' name matches case-sensitively and whose value is non-empty wins; tokens without exactly one =
  ''' are ignored, and otherwise defaultvalue is returned. Example: "h=TOP v=BOTTOM" with v gives
  ''' BOTTOM.
  ''' </summary>
  Private Function GetOptionFromParameter(ByVal para As IXmlParameter, ByVal optionName As String, Optional defaultvalue As String = "") As String
    If String.IsNullOrEmpty(para.Options) Then
      Return defaultvalue
    End If
    For Each key As String In para.Options.Split(" "c)
      If String.IsNullOrWhiteSpace(para.Options) Then
        Continue For
      End If
      Dim ok = key.Split("="c)
      If ok.Count() = 2 Then
        If ok(0).Trim().Equals(optionName) AndAlso ok(1).Trim().Length > 0 Then
          Return ok(1).Trim()
        End If
      End If
    Next
    Return defaultvalue
  End Function

  ''' <summary>
  ''' Values taken from a part line and handed on to its layer lines.
  ''' </summary>
  Private Class LayerzeileData
    Public Property TeileNr As String
    Public Property Menge As String
    Public Property Teiletext As String

    ''' <summary>
    ''' Copies the three strings so a layer line can change TeileNr and Teiletext without altering
    ''' the part's own data.
    ''' </summary>
    Public Function Clone() As LayerzeileData
      Return New LayerzeileData With {
        .TeileNr = Me.TeileNr,
        .Menge = Me.Menge,
        .Teiletext = Me.Teiletext
      }
    End Function
  End Class
End Class
End Namespace
