' Reads one task's MetaData and ParentChild rows from a database, joins them into row objects, and
' writes them as a comma-separated export file with a .c2h or .c2hx extension. Run checks the
' inputs, loads the XML control file into a shared Info object, and takes the first project row.
' For that row it writes an optional project row and main-position row, then each position below
' it, and below each non-article position it recurses through parts, special-material parts, NC
' rows and layer rows. ExportRow turns each row into one line using a parameter group from the
' control file, and calls GetBelaege and GetKanten for special columns. Info holds the state
' shared across calls: the parsed settings, the current PA number, the IsPA flag and the
' StringBuilder that collects every line until the file is written once at the end.
Imports System.ComponentModel
Imports System.IO
Imports QuateTor.Actions.SWOOD.SWOODHelper
Imports QuateTor.Interfaces

Namespace SWOODHelper.Valmetra
  ''' <summary>
  ''' Export einer (XML)Steuerdatei in Valmetra Format
  ''' </summary>
  ''' <remarks></remarks>
  <ActionAttribute("{C7F24AFC-1B6C-4185-A424-5E197F1E8837}", Name:="ValmetraPostprocessor2", Title:="ValmetraPostprocessor2_Title", Description:="ValmetraPostprocessor2_Description", Category:="Global_Category_SwoodExportPost2", Position:=4, AllowSubAction:=False, UseTimeout:=False)>
  Public Class ValmetraPost2
    Implements QuateTor.Interfaces.IAction

    ''' <summary>
    ''' ExportRow puts this before every column except the first, so a row never ends with a
    ''' delimiter.
    ''' </summary>
    Private Const CDelimiter As String = ","

    ''' <summary>
    ''' The value may contain variables. Run resolves them and completes the path before the file is
    ''' loaded.
    ''' </summary>
    <CategoryOrderAttribute("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.One),
     DisplayName("Global_SwoodHelperXml_DisplayName"),
     Description("Global_SwoodHelperXml_Description"),
     PropertyOrderAttribute(1),
     RequiredAttribute,
     FileAttribute(FileAttribute.FileDialog.OpenDialog, "Global_SwoodHelperXmlDialogTitle", "Global_SwoodHelperXml_DialogFilter"),
     SyntaxEditorAttribute(SyntaxEditorAttribute.SyntaxType.Xml, SyntaxEditorAttribute.IoType.IoByVariable, False, "Global_SwoodHelperXml_DisplayName", "Global_SwoodHelperXml_DialogTitle", "Global_SwoodHelperXml_DialogFilter"),
     VariableAttribute(False)>
    Public Property SwoodHelperXmlFile As String = "SWOODHelper.xml"

    ''' <summary>
    ''' Resolved at run time and compared with the GUID column of both tables, so it picks out every
    ''' row of one export task.
    ''' </summary>
    <CategoryOrderAttribute("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.One),
    DisplayName("Global_DpsTaksId_DisplayName"),
    Description("ValmetraPostprocessor2_DpsTaksId_Description"),
    PropertyOrderAttribute(2),
    RequiredAttribute,
    VariableAttribute(False)>
    Public Property DpsTaskId As String = "%GUID%"

    ''' <summary>
    ''' The resolved value selects the node inside the control file that StdXmlValmetra2 reads. An
    ''' empty result stops Run with an exception.
    ''' </summary>
    <CategoryOrderAttribute("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.One),
    DisplayName("Global_IndividualPostName_DisplayName"),
    Description("Global_IndividualPostName_Description"),
    PropertyOrderAttribute(3),
    RequiredAttribute,
    VariableAttribute(False)>
    Public Property Name As String = "Valmetra"

    ''' <summary>
    ''' Holds the name of a variable, not a connection itself. Run fetches the variable's value and
    ''' accepts it only if SqlUtil.CheckDatasource agrees.
    ''' </summary>
    <CategoryOrderAttribute("Global_Category_Datasource", CategoryOrderAttribute.CategoryPosition.Three),
    DisplayName("Global_Datasource_DisplayName"),
    Description("Global_Datasource_Description"),
     DefaultValue("Global_Datasource_DefaultValue"),
    PropertyOrderAttribute(1),
    RequiredAttribute,
    VariableAttribute(True)>
    Public Property Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue

    ''' <summary>
    ''' Execute
    ''' </summary>    
    ''' <remarks></remarks>
    Public Sub Run(context As IRunContext, options As QuateTor.Interfaces.IRunOptions) Implements QuateTor.Interfaces.IAction.Run

      ' The raw property is tested before it is resolved, so a missing task id fails before any
      ' file or database work.
      If String.IsNullOrEmpty(DpsTaskId) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDpsTaksId)
      Dim taskIdVar As String = context.Variable.Resolve(DpsTaskId)

      ' The path is resolved and completed before the emptiness checks below. An empty property
      ' still fails on the next check, and a variable that resolves to nothing fails on the check
      ' after it.
      Dim xmlFile As String = context.PathCompletion(context.Variable.Resolve(SwoodHelperXmlFile))

      If String.IsNullOrEmpty(SwoodHelperXmlFile) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_XmlControlFileMustBeSubmitted)
      If String.IsNullOrEmpty(xmlFile) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoXmlControlFileInVariable)

      Dim xmlNode As String = context.Variable.Resolve(Name)
      If String.IsNullOrEmpty(xmlNode) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_XmlControlNodeMustBeSubmitted)

      ''' Check datasource
      Dim datasourceValue As Dictionary(Of String, Object) = Nothing
      ' A variable that is missing or fails the datasource check stops the run, and the message
      ' names the configured variable.
      datasourceValue = context.Variable.Get(Datasource)
      If datasourceValue Is Nothing OrElse Not SqlUtil.CheckDatasource(datasourceValue) Then
        Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Datasource))
      End If

      ''' Datenbankverbindung
      Dim sql As New SqlUtil(datasourceValue)

      ' The control file is parsed once here. Every later ExportRow, GetKanten and
      ' ExportTeileRecursiv call shares this instance and its output buffer.
      Dim info As New Info(New StdXmlValmetra2(xmlFile, xmlNode))

      ' Single quotes are doubled so the id can sit inside the SQL string literals below; for
      ' example ab'c becomes ab''c.
      Dim taskIdSql As String = Replace(taskIdVar, "'", "''")
      ''' Alle MetaDaten einlesen
      Dim dtMetaData As DataTable = sql.Read($"SELECT * FROM MetaData WHERE GUID='{taskIdSql}'", False)
      ''' Alle Positionen einlesen
      Dim dtMetaDpc As DataTable = sql.Read($"SELECT * FROM ParentChild WHERE GUID='{taskIdSql}'", False)
      ' Stays empty when no project row exists, and that empty path is then what the final write
      ' receives.
      Dim outputPath As String = String.Empty

      ' The format decides both the file extension and whether a separate project row is written
      ' first.
      Dim IsC2HX As Boolean = info.Erp.Settings.Format = StdXmlValmetra2.ValmetraSettings.ExportFormatEnum.C2HX

      ' An inner join pairs each ParentChild row with the MetaData row whose DPSGUID equals its
      ' child GUID within the same task. Each resulting object is one node plus its parent link,
      ' and ParentChild rows without metadata are dropped.
      Dim mdpcList As List(Of StdXml2.MetaDataParentChild2) = (From pc As DataRow In dtMetaDpc.Rows Join md As DataRow In dtMetaData.Rows On pc("GUID") Equals md("GUID") And pc("DPSGUIDChild") Equals md("DPSGUID") Select New StdXml2.MetaDataParentChild2(md, pc, info.Erp)).ToList

      ' Rows count as project data when their preprocessor row type matches, ignoring case. The
      ' Exit For at the end of this body means only the first such row is exported.
      For Each itemPA In (From mdpc In mdpcList Where mdpc(info.Erp.Preprocessor.Zeilentyp, "").Equals(info.Erp.Zeilentyp.Projektdaten, StringComparison.OrdinalIgnoreCase) Select mdpc).ToList

        ' Reset for each project row. It becomes True only through the main-position check below.
        info.IsPA = False
        ' Later used as the prefix of PosNr. and TeileNr. values, for example "7" makes position 3
        ' into "7.3".
        info.PANummer = itemPA.GetValue(mdpcList, New StdXml2.XmlParameterValue2(info.Erp.Settings.PANummer))

        ''' Ausgabedatei
        Dim exportFile As String = itemPA.GetValue(mdpcList, New StdXml2.XmlParameterValue2(info.Erp.Settings.OutputPath))
        ' A non-empty %SimulationExportFile% variable replaces the output path from the control
        ' file. A missing value converts to an empty string and keeps the configured path.
        Dim simulationExportFileSFK As Object = context.Variable.Get("%SimulationExportFile%")
        If Not String.IsNullOrEmpty(CStr(simulationExportFileSFK)) Then
          exportFile = CStr(simulationExportFileSFK)
        End If
        If String.IsNullOrEmpty(exportFile) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_ExportFileMustBeSubmitted)
        ' Forces the extension to match the format. In C2H mode, "out.txt" becomes "out.c2h",
        ' "out" becomes "out.c2h", and "OUT.C2H" is kept because case is ignored.
        If Path.HasExtension(exportFile) Then
          If Not Path.GetExtension(exportFile).Equals(If(IsC2HX, ".c2hx", ".c2h"), StringComparison.InvariantCultureIgnoreCase) Then
            exportFile = Path.ChangeExtension(exportFile, If(IsC2HX, ".c2hx", ".c2h"))
          End If
        Else
          exportFile &= If(IsC2HX, ".c2hx", ".c2h")
        End If
        ' Whichever export path was computed last is the one used for the final write.
        If Not outputPath.Equals(exportFile, StringComparison.InvariantCultureIgnoreCase) Then
          outputPath = exportFile
        End If

        ' Only the C2HX format gets a leading project line built from the Projektdaten group.
        If IsC2HX Then
          ExportRow(mdpcList, itemPA, info.Erp.Projektdaten, info, False)
        End If

        ' IsPA can become True only when the MainPosition setting is on. It is True when the
        ' project row's Stuecklistentyp is classified as Projekt by StdPre.GetStucklistenTyp.
        If info.Erp.Settings.MainPosition Then
          info.IsPA = (StdPre.GetStucklistenTyp(itemPA(info.Erp.Documents.Stuecklistentyp, ""), StdPre.StuecklistentypEnum.Projekt) = StdPre.StuecklistentypEnum.Projekt)
        End If

        ''' Positionen der Baugruppe einlesen
        If info.IsPA Then ExportRow(mdpcList, itemPA, info.Erp.Hauptpositionsdaten, info, True)

        ' Picks position rows whose parent is this project and orders them numerically with Val,
        ' so "10" sorts after "9". Non-numeric numbers become 0 and sort first.
        For Each itemPosition In (From mdpc In mdpcList Where mdpc(info.Erp.Preprocessor.Zeilentyp, "").Equals(info.Erp.Zeilentyp.Positionsdaten, StringComparison.OrdinalIgnoreCase) AndAlso mdpc.DpsGuidParent.Equals(itemPA.pc("DPSGUIDChild")) Select mdpc Order By Val(mdpc(info.Erp.Preprocessor.PositionPosNr, ""))).ToList

          ' A position that has an article number is written as an article position, and its parts
          ' are not exported.
          Dim isArticle As Boolean = Not String.IsNullOrEmpty(itemPosition(info.Erp.Documents.Artikelnummer, ""))

          If isArticle Then
            ExportRow(mdpcList, itemPosition, info.Erp.Artikelpositionsdaten, info)
          Else
            ExportRow(mdpcList, itemPosition, info.Erp.Positionsdaten, info)
            ExportTeileRecursiv(mdpcList, itemPosition, info)
          End If
        Next
        ' Ends the loop after the first project row; any further project rows are not exported.
        Exit For
      Next

      ' Everything collected in Info.Exp is written in one call using Encoding.Default, whose code
      ' page depends on the runtime and the system.
      File.WriteAllText(outputPath, info.Exp.ToString, System.Text.Encoding.Default)

    End Sub

    ''' <summary>
    ''' Exports the part rows directly below a node, depth first: each part's own lines come before
    ''' those of its child parts. Recursion ends at nodes that no part row names as its parent.
    ''' </summary>
    Private Sub ExportTeileRecursiv(mdpcList As List(Of StdXml2.MetaDataParentChild2), mdpc As StdXml2.MetaDataParentChild2, info As Info)

      Dim guid As String = mdpc.DpsGuid
      ' Selects part data rows whose parent GUID is this node's DpsGuid. NC, layer and edge rows
      ' have other row types and are reached through GetChildRows instead.
      Dim teileList As List(Of StdXml2.MetaDataParentChild2) = (From item In mdpcList Where item(info.Erp.Preprocessor.Zeilentyp, "").Equals(info.Erp.Zeilentyp.Teiledaten, StringComparison.OrdinalIgnoreCase) AndAlso item.DpsGuidParent.Equals(guid)).ToList


      ''' Sortierung definieren
      ''' Sonst werden die Paramter-Werte durcheinander gebracht
      If teileList.Count > 0 Then
        ' Sorted with the comparer supplied by MetaDataParentChild2, so sibling parts come out in
        ' a fixed order.
        teileList.Sort(New StdXml2.MetaDataParentChild2.Sort())

        ''' Durch die Teile gehen und Exportieren
        For Each teil As StdXml2.MetaDataParentChild2 In teileList
          ' A part with no article number and no material counts as material only. It is written
          ' with the Sondermaterialdaten group and gets no NC or layer rows. A part with an
          ' article number never takes this path.
          Dim IsOnlyMaterialSheet As Boolean = False
          If String.IsNullOrEmpty(teil(info.Erp.Documents.Artikelnummer, "")) Then
            Dim paraMaterial As IXmlParameter2 = info.Erp.Teiledaten.GetParameterByName("Material")
            Dim material As String = teil.GetValue(mdpcList, paraMaterial)
            IsOnlyMaterialSheet = String.IsNullOrEmpty(material)
          End If

          ''' Relevante Teileinfos herausfischen
          Dim layerrowData As New LayerzeileData

          ' layerrowData is filled only on the Teiledaten branch, because ExportRow records
          ' TeileNr, Menge and Teiletext only for that group.
          If IsOnlyMaterialSheet Then
            ExportRow(mdpcList, teil, info.Erp.Sondermaterialdaten, info)
          Else
            ' Layer / NC nur bei Teile ohne Sondermaterialien
            ExportRow(mdpcList, teil, info.Erp.Teiledaten, info, False, layerrowData)

            ' NC program rows of the part are written in the text order of their ZeilentypID.
            If info.Erp.Settings.NC Then
              For Each mdpcNC As StdXml2.MetaDataParentChild2 In teil.GetChildRows(mdpcList, info.Erp.Zeilentyp.TeiledatenProgramme, Nothing).OrderBy(Function(item As StdXml2.MetaDataParentChild2) item(info.Erp.AdditionalLines.ZeilentypID, ""))
                ExportRow(mdpcList, mdpcNC, info.Erp.NC, info)
              Next
            End If

            ' Layer rows are ordered by the number left after removing "LAYER" (ignoring case), so
            ' LAYER2 comes before LAYER10. The full ID breaks ties.
            If info.Erp.Settings.Layer Then
              Dim layerCount As Integer = 0
              For Each mdpcLayer As StdXml2.MetaDataParentChild2 In teil.GetChildRows(mdpcList, info.Erp.Zeilentyp.TeiledatenLayer, Nothing).OrderBy(Function(item As StdXml2.MetaDataParentChild2) Val(Replace(item(info.Erp.AdditionalLines.ZeilentypID, ""), "LAYER", "", Compare:=CompareMethod.Text))).ThenBy(Function(item As StdXml2.MetaDataParentChild2) item(info.Erp.AdditionalLines.ZeilentypID, ""))
                layerCount = layerCount + 1
                ' Each layer gets its own copy of the values the part row just stored, so one
                ' layer's numbering never changes the values used for the next.
                Dim cloneLayerItem As LayerzeileData = layerrowData.Clone

                ' For example, part number "3.5" gives "3.5.1", "3.5.2", … and text "Side" gives
                ' "Side - Schicht 3.5.2". The text uses the new number, so that number must be set
                ' first.
                cloneLayerItem.TeileNr = $"{layerrowData.TeileNr}.{layerCount}"
                cloneLayerItem.Teiletext = $"{layerrowData.Teiletext} - Schicht {cloneLayerItem.TeileNr}"

                ExportRow(mdpcList, mdpcLayer, info.Erp.TeiledatenLayer, info, False, cloneLayerItem)
              Next
            End If
          End If
          ' Runs for material-only parts too, so their child parts are still exported.
          ExportTeileRecursiv(mdpcList, teil, info)
        Next
      End If
    End Sub

    ''' <summary>
    ''' Builds one output line for one row. Each parameter of the group becomes one quoted column,
    ''' and a few parameter names get special values. Non-empty additional parameters are then added
    ''' as name=value columns. layerRowData is an input for layer rows and is filled as an output by
    ''' part rows.
    ''' </summary>
    Private Sub ExportRow(mdpcList As List(Of StdXml2.MetaDataParentChild2), mdpc As StdXml2.MetaDataParentChild2, rowParameterGroup As StdXmlValmetra2.XmlParameterGroupValmetra, info As Info, Optional isPArow As Boolean = False, Optional layerRowData As LayerzeileData = Nothing)
      Dim outRow As String = String.Empty

      ''' Info über den Tag raus holen und die Daten dazu interpretieren
      Dim rowtype_ As StdXml2.MetaDataParentChild2.RowType = mdpc.GetDocumentRowType(mdpcList)

      ''' So wie in der Steuer-Datei die Parameter hintereinander von links nach rechts durchgehen
      For Each xmlpara As IXmlParameter2 In rowParameterGroup.Parameter
        ' Every column adds at least its two quote marks, so outRow is non-empty after the first
        ' column. Empty values therefore still produce an empty quoted column in their place.
        If Not String.IsNullOrEmpty(outRow) Then outRow &= CDelimiter

        ' The mapping is chosen by the row's document type. It stays Nothing for a type not listed
        ' below.
        Dim paraValue As IXmlParameterValue2 = Nothing

        Select Case rowtype_.Row
          Case StdXml2.MetaDataParentChild2.RowType.RowEnum.Project : paraValue = xmlpara.Project
          Case StdXml2.MetaDataParentChild2.RowType.RowEnum.Assembly : paraValue = xmlpara.Assembly
          Case StdXml2.MetaDataParentChild2.RowType.RowEnum.Part : paraValue = xmlpara.Part
          Case StdXml2.MetaDataParentChild2.RowType.RowEnum.Multibody : paraValue = xmlpara.Multibody
        End Select
        ''' last trys on item-line -> e.g. Preprocessor, ......
        Dim value As String = Nothing

        ' Special columns. value stays Nothing whenever a case does not apply, and then the
        ' generic mapping below fills it.
        Select Case xmlpara.Name
          ' Laminate text is produced only for part-data rows; other groups use the generic
          ' mapping.
          Case "Beläge"
            If rowParameterGroup Is info.Erp.Teiledaten Then
              value = GetBelaege(mdpcList, mdpc, info)
            End If
          Case "Kanten"
            If rowParameterGroup Is info.Erp.Teiledaten Then
              ' Spezial
              value = GetKanten(mdpcList, mdpc, paraValue, info)
            End If
          ' On part rows the article number wins over the mapped material. The mapped material is
          ' used only when there is no article.
          Case "Material"
            If rowParameterGroup Is info.Erp.Teiledaten Then
              ''' Artikel auslesen
              value = mdpc(info.Erp.Documents.Artikelnummer, "")
              ''' Falls kein Artikel, dann Teiledatenmaterial auslesen
              If String.IsNullOrEmpty(value) Then
                value = mdpc.GetValue(mdpcList, xmlpara)
              End If
            End If
          ' With MainPosition, position numbers get the PA prefix: PANummer "7" and value "3" give
          ' "7.3". When IsPA is True and there is no PA number, the prefix is "1". The
          ' main-position row itself gets just the prefix.
          Case "PosNr."
            ''' Position muss bei Hauptposition die Positionierungs-Nummer haben
            If info.Erp.Settings.MainPosition AndAlso (rowParameterGroup Is info.Erp.Positionsdaten OrElse rowParameterGroup Is info.Erp.Hauptpositionsdaten OrElse rowParameterGroup Is info.Erp.Artikelpositionsdaten) Then
              If info.IsPA Then
                value = If(String.IsNullOrEmpty(info.PANummer), "1", info.PANummer)
                If Not isPArow Then value &= $".{mdpc.GetValue(mdpcList, xmlpara)}"
              Else
                ' When IsPA is False and there is no PA number, value stays Nothing and the
                ' unprefixed generic value is used.
                Dim paNummer As String = info.PANummer
                If Not String.IsNullOrEmpty(paNummer) Then value = $"{paNummer}.{mdpc.GetValue(mdpcList, xmlpara)}"
              End If
            End If
          Case "TeileNr."
            If info.Erp.Settings.MainPosition AndAlso (rowParameterGroup Is info.Erp.Teiledaten OrElse rowParameterGroup Is info.Erp.Sondermaterialdaten) Then
              ' The PA prefix is skipped when the mapping is exactly the %…% placeholder of
              ' PositionLfdNr.
              If Not paraValue Is Nothing AndAlso Not paraValue.Value.Equals($"%{info.Erp.Preprocessor.PositionLfdNr.Name}%") Then
                If info.IsPA Then
                  value = $"{If(String.IsNullOrEmpty(info.PANummer), "1", info.PANummer)}.{mdpc.GetValue(mdpcList, xmlpara)}"
                Else
                  Dim paNummer As String = info.PANummer
                  If Not String.IsNullOrEmpty(paNummer) Then value = $"{paNummer}.{mdpc.GetValue(mdpcList, xmlpara)}"
                End If
              End If
            End If

            ''' Nur im Layerteil, wenn PosValue leer ist
            If rowParameterGroup Is info.Erp.TeiledatenLayer AndAlso String.IsNullOrEmpty(paraValue.Value) Then
              ' When a layer row has no layer data, value stays Nothing and the generic mapping is
              ' used.
              If layerRowData Is Nothing Then Exit Select
              value = layerRowData.TeileNr
            End If
          ' The main-position row defaults to quantity "1". BMenge is used only when BMengeVon is
          ' "PA" or "PAP"; "4" stays "4", and "0" is turned back into "1".
          Case "Menge"
            If info.Erp.Settings.MainPosition Then
              If isPArow Then
                value = "1"
                Dim bMengeVon As String = mdpc(info.Erp.Documents.BMengeVon, "")
                If bMengeVon = "PA" OrElse bMengeVon = "PAP" Then
                  value = mdpc(info.Erp.Documents.BMenge, "1")
                  ''' Falls Menge von der Baugruppenposition egal und somit eine "0"
                  If value.Equals("0") Then value = "1"
                End If
              End If
            End If
            ''' Nur im Layerteil, wenn PosValue leer ist
            If rowParameterGroup Is info.Erp.TeiledatenLayer AndAlso String.IsNullOrEmpty(paraValue.Value) Then
              ' Layer rows with an empty mapping inherit the quantity of their part.
              If layerRowData Is Nothing Then Exit Select
              value = layerRowData.Menge
            End If
          Case "Teiletext"
            ''' Nur im Layerteil, wenn PosValue leer ist
            If rowParameterGroup Is info.Erp.TeiledatenLayer AndAlso String.IsNullOrEmpty(paraValue.Value) Then
              ' Layer rows with an empty mapping inherit the text built in ExportTeileRecursiv,
              ' for example "Side - Schicht 3.5.2".
              If layerRowData Is Nothing Then Exit Select
              value = layerRowData.Teiletext
            End If
        End Select

        ''' Wenn keine Datenbankinfo gefunden wurde, dann mapping aus preprocessed daten verwenden
        If value Is Nothing Then value = mdpc.GetValue(mdpcList, xmlpara)


        ''' Paramter aus der Steuerdatei in CSV( csv ) ausgeben   
        outRow &= $"""{Replace(value, """", """""")}"""

        ' After a part row's value is final, it is stored in layerRowData. The layer rows of the
        ' same part then derive their number, quantity and text from it.
        Select Case xmlpara.Name
          Case "TeileNr."
            If rowParameterGroup Is info.Erp.Teiledaten Then
              If Not layerRowData Is Nothing Then layerRowData.TeileNr = value
            End If
          Case "Menge"
            If rowParameterGroup Is info.Erp.Teiledaten Then
              If Not layerRowData Is Nothing Then layerRowData.Menge = value
            End If
          Case "Teiletext"
            If rowParameterGroup Is info.Erp.Teiledaten Then
              If Not layerRowData Is Nothing Then layerRowData.Teiletext = value
            End If
        End Select

      Next

      ''' Bei Positionstyp bedingte Zusatzparamter <allparameter> hinzufügen
      If Not rowParameterGroup.AdditionalParameter Is Nothing Then
        ' Additional parameters appear only when their value is non-empty, each as one quoted
        ' "Name=value" column with inner quotes doubled.
        For Each xmlpara As IXmlParameter2 In rowParameterGroup.AdditionalParameter.Parameter
          ''' Value abfragen
          Dim value As String = mdpc.GetValue(mdpcList, xmlpara)

          If Not String.IsNullOrEmpty(value) Then
            ''' Paramter aus der Steuerdatei in CSV( csv ) ausgeben 
            If Not String.IsNullOrEmpty(outRow) Then outRow &= CDelimiter
            If Not String.IsNullOrEmpty(value) Then outRow &= $"""{xmlpara.Name}={Replace(value, """", """""")}"""
          End If
        Next
      End If

      ''' Exporterow aufbauen
      info.Exp.AppendLine(outRow)
    End Sub

    ''' <summary>
    ''' Returns the front laminate article with the prefix "v" and the back one with the prefix "h",
    ''' for example "vA1 hB2". A missing side is left out, and a part without laminate rows gives
    ''' "".
    ''' </summary>
    Private Function GetBelaege(mdpcList As List(Of StdXml2.MetaDataParentChild2), mdpc As StdXml2.MetaDataParentChild2, info As Info) As String
      Dim result As String = String.Empty
      Dim belaegeRow As StdXml2.MetaDataParentChild2 = Nothing

      ' These defaults match Vorne_BOTTOM_Hinten_TOP, so any laminate setting other than the two
      ' listed keeps front as BOTTOM.
      Dim belagVorne As String = "BOTTOM"
      Dim belagHinten As String = "TOP"
      Select Case info.Erp.Settings.Laminate
        Case StdXmlValmetra2.ValmetraSettings.LaminateEnum.Vorne_BOTTOM_Hinten_TOP
          belagVorne = "BOTTOM"
          belagHinten = "TOP"
        Case StdXmlValmetra2.ValmetraSettings.LaminateEnum.Vorne_TOP_Hinten_BOTTOM
          belagVorne = "TOP"
          belagHinten = "BOTTOM"
      End Select

      ' Only the first child laminate row that matches the side filter is used; any further
      ' matching rows are ignored.
      belaegeRow = mdpc.GetChildRows(mdpcList, info.Erp.Zeilentyp.TeiledatenBelaege, belagVorne).FirstOrDefault
      If Not belaegeRow Is Nothing Then
        Dim ArtNr As String = belaegeRow(info.Erp.AdditionalLines.Artikel, "")
        If Not String.IsNullOrEmpty(ArtNr) Then result &= $" v{ArtNr}"
      End If

      belaegeRow = mdpc.GetChildRows(mdpcList, info.Erp.Zeilentyp.TeiledatenBelaege, belagHinten).FirstOrDefault
      If Not belaegeRow Is Nothing Then
        Dim ArtNr As String = belaegeRow(info.Erp.AdditionalLines.Artikel, "")
        If Not String.IsNullOrEmpty(ArtNr) Then result &= $" h{ArtNr}"
      End If

      Return result.Trim
    End Function


    ''' <summary>
    ''' Builds the edge column by visiting the edge letters in the order l, r, o, u; each letter is
    ''' looked up in a Kanten object built for this part. Without a DummyEdge setting only existing
    ''' edges are written. With it, an existing edge takes its corner suffix from the next edge in
    ''' the ring, and a missing edge that is followed by an existing one is written as the dummy
    ''' edge with thickness 0.
    ''' </summary>
    Private Function GetKanten(mdpcList As List(Of StdXml2.MetaDataParentChild2), mdpc As StdXml2.MetaDataParentChild2, paraValue As IXmlParameterValue2, info As Info) As String
      Dim result As String = String.Empty

      ' The view is Oben only for Vorne_TOP_Hinten_BOTTOM. The view decides which physical edge
      ' gets which letter and how corner codes are read.
      Dim ansicht As Kanten.Ansicht = Kanten.Ansicht.Unten
      If info.Erp.Settings.Laminate = StdXmlValmetra2.ValmetraSettings.LaminateEnum.Vorne_TOP_Hinten_BOTTOM Then ansicht = Kanten.Ansicht.Oben
      Dim paraMaterial As IXmlParameterValue2 = Nothing
      ' With an empty mapping, the edge material is read from the Artikel column of the edge rows
      ' through a %name% placeholder.
      If String.IsNullOrEmpty(paraValue.Value) Then
        paraMaterial = New StdXml2.XmlParameterValue2($"%{info.Erp.AdditionalLines.Artikel.Name}%")
      Else
        paraMaterial = paraValue
      End If
      Dim kantenData As New Kanten(mdpcList, mdpc, ansicht, mdpc(info.Erp.Documents.KantenVorBelag, ""), paraMaterial, info)

      ' A segment looks like " lK1/2:AK": letter, material, "/"+thickness and ending shape. Trim
      ' removes the leading space of the first segment.
      If String.IsNullOrEmpty(info.Erp.Settings.DummyEdge) Then
        For Each valmetraKante As String In {"l", "r", "o", "u"}
          Dim kante As Kante = kantenData.GetValmetraKante(valmetraKante)
          ''' Wenn keine Dummyinfo vorhanden ist, dann Kante und Kante L weglassen
          If Not kante Is Nothing Then
            If kante.Valmetra.Exists Then
              result &= $" {kante.Valmetra.Kante}{kante.Valmetra.Mat}{kante.Valmetra.Dicke}{kante.Valmetra.KantenauspraegungEnde}"
            End If
          End If
        Next
      Else
        For Each valmetraKante As String In {"l", "r", "o", "u"}
          Dim kante As Kante = kantenData.GetValmetraKante(valmetraKante)
          If Not kante Is Nothing Then
            If kante.Valmetra.Exists Then
              If kante.DanachKante.Valmetra.Exists Then
                ''' Kante und danach vorhanden
                If String.IsNullOrEmpty(kante.Valmetra.EckbearbeitungEnde) Then
                  ' The edge's own end corner processing wins. Only when it is empty is the next
                  ' edge's start corner processing used.
                  result &= $" {kante.Valmetra.Kante}{kante.Valmetra.Mat}{kante.Valmetra.Dicke}{kante.Valmetra.KantenauspraegungEnde}{kante.DanachKante.Valmetra.EckbearbeitungAnfang}"
                Else
                  result &= $" {kante.Valmetra.Kante}{kante.Valmetra.Mat}{kante.Valmetra.Dicke}{kante.Valmetra.KantenauspraegungEnde}{kante.Valmetra.EckbearbeitungEnde}"
                End If
              ElseIf kante.Valmetra.KanteLbeiDummy Then
                ''' Nur Kante Exists - kein danach - nur bei EckbearbeitungEnde
                result &= $" {kante.Valmetra.Kante}{kante.Valmetra.Mat}{kante.Valmetra.Dicke}:{kante.Valmetra.Kantentyp}L{kante.Valmetra.EckbearbeitungEnde}"
              Else
                ''' Nur Kante Exists - kein danach - nur bei EckbearbeitungEnde
                result &= $" {kante.Valmetra.Kante}{kante.Valmetra.Mat}{kante.Valmetra.Dicke}:{kante.Valmetra.Kantentyp}K{kante.Valmetra.EckbearbeitungEnde}"
              End If
            ElseIf kante.DanachKante.Valmetra.Exists Then
              ''' Kante und danach vorhanden - Kante mit Dummy
              result &= $" {kante.Valmetra.Kante}{info.Erp.Settings.DummyEdge}/0:{kante.Valmetra.Kantentyp}K{kante.DanachKante.Valmetra.EckbearbeitungAnfang}"

            End If
          End If
        Next
      End If
      Return result.Trim
    End Function

    ''' <summary>
    ''' Models the four edges F, L, B and R of one part. Each edge gets a letter, a start corner and
    ''' an end corner depending on the view, and the edges are linked into a ring through DavorKante
    ''' and DanachKante.
    ''' </summary>
    Private Class Kanten
      Enum Ansicht
        Unten = 0
        Oben = 1
      End Enum
      Private _F As Kante
      Private _B As Kante
      Private _R As Kante
      Private _L As Kante

      Public ReadOnly Property F As Kante
        Get
          Return _F
        End Get
      End Property

      Public ReadOnly Property B As Kante
        Get
          Return _B
        End Get
      End Property

      Public ReadOnly Property R As Kante
        Get
          Return _R
        End Get
      End Property

      Public ReadOnly Property L As Kante
        Get
          Return _L
        End Get
      End Property

      ''' <summary>
      ''' The constructor gives each of the four edges a different letter, so each of l, r, o and u
      ''' maps to exactly one edge; any other text returns Nothing.
      ''' </summary>
      Public Function GetValmetraKante(valmetraKante As String) As Kante
        Select Case valmetraKante
          Case F.Valmetra.Kante : Return Me.F
          Case B.Valmetra.Kante : Return Me.B
          Case R.Valmetra.Kante : Return Me.R
          Case L.Valmetra.Kante : Return Me.L
          Case Else : Return Nothing
        End Select
      End Function

      ''' <summary>
      ''' Fills the edge's KanteInfo in place. An edge counts as existing only when its first
      ''' matching edge row has a non-empty material. Thickness, ending shape and corner processing
      ''' are read only for existing edges.
      ''' </summary>
      Private Sub ReadKantenInfo(mdpcList As List(Of StdXml2.MetaDataParentChild2), mdpc As StdXml2.MetaDataParentChild2, untenoben As Ansicht, kanteVorBelag As String, materialParameter As IXmlParameterValue2, kante As Kante, info As Info)

        Dim kInfo As KanteInfo = kante.Valmetra

        ' Reset so an edge with no matching edge row keeps an empty ending shape.
        kInfo.KantenauspraegungEnde = String.Empty

        ' kanteVorBelag "1" gives type "A" and any other value gives "U"; the type letter starts
        ' every ending shape, as in ":AK".
        kInfo.Kantentyp = If(kanteVorBelag = "1", "A", "U")

        Dim kantenRow As StdXml2.MetaDataParentChild2 = mdpc.GetChildRows(mdpcList, info.Erp.Zeilentyp.TeiledatenKanten, kante.ZeilenTypId).FirstOrDefault
        If Not kantenRow Is Nothing Then
          kInfo.Mat = kantenRow.GetValue(mdpcList, materialParameter)
          If Not String.IsNullOrEmpty(kInfo.Mat) Then

            kInfo.Exists = True
            kInfo.Dicke = kantenRow(info.Erp.AdditionalLines.FertigDicke, "")
            ' A thickness of "2" becomes "/2", and an empty thickness adds nothing to the segment.
            If Not String.IsNullOrEmpty(kInfo.Dicke) Then kInfo.Dicke = "/" & kInfo.Dicke

            ''' Ansicht nach unten
            ''' Eckbearbeitung Ende ermitteln
            If untenoben = Ansicht.Unten Then

              ' Unten view: corner code G1 gives a miter ending (G) with the "Gehrung" entry.
              ' Codes starting with 2 or 3 give K (2 also sets KanteLbeiDummy), codes starting
              ' with 4 give L, and 0 or 1 leave it empty.
              Dim eckeEnde As String = GetKanteEcke(mdpc, kante.Ende, info)
              Select Case eckeEnde
                Case "G1"
                  kInfo.KantenauspraegungEnde = $":{kInfo.Kantentyp}G" : If info.Eckbearbeitung IsNot Nothing AndAlso info.Eckbearbeitung.ContainsKey("Gehrung") Then kInfo.EckbearbeitungEnde = info.Eckbearbeitung("Gehrung")
                Case Else
                  Select Case True
                    Case eckeEnde = "0"
                    Case eckeEnde Like "1*"
                    Case eckeEnde Like "2*" : kInfo.KanteLbeiDummy = True : kInfo.KantenauspraegungEnde = $":{kInfo.Kantentyp}K"
                    Case eckeEnde Like "3*" : kInfo.KantenauspraegungEnde = $":{kInfo.Kantentyp}K"
                    Case eckeEnde Like "4*" : kInfo.KantenauspraegungEnde = $":{kInfo.Kantentyp}L"
                  End Select
                  ' In this view the end corner processing is looked up from the row's
                  ' KantenbearbeitungAnfang column, and the start from KantenbearbeitungEnde. A
                  ' value with no entry in the table leaves the field empty.
                  If info.Eckbearbeitung IsNot Nothing AndAlso info.Eckbearbeitung.ContainsKey(kantenRow(info.Erp.AdditionalLines.Kanten_KantenbearbeitungAnfang, "")) Then kInfo.EckbearbeitungEnde = info.Eckbearbeitung(kantenRow(info.Erp.AdditionalLines.Kanten_KantenbearbeitungAnfang, ""))
              End Select

              ''' Eckbearbeitung Anfang
              If GetKanteEcke(mdpc, kante.Anfang, info) Like "*G1*" Then
                ' A start corner whose code contains G1 always uses the "Gehrung" entry, whatever
                ' the edge row says.
                If info.Eckbearbeitung IsNot Nothing AndAlso info.Eckbearbeitung.ContainsKey("Gehrung") Then kInfo.EckbearbeitungAnfang = info.Eckbearbeitung("Gehrung")
              Else
                If info.Eckbearbeitung IsNot Nothing AndAlso info.Eckbearbeitung.ContainsKey(kantenRow(info.Erp.AdditionalLines.Kanten_KantenbearbeitungEnde, "")) Then kInfo.EckbearbeitungAnfang = info.Eckbearbeitung(kantenRow(info.Erp.AdditionalLines.Kanten_KantenbearbeitungEnde, ""))
              End If

            Else

              ' Oben view: codes starting with 1 give K and set KanteLbeiDummy, codes starting
              ' with 3 give L, codes starting with 4 give K, and 0 or 2 leave it empty. Columns
              ' are looked up without the swap used in the Unten view.
              Dim eckeEnde As String = GetKanteEcke(mdpc, kante.Ende, info)
              Select Case eckeEnde
                Case "G1"
                  kInfo.KantenauspraegungEnde = $":{kInfo.Kantentyp}G" : If info.Eckbearbeitung IsNot Nothing AndAlso info.Eckbearbeitung.ContainsKey("Gehrung") Then kInfo.EckbearbeitungEnde = info.Eckbearbeitung("Gehrung")
                Case Else
                  Select Case True
                    Case eckeEnde = "0"
                    Case eckeEnde Like "1*" : kInfo.KanteLbeiDummy = True : kInfo.KantenauspraegungEnde = $":{kInfo.Kantentyp}K"
                    Case eckeEnde Like "2*"
                    Case eckeEnde Like "3*" : kInfo.KantenauspraegungEnde = $":{kInfo.Kantentyp}L"
                    Case eckeEnde Like "4*" : kInfo.KantenauspraegungEnde = $":{kInfo.Kantentyp}K"
                  End Select
                  If info.Eckbearbeitung IsNot Nothing AndAlso info.Eckbearbeitung.ContainsKey(kantenRow(info.Erp.AdditionalLines.Kanten_KantenbearbeitungEnde, "")) Then kInfo.EckbearbeitungEnde = info.Eckbearbeitung(kantenRow(info.Erp.AdditionalLines.Kanten_KantenbearbeitungEnde, ""))
              End Select

              ''' Eckbearbeitung Anfang
              If GetKanteEcke(mdpc, kante.Anfang, info) Like "*G1*" Then
                If info.Eckbearbeitung IsNot Nothing AndAlso info.Eckbearbeitung.ContainsKey("Gehrung") Then kInfo.EckbearbeitungAnfang = info.Eckbearbeitung("Gehrung")
              Else
                If info.Eckbearbeitung IsNot Nothing AndAlso info.Eckbearbeitung.ContainsKey(kantenRow(info.Erp.AdditionalLines.Kanten_KantenbearbeitungAnfang, "")) Then kInfo.EckbearbeitungAnfang = info.Eckbearbeitung(kantenRow(info.Erp.AdditionalLines.Kanten_KantenbearbeitungAnfang, ""))
              End If

            End If
          End If
        End If

      End Sub

      ''' <summary>
      ''' Reads a corner's code from the part row. For VL and HR, 1 and 2 are swapped, as are 3 and
      ''' 4, so VL "3" gives "4". VR and HL keep them. "5" becomes "G1" for every corner, and any
      ''' other value, including empty, is returned unchanged.
      ''' </summary>
      Private Function GetKanteEcke(mdpc As StdXml2.MetaDataParentChild2, kanteEcke As Kante.KantenEckeEnum, info As Info) As String
        Dim result As String = String.Empty
        ''' Orientierung nach unten
        Select Case kanteEcke
          Case Kante.KantenEckeEnum.VL
            result = mdpc(info.Erp.Documents.KantenEckeVL, "")
            Select Case result
              Case "0" : result = "0"
              Case "1" : result = "2"
              Case "2" : result = "1"
              Case "3" : result = "4"
              Case "4" : result = "3"
              Case "5" : result = "G1"
            End Select
          Case Kante.KantenEckeEnum.VR
            result = mdpc(info.Erp.Documents.KantenEckeVR, "")
            Select Case result
              Case "0" : result = "0"
              Case "1" : result = "1"
              Case "2" : result = "2"
              Case "3" : result = "3"
              Case "4" : result = "4"
              Case "5" : result = "G1"
            End Select
          Case Kante.KantenEckeEnum.HL
            result = mdpc(info.Erp.Documents.KantenEckeHL, "")
            Select Case result
              Case "0" : result = "0"
              Case "1" : result = "1"
              Case "2" : result = "2"
              Case "3" : result = "3"
              Case "4" : result = "4"
              Case "5" : result = "G1"
            End Select
          Case Kante.KantenEckeEnum.HR
            result = mdpc(info.Erp.Documents.KantenEckeHR, "")
            Select Case result
              Case "0" : result = "0"
              Case "1" : result = "2"
              Case "2" : result = "1"
              Case "3" : result = "4"
              Case "4" : result = "3"
              Case "5" : result = "G1"
            End Select
        End Select
        Return result
      End Function


      ''' <summary>
      ''' Unten assigns F→l, L→u, B→r and R→o. Oben assigns B→l, L→u, F→r and R→o, with the start
      ''' and end corners reversed, so each edge's corners are read before the ring is linked.
      ''' </summary>
      Public Sub New(mdpcList As List(Of StdXml2.MetaDataParentChild2), mdpc As StdXml2.MetaDataParentChild2, untenoben As Ansicht, kanteVorBelag As String, materialParameter As IXmlParameterValue2, info As Info)

        If untenoben = Ansicht.Unten Then
          _F = New Kante With {.ZeilenTypId = "F", .Anfang = Kante.KantenEckeEnum.VR, .Ende = Kante.KantenEckeEnum.VL} : Me.F.Valmetra.Kante = "l"
          ReadKantenInfo(mdpcList, mdpc, untenoben, kanteVorBelag, materialParameter, Me.F, info)
          _L = New Kante With {.ZeilenTypId = "L", .Anfang = Kante.KantenEckeEnum.VL, .Ende = Kante.KantenEckeEnum.HL} : Me.L.Valmetra.Kante = "u"
          ReadKantenInfo(mdpcList, mdpc, untenoben, kanteVorBelag, materialParameter, Me.L, info)
          _B = New Kante With {.ZeilenTypId = "B", .Anfang = Kante.KantenEckeEnum.HL, .Ende = Kante.KantenEckeEnum.HR} : Me.B.Valmetra.Kante = "r"
          ReadKantenInfo(mdpcList, mdpc, untenoben, kanteVorBelag, materialParameter, Me.B, info)
          _R = New Kante With {.ZeilenTypId = "R", .Anfang = Kante.KantenEckeEnum.HR, .Ende = Kante.KantenEckeEnum.VR} : Me.R.Valmetra.Kante = "o"
          ReadKantenInfo(mdpcList, mdpc, untenoben, kanteVorBelag, materialParameter, Me.R, info)

          ' Ring for Unten: F→L→B→R→F. GetKanten reads DanachKante to find the next edge.
          Me.F.DavorKante = Me.R : Me.F.DanachKante = Me.L
          Me.L.DavorKante = Me.F : Me.L.DanachKante = Me.B
          Me.B.DavorKante = Me.L : Me.B.DanachKante = Me.R
          Me.R.DavorKante = Me.B : Me.R.DanachKante = Me.F
        Else
          _B = New Kante With {.ZeilenTypId = "B", .Anfang = Kante.KantenEckeEnum.HR, .Ende = Kante.KantenEckeEnum.HL} : Me.B.Valmetra.Kante = "l"
          ReadKantenInfo(mdpcList, mdpc, untenoben, kanteVorBelag, materialParameter, Me.B, info)
          _L = New Kante With {.ZeilenTypId = "L", .Anfang = Kante.KantenEckeEnum.HL, .Ende = Kante.KantenEckeEnum.VL} : Me.L.Valmetra.Kante = "u"
          ReadKantenInfo(mdpcList, mdpc, untenoben, kanteVorBelag, materialParameter, Me.L, info)
          _F = New Kante With {.ZeilenTypId = "F", .Anfang = Kante.KantenEckeEnum.VL, .Ende = Kante.KantenEckeEnum.VR} : Me.F.Valmetra.Kante = "r"
          ReadKantenInfo(mdpcList, mdpc, untenoben, kanteVorBelag, materialParameter, Me.F, info)
          _R = New Kante With {.ZeilenTypId = "R", .Anfang = Kante.KantenEckeEnum.VR, .Ende = Kante.KantenEckeEnum.HR} : Me.R.Valmetra.Kante = "o"
          ReadKantenInfo(mdpcList, mdpc, untenoben, kanteVorBelag, materialParameter, Me.R, info)

          ' Ring for Oben: F→R→B→L→F, the reverse order of the Unten ring.
          Me.F.DavorKante = Me.L : Me.F.DanachKante = Me.R
          Me.L.DavorKante = Me.B : Me.L.DanachKante = Me.F
          Me.B.DavorKante = Me.R : Me.B.DanachKante = Me.L
          Me.R.DavorKante = Me.F : Me.R.DanachKante = Me.B
        End If

      End Sub

    End Class

    ''' <summary>
    ''' One edge of a part: its edge-row ID, its two corners, its neighbours in the ring, and the
    ''' export data in Valmetra.
    ''' </summary>
    Private Class Kante

      Enum KantenEckeEnum
        VL = 82
        VR = 83
        HL = 84
        HR = 85
      End Enum

      Public Property ZeilenTypId As String
      Public Property Anfang As KantenEckeEnum
      Public Property Ende As KantenEckeEnum
      Public Property DanachKante As Kante
      Public Property DavorKante As Kante
      ''' <summary>
      ''' Each edge owns its own KanteInfo instance, which the constructor and ReadKantenInfo change
      ''' in place.
      ''' </summary>
      Public ReadOnly Property Valmetra As New KanteInfo

    End Class

    ''' <summary>
    ''' Every text field defaults to empty, so GetKanten's interpolations add nothing for parts that
    ''' were never set.
    ''' </summary>
    Private Class KanteInfo
      Public Property Kante As String = String.Empty
      Public Property KanteLbeiDummy As Boolean = False
      Public Property Exists As Boolean = False
      Public Property Mat As String = String.Empty
      Public Property Dicke As String = String.Empty
      Public Property Kantentyp As String = String.Empty
      Public Property KantenauspraegungEnde As String = String.Empty
      Public Property EckbearbeitungEnde As String = String.Empty
      Public Property EckbearbeitungAnfang As String = String.Empty
    End Class

    ''' <summary>
    ''' State shared by all export calls of one run: parsed settings, corner processing table,
    ''' current PA context and the output buffer.
    ''' </summary>
    Private Class Info

      Public ReadOnly Property Erp As StdXmlValmetra2
      Public Property PANummer As String = String.Empty
      Public ReadOnly Property Eckbearbeitung As Dictionary(Of String, String)
      Public Property IsPA As Boolean = False
      ''' <summary>
      ''' Each ExportRow call appends one line here; Run writes the whole buffer once at the end.
      ''' </summary>
      Public Property Exp As New Text.StringBuilder
      ''' <summary>
      ''' Konstruktor
      ''' </summary>
      ''' <param name="erp"></param>
      ''' <remarks></remarks>
      Public Sub New(erp As StdXmlValmetra2)

        Me.Erp = erp

        ' The corner processing table is built once per run and used for every edge lookup.
        Me.Eckbearbeitung = GetEckbearbeitung(erp.Settings.CornerProcessing)

      End Sub

      ''' <summary>
      ''' Parses CRLF-separated "key=value" lines into a case-insensitive table. For example,
      ''' "Gehrung = X1" gives key "Gehrung" and value "X1". Blank lines, lines without "=", lines
      ''' starting with "=" and lines with an empty value are skipped, and the first occurrence of a
      ''' key wins.
      ''' </summary>
      Private Function GetEckbearbeitung(eckbearbeitung As String) As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Dim kbList As String() = Split(eckbearbeitung, vbCrLf)

        For Each kbItem As String In kbList
          ' Überspringe leere Zeilen
          If String.IsNullOrWhiteSpace(kbItem) Then Continue For

          ' Schlüssel und Wert am ersten "=" trennen
          Dim indexOfEqual As Integer = kbItem.IndexOf("=")
          If indexOfEqual > 0 Then
            Dim schluessel As String = kbItem.Substring(0, indexOfEqual).Trim()
            Dim wert As String = kbItem.Substring(indexOfEqual + 1).Trim()

            ' Überprüfe, ob der Wert nicht leer ist und der Schlüssel nicht bereits existiert
            If Not String.IsNullOrEmpty(wert) AndAlso Not result.ContainsKey(schluessel) Then
              result.Add(schluessel, wert)
            End If
          End If
        Next

        Return result
      End Function

    End Class

    ''' <summary>
    ''' Carries a part row's final number, quantity and text to the layer rows exported after it.
    ''' </summary>
    Private Class LayerzeileData
      Public Property TeileNr As String
      Public Property Menge As String
      Public Property Teiletext As String

      ''' <summary>
      ''' Copies the three string values into a new object, so changing the clone leaves the
      ''' original as it was.
      ''' </summary>
      Public Function Clone() As LayerzeileData
        Return New LayerzeileData With {.TeileNr = Me.TeileNr, .Menge = Me.Menge, .Teiletext = Me.Teiletext}
      End Function
    End Class


  End Class

End Namespace
