' Prepares one task's bill-of-materials records for ERP export. It loads the task's MetaData and
' ParentChild rows from a SQL data source, works out output position numbers and quantities, and
' writes both tables back. Run drives everything: the ERP XML file supplies the configurable
' column names, which ColumnDefinition gathers, and Col_Tmp_ columns added to the in-memory
' ParentChild table carry values between passes. The passes must run in order: join child rows to
' metadata, normalise bill types along each structure, insert extra project, position and part
' rows, then number and count every row. GetStructureRows and QuantityCount both climb the tree by
' matching a row's parent guid against other rows' child guids.
Imports DPS.FrameWork.SolidWorks
Imports Interfaces = QuateTor.Interfaces
Imports QuateTor.Actions.SWOOD.My.Resources
Imports System.IO
Imports System.ComponentModel
Imports System.Data.SqlClient

<Interfaces.Action("{F16E5141-CEED-4898-8CD6-99B0C2E316E5}",
  Name:="ERPPreprocessor",
  Title:="ErpPreprocessor_Title",
  Description:="ErpPreprocessor_Description",
  Category:="Global_Category_SwoodExportOld",
  Position:=2,
  AllowSubAction:=False,
  UseTimeout:=False)>
<Obsolete("Use StdPre instead")>
Public Class ErpPreprocessor
  Implements Interfaces.IAction

  ''' <summary>
  ''' Resolved through the run context's variables. The result selects the task's rows through the
  ''' GUID column and is stamped on every row Run inserts.
  ''' </summary>
  <Interfaces.CategoryOrder("Global_Category_Input", 1)>
  <DisplayName("Global_DpsTaksId_DisplayName")>
  <Description("Global_DpsTaksId_Import_Description")>
  <Interfaces.PropertyOrder(1)>
  <Interfaces.Required()>
  <Interfaces.Variable(False)>
  Public Property DpsTaskId As String = "%GUID%"

  ''' <summary>
  ''' Resolved through variables and completed to a full path. ErpXml reads this file to learn the
  ''' column names used throughout Run.
  ''' </summary>
  <Interfaces.CategoryOrder("Global_Category_Input", 1)>
  <DisplayName(“ErpPreprocessor_XmlFile_DisplayName”)>
  <Description(“ErpPreprocessor_XmlFile_Description”)>
  <Interfaces.PropertyOrder(2)>
  <Interfaces.Required()>
  <Interfaces.File(Interfaces.FileAttribute.FileDialog.OpenFileDialog, "ErpPreprocessor_XmlFile_DialogTitle", "ErpPreprocessor_XmlFile_DialogFilter")>
  <Interfaces.Variable(False)>
  Public Property XmlFile As String = "ERP.xml"

  ''' <summary>
  ''' SwxQuantity writes per-level quantities and scales only position lines by the reference
  ''' multiplier. TotalQuantity writes the quantity multiplied up to the main document, times the
  ''' multiplier, for every row except project lines.
  ''' </summary>
  <Interfaces.CategoryOrder("Global_Category_Options", 2)>
  <DisplayName(“ErpPreprocessor_QuantityType_DisplayName”)>
  <Description(“ErpPreprocessor_QuantityType_Description”)>
  <Interfaces.PropertyOrder(1)>
  Public Property QuantityType As QuantityTypeEnum = QuantityTypeEnum.SwxQuantity

  ''' <summary>
  ''' When True, childless rows get an extra part line numbered with a ".1" suffix, so a position
  ''' that is itself a single file still appears as a part line.
  ''' </summary>
  <Interfaces.CategoryOrder("Global_Category_Options", 2)>
  <DisplayName(“ErpPreprocessor_PartLines_DisplayName”)>
  <Description(“ErpPreprocessor_PartLines_Description”)>
  <DefaultValue(True)>
  <Interfaces.PropertyOrder(2)>
  Public Property PartLines As Boolean = True

  ''' <summary>
  ''' Die Datenquelle.
  ''' </summary>
  <Interfaces.CategoryOrder("Global_Category_Datasource", 3)>
  <DisplayName("Global_Datasource_DisplayName")>
  <Description("Global_Datasource_Description")>
  <DefaultValue("Global_Datasource_DefaultValue")>
  <Interfaces.PropertyOrder(1)>
  <Interfaces.Required()>
  <Interfaces.Variable(True)>
  Public Property Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue

  ''' <summary>
  ''' Führt eine vorbereitende Maßnahme durch, unabhängig von einem vorhandenen Datenobjekt.
  ''' </summary>
  ''' <param name="context">Der Ausführungskontext (Objekt).</param>
  ''' <param name="options">Die Laufzeitoptionen (Objekt).</param>
  Public Sub Run(context As Interfaces.IRunContext, options As Interfaces.IRunOptions) Implements Interfaces.IAction.Run

    'DPSTaskID aus Optionen
    Dim taskId = context.Variable.Resolve(Me.DpsTaskId)
    ' The task id keys both reads and every inserted row, so it must resolve to a non-empty value.
    If String.IsNullOrEmpty(taskId) Then
      Throw New ApplicationException(Language.Global_Msg_NoDpsTaksId)
    End If
    'Xml-Datei
    Dim xmlFilePath As String = context.PathCompletion(context.Variable.Resolve(Me.XmlFile))
    ' The raw setting and the resolved path are checked separately, so a variable that resolves to
    ' nothing gets its own message.
    If String.IsNullOrEmpty(Me.XmlFile) Then
      Throw New ApplicationException(Language.OsdPreprocessor_Msg_XmlFileMustBeSubmitted)
    End If
    If String.IsNullOrEmpty(xmlFilePath) Then
      Throw New ApplicationException(Language.OsdPreprocessor_Msg_NoXmlFileInVariable)
    End If
    'Datensatz ermitteln
    Dim datasourceValues As Dictionary(Of String, Object) = Nothing
    ' The Datasource setting names a variable whose value must be a dictionary of connection
    ' values. CType fails if the variable holds another type, and the dictionary must also pass
    ' SQLUtil.CheckDatasource.
    datasourceValues = CType(context.Variable.Get(Me.Datasource), Dictionary(Of String, Object))
    If (datasourceValues Is Nothing) OrElse (Not SQLUtil.CheckDatasource(datasourceValues)) Then
      Throw New ApplicationException(String.Format(Language.Global_Msg_NoDatasourceInVariable, Me.Datasource))
    End If
    Dim util As New SQLUtil(datasourceValues)
    Dim col As ColumnDefinition
    ' ErpXml provides the configurable column names, and ColumnDefinition combines them with the
    ' fixed key and temporary column names.
    Dim erp As New ErpXml(xmlFilePath)
    col = New ColumnDefinition(erp)
    ' Doubling single quotes stops a quote inside the task id from ending the SQL string literal
    ' in the two queries below.
    Dim sqlTaskId As String = taskId.Replace("'", "''")
    Dim dtMetaData As DataTable = util.Read(String.Format("SELECT * FROM MetaData WHERE {0}='{1}'", col.Guid, sqlTaskId), False)
    Dim dtParentChild As DataTable = util.Read(String.Format("SELECT * FROM ParentChild WHERE {0}='{1}'", col.Guid, sqlTaskId), False)
    ' Both tables are checked against the columns named in the XML file before any of those
    ' columns is accessed by name.
    erp.CheckColumnsExists(dtMetaData, dtParentChild)

    'Main Dokument ermitteln
    Dim mains = dtParentChild.Rows.Cast(Of DataRow).
      Where(Function(r) Not dtParentChild.Rows.Cast(Of DataRow).Select(Function(r2) r2(col.DpsGuidChild)).Contains(r(col.DpsGuidParent))).
      Select(Function(r) CObj(r(col.DpsGuidParent))).Distinct.ToList
    ' The main document is the parent guid that never occurs as a child; rows A→B and B→C give A.
    ' Zero results means an empty or cyclic structure, and several results mean several separate
    ' trees in one task.
    If mains.Count = 0 Then Throw New ApplicationException("Kein Hauptdokument gefunden.")
    If mains.Count > 1 Then Throw New ApplicationException("Mehr als ein Hauptdokument gefunden.")

    Dim dvMetaData As New DataView(dtMetaData)
    ' dvParentChild is reused by later passes, and each use sets its own RowFilter before reading.
    Dim dvParentChild As New DataView(dtParentChild)
    ' The main guid goes into a quoted filter literal. The matching metadata row supplies the
    ' document-wide settings read below.
    dvMetaData.RowFilter = String.Format("{0}='{1}'", col.DpsGuid, mains.First)
    If dvMetaData.Count = 0 Then
      Throw New ApplicationException("Hauptdokument in Metadaten nicht gefunden.")
    End If
    Dim drMetaData = dvMetaData.Item(0).Row

    ' Val gives 0 for non-numeric text, so such values fail the check below.
    Dim dateiTyp As ModelType = CType(Val(drMetaData(erp.MetaData.DateitypSwx).ToString), ModelType)
    Dim bMenge = drMetaData(erp.MetaData.BMenge).ToString
    ' A missing or zero reference quantity becomes 1 so it cannot zero the later multiplication.
    ' Komponente bills always use 1.
    If String.IsNullOrEmpty(bMenge) OrElse bMenge = "0" Then bMenge = "1"
    ' Only the texts Position and Komponente are recognised. Anything else, including Projekt,
    ' yields the default passed in.
    Dim stk As StuecklistentypEnum = GetStucklistenTyp(drMetaData(erp.MetaData.Stuecklistentyp).ToString, StuecklistentypEnum.Projekt)
    If stk = StuecklistentypEnum.Komponente Then
      bMenge = "1"
    End If

    Dim bMengeVon As BMengeVonEnum = BMengeVonEnum.Projekt
    ' The codes PJ, P and PJP map to flag values 1, 2 and 3, so PJP passes both flag tests later.
    ' Unknown codes keep Projekt.
    Select Case drMetaData(erp.MetaData.BMengeVon).ToString.ToUpper
      Case "PJ" : bMengeVon = BMengeVonEnum.Projekt
      Case "P" : bMengeVon = BMengeVonEnum.Position
      Case "PJP" : bMengeVon = BMengeVonEnum.ProjektUndPosition
    End Select
    ' Position-type assemblies use only the project reference quantity, so the structure walk
    ' below is skipped for them.
    If (dateiTyp = ModelType.Assembly) AndAlso (stk = StuecklistentypEnum.Position) Then
      bMengeVon = BMengeVonEnum.Projekt
    End If

    ' The main position number, default 1, becomes the prefix of output positions for
    ' position-type bills.
    Dim positionDat = drMetaData(erp.MetaData.PNummer).ToString
    If String.IsNullOrEmpty(positionDat) Then positionDat = "1"
    Dim dateiname As String = drMetaData(erp.MetaData.Dateiname).ToString
    Dim konfiguration = drMetaData(erp.MetaData.Konfiguration).ToString
    Dim dpsGuid = drMetaData(col.DpsGuid).ToString
    ' Stamps the processing time on the main metadata row, which is written back with its table at
    ' the end.
    drMetaData(col.Datum) = Now.ToString
    ' Only 1 (Part) and 2 (Assembly) are accepted. The check comes after the main row was changed
    ' in memory but before anything is written.
    If (dateiTyp < ModelType.Part) OrElse (dateiTyp > ModelType.Assembly) Then
      Throw New ApplicationException(String.Format("Dateityp SOLIDWORKS ({0}) ist nicht 1 oder 2", erp.MetaData.DateitypSwx))
    End If

    'Temp Spalteninhalte LEEREN
    dtParentChild.Columns.Add(col.PosNrTmp, GetType(String))
    dtParentChild.Columns.Add(col.PosNrDatTmp, GetType(String))
    dtParentChild.Columns.Add(col.PosNrAusgabeTmp, GetType(String))
    dtParentChild.Columns.Add(col.PosNrAusgabePosNrTmp, GetType(String))
    dtParentChild.Columns.Add(col.PosNrAusgabeLfdNrTmp, GetType(String))
    dtParentChild.Columns.Add(col.MengeTmp, GetType(String))
    ' MengeEbeneTmp is typed Long and starts as DBNull on every row. QuantityCount uses DBNull to
    ' tell which rows still need their cumulative quantity.
    dtParentChild.Columns.Add(col.MengeEbeneTmp, GetType(Long))
    dtParentChild.Columns.Add(col.MengeAusgabeTmp, GetType(String))
    ' Holds the enum itself so the structure pass can compare bill types numerically.
    dtParentChild.Columns.Add(col.StuecklistentypTmp, GetType(StuecklistentypEnum))
    dtParentChild.Columns.Add(col.BMengeTmp, GetType(String))

    ' Only rows whose child has a metadata row in the same task are joined, so other rows keep
    ' DBNull in every temporary column. Joined rows get copies of their own quantity and position
    ' plus the child's bill type and reference quantity.
    For Each dt In From pc In dtParentChild.Rows.Cast(Of DataRow)
                   Join md In dtMetaData.Rows.Cast(Of DataRow)
                   On pc(col.Guid) Equals md(col.Guid) And
                     pc(col.DpsGuidChild) Equals md(col.DpsGuid)
                   Select New With {.rowParentChild = pc, .StklTyp = md.Item(erp.MetaData.Stuecklistentyp).ToString, .BMenge = md.Item(erp.MetaData.BMenge).ToString}

      'Quelldateien
      dt.rowParentChild.Item(col.MengeTmp) = dt.rowParentChild(col.Menge).ToString

      'Quelldateien
      dt.rowParentChild.Item(col.PosNrTmp) = dt.rowParentChild(col.Position).ToString

      dt.rowParentChild.Item(col.StuecklistentypTmp) = StuecklistentypEnum.NotSet

      ' The default here is Komponente, so a child whose metadata says Projekt, or nothing
      ' recognised, is treated as a component.
      dt.rowParentChild.Item(col.StuecklistentypTmp) = GetStucklistenTyp(dt.StklTyp, StuecklistentypEnum.Komponente)

      ' A non-numeric reference quantity falls back to 1 so the later product stays defined.
      If IsNumeric(dt.BMenge) Then
        dt.rowParentChild.Item(col.BMengeTmp) = dt.BMenge
      Else
        dt.rowParentChild.Item(col.BMengeTmp) = "1"
      End If
    Next

    'Strukturen BETRACHTEN
    If (bMengeVon And BMengeVonEnum.Position) > 0 Then
      ' Each row's chain is walked from the root end down to the row, because the list runs row
      ' first and root last. The main bill type is the starting ceiling.
      For Each drParentChild As DataRow In dtParentChild.Rows
        Dim high As StuecklistentypEnum = stk
        Dim structureRows As List(Of DataRow) = GetStructureRows(drParentChild, dtParentChild, col)
        For index As Integer = structureRows.Count - 1 To 0 Step -1
          Dim drStructure As DataRow = structureRows(index)
          Dim stklTyp = CType(drStructure(col.StuecklistentypTmp), StuecklistentypEnum)
          ' A type not above its ancestor in the order Projekt(1) < Position(2) < Komponente(3) is
          ' demoted to Komponente. With main Projekt, a Position child stays, but a Position below
          ' it becomes Komponente. The change is stored in the row, so later chains through it see
          ' the demoted type.
          If (stklTyp <> StuecklistentypEnum.Komponente) AndAlso (stklTyp <= high) Then
            stklTyp = StuecklistentypEnum.Komponente
            drStructure(col.StuecklistentypTmp) = stklTyp
          End If
          ' Components contribute no reference quantity, so their factor is forced to 1.
          If stklTyp = StuecklistentypEnum.Komponente Then
            drStructure.Item(col.BMengeTmp) = "1"
          Else
            If Not IsNumeric(drStructure(col.BMengeTmp).ToString) Then
              drStructure.Item(col.BMengeTmp) = "1"
            End If
          End If
          ' The current row's type becomes the ceiling for the next row down the chain.
          high = stklTyp
        Next
      Next
    End If

    'Positionen und Dateien dokumentieren
    Select Case dateiTyp
      ' A part main document gets a project row above it. Its new parent guid has no row of its
      ' own, so every chain now ends at this row.
      Case ModelType.Part
        'Neues Dokument
        Dim newDpsGuidParent As String = Guid.NewGuid.ToString
        Dim drNewParentChild = dtParentChild.NewRow
        drNewParentChild.Item(col.Guid) = taskId
        drNewParentChild.Item(col.DpsGuidParent) = newDpsGuidParent
        drNewParentChild.Item(col.DpsGuidChild) = dpsGuid
        drNewParentChild.Item(col.Dateiname) = dateiname
        drNewParentChild.Item(col.Konfiguration) = konfiguration
        drNewParentChild.Item(col.Zeilentyp) = erp.Projektdaten.TypeName
        dtParentChild.Rows.Add(drNewParentChild)

        ' The project row needs its own metadata row: all columns are copied from the main row and
        ' only the DpsGuid key is replaced.
        Dim drNewMetaData = dtMetaData.NewRow
        For Each c As DataColumn In dtMetaData.Columns
          drNewMetaData.Item(c.ColumnName) = drMetaData.Item(c.ColumnName)
        Next
        drNewMetaData.Item(col.DpsGuid) = newDpsGuidParent
        dtMetaData.Rows.Add(drNewMetaData)

        If PartLines Then
          ' Only rows filled by the join above have PosNrTmp set. This excludes the new project
          ' row and guarantees the metadata lookup below finds a row.
          dvParentChild.RowFilter = String.Format("{0} IS NOT NULL", col.PosNrTmp)
          Dim dvChildren = New DataView(dtParentChild)
          ' Each joined row without children gets a part line under it, numbered parent position
          ' plus ".1" (4 gives 4.1), with quantity 1. It receives a copy of the child document's
          ' metadata under a fresh guid.
          For Each rowView As DataRowView In dvParentChild
            dvChildren.RowFilter = String.Format("{0}='{1}'", col.DpsGuidParent, rowView.Item(col.DpsGuidChild))
            If dvChildren.Count = 0 Then
              Dim newDpsGuidChild As String = Guid.NewGuid.ToString
              Dim drNewParentChildChild = dtParentChild.NewRow
              drNewParentChildChild(col.Guid) = taskId
              drNewParentChildChild(col.DpsGuidParent) = rowView.Item(col.DpsGuidChild).ToString
              drNewParentChildChild(col.DpsGuidChild) = newDpsGuidChild
              drNewParentChildChild(col.Dateiname) = rowView.Item(col.Dateiname)
              drNewParentChildChild(col.Konfiguration) = rowView.Item(col.Konfiguration)
              drNewParentChildChild(col.PosNrTmp) = rowView.Item(col.PosNrTmp).ToString & ".1"
              drNewParentChildChild.Item(col.MengeTmp) = "1"
              drNewParentChildChild.Item(col.BMengeTmp) = "1"
              dtParentChild.Rows.Add(drNewParentChildChild)

              Dim drNewMetaDataChild = dtMetaData.NewRow
              ' dvMetaData is refiltered to the current row's child, which has metadata because
              ' the row came from the join.
              dvMetaData.RowFilter = String.Format("{0}='{1}'", col.DpsGuid, rowView.Item(col.DpsGuidChild).ToString)
              For Each c As DataColumn In dtMetaData.Columns
                drNewMetaDataChild.Item(c.ColumnName) = dvMetaData.Item(0).Item(c.ColumnName)
              Next
              drNewMetaDataChild.Item(col.DpsGuid) = newDpsGuidChild
              dtMetaData.Rows.Add(drNewMetaDataChild)
            End If
          Next
        End If
        ' For a position-type part, every row takes the main position number as prefix. Rows for
        ' the main file itself get just that number; others get it plus their own, so 5 and 3 give
        ' 5.3. An empty position counts as 1.
        If stk = StuecklistentypEnum.Position Then
          For Each drChild As DataRow In dtParentChild.Rows
            If String.IsNullOrEmpty(drChild.Item(col.PosNrTmp).ToString) Then
              drChild.Item(col.PosNrTmp) = "1"
            End If
            drChild.Item(col.PosNrDatTmp) = positionDat
            If dateiname.Equals(drChild.Item(col.Dateiname).ToString, StringComparison.OrdinalIgnoreCase) Then
              drChild.Item(col.PosNrAusgabeTmp) = positionDat
            Else
              drChild.Item(col.PosNrAusgabeTmp) = positionDat & "." & drChild.Item(col.PosNrTmp).ToString
            End If
          Next
        End If

      ' An assembly main document also gets a project row above it. The steps that follow depend
      ' on the main bill type.
      Case ModelType.Assembly
        'Neues Dokument
        Dim newDpsGuidParent As String = Guid.NewGuid.ToString
        Dim drNewParentChild = dtParentChild.NewRow
        drNewParentChild.Item(col.Guid) = taskId
        drNewParentChild.Item(col.DpsGuidParent) = newDpsGuidParent
        drNewParentChild.Item(col.DpsGuidChild) = dpsGuid
        drNewParentChild.Item(col.Dateiname) = dateiname
        drNewParentChild.Item(col.Konfiguration) = konfiguration
        drNewParentChild.Item(col.Zeilentyp) = erp.Projektdaten.TypeName
        dtParentChild.Rows.Add(drNewParentChild)

        Select Case stk
          Case StuecklistentypEnum.Projekt, StuecklistentypEnum.Komponente
            If PartLines Then
              ' Candidates are joined rows whose position has no dot, so part lines added earlier
              ' are skipped. Each candidate keeps its child's metadata row for copying.
              Dim fileKeysToCreate = (From pc In dtParentChild.Rows.Cast(Of DataRow)
                                      Join md In dtMetaData.Rows.Cast(Of DataRow)
                                      On pc(col.Guid) Equals md(col.Guid) And
                                        pc(col.DpsGuidChild) Equals md(col.DpsGuid)
                                      Where Not pc(col.PosNrTmp).ToString.Contains(".")
                                      Select New With {.dpsGuidChild = pc(col.DpsGuidChild).ToString,
                                                       .dateiname = pc(col.Dateiname).ToString,
                                                       .konfiguration = pc(col.Konfiguration).ToString,
                                                       .position = pc(col.PosNrTmp).ToString,
                                                       .BMengeTmp = pc(col.BMengeTmp).ToString,
                                                       .StuecklistentypTmp = pc(col.StuecklistentypTmp).ToString,
                                                       .metadata = md}).ToList
              For Each fileKey In fileKeysToCreate

                dvParentChild.RowFilter = String.Format("{0}='{1}'", col.DpsGuidParent, fileKey.dpsGuidChild)
                ' Only children with no rows of their own get a part line, so sub-assemblies are
                ' not given one. The new line is typed as part data and inherits its parent row's
                ' bill type.
                If dvParentChild.Count = 0 Then

                  Dim newDpsGuidChild As String = Guid.NewGuid.ToString
                  Dim drNewParentChildChild = dtParentChild.NewRow
                  drNewParentChildChild.Item(col.Guid) = taskId
                  drNewParentChildChild.Item(col.DpsGuidParent) = fileKey.dpsGuidChild
                  drNewParentChildChild.Item(col.DpsGuidChild) = newDpsGuidChild
                  drNewParentChildChild.Item(col.Dateiname) = fileKey.dateiname
                  drNewParentChildChild.Item(col.Konfiguration) = fileKey.konfiguration
                  drNewParentChildChild.Item(col.PosNrTmp) = fileKey.position & ".1"
                  drNewParentChildChild.Item(col.MengeTmp) = "1"
                  drNewParentChildChild.Item(col.BMengeTmp) = "1"
                  drNewParentChildChild.Item(col.Zeilentyp) = erp.Teiledaten.TypeName
                  drNewParentChildChild.Item(col.StuecklistentypTmp) = fileKey.StuecklistentypTmp
                  dtParentChild.Rows.Add(drNewParentChildChild)

                  Dim drNewMetaDataChild = dtMetaData.NewRow
                  For Each c As DataColumn In dtMetaData.Columns
                    drNewMetaDataChild.Item(c.ColumnName) = fileKey.metadata.Item(c.ColumnName)
                  Next
                  drNewMetaDataChild.Item(col.DpsGuid) = newDpsGuidChild
                  dtMetaData.Rows.Add(drNewMetaDataChild)
                End If
              Next
            End If

            ' Rows directly under the main document take their metadata PNummer as position prefix
            ' only when they are position bills. All deeper rows always take it.
            For Each x In From pc In dtParentChild.Rows.Cast(Of DataRow)
                          Join md In dtMetaData.Rows.Cast(Of DataRow)
                          On pc(col.Guid) Equals md(col.Guid) And
                            pc(col.DpsGuidChild) Equals md(col.DpsGuid)
                          Select pc, pnummer = md(col.PNummer).ToString, parent = pc(col.DpsGuidParent).ToString, stuecklistentyp = pc(col.StuecklistentypTmp)
              If x.parent.Equals(dpsGuid, StringComparison.OrdinalIgnoreCase) Then
                If x.stuecklistentyp = StuecklistentypEnum.Position Then
                  x.pc(col.PosNrDatTmp) = x.pnummer
                End If
              Else
                x.pc(col.PosNrDatTmp) = x.pnummer
              End If
            Next
          ' A position-type assembly gets a position row between the project row and the main
          ' document, giving project → position → main. Its metadata is copied from the main row,
          ' and every row is then numbered with the main prefix, as for parts.
          Case StuecklistentypEnum.Position
            'Neues Dokument
            Dim newDpsGuidPosition As String = Guid.NewGuid.ToString
            Dim drNewParentChildChild = dtParentChild.NewRow
            drNewParentChildChild(col.Guid) = taskId
            drNewParentChildChild(col.DpsGuidParent) = newDpsGuidPosition
            drNewParentChildChild(col.DpsGuidChild) = dpsGuid
            drNewParentChildChild(col.Dateiname) = dateiname
            drNewParentChildChild(col.Konfiguration) = konfiguration
            drNewParentChildChild(col.Zeilentyp) = erp.Positionsdaten.TypeName
            dtParentChild.Rows.Add(drNewParentChildChild)
            drNewParentChild.Item(col.DpsGuidChild) = newDpsGuidPosition ' Die Datei über die Position dokumentieren
            Dim drNewMetaDataChild = dtMetaData.NewRow
            For Each c As DataColumn In dtMetaData.Columns
              drNewMetaDataChild.Item(c.ColumnName) = drMetaData.Item(c.ColumnName)
            Next
            drNewMetaDataChild.Item(col.DpsGuid) = newDpsGuidPosition
            dtMetaData.Rows.Add(drNewMetaDataChild)

            For Each drChild As DataRow In dtParentChild.Rows
              If String.IsNullOrEmpty(drChild.Item(col.PosNrTmp).ToString) Then
                drChild.Item(col.PosNrTmp) = "1"
              End If
              drChild.Item(col.PosNrDatTmp) = positionDat
              If dateiname.Equals(drChild.Item(col.Dateiname).ToString, StringComparison.OrdinalIgnoreCase) Then
                drChild.Item(col.PosNrAusgabeTmp) = positionDat
              Else
                drChild.Item(col.PosNrAusgabeTmp) = positionDat & "." & drChild.Item(col.PosNrTmp).ToString
              End If
            Next
        End Select
    End Select

    'Positionen und Mengen ermitteln
    For Each dr As DataRow In dtParentChild.Rows
      'Projektdaten entfernen
      If (dr(col.Dateiname).ToString.Equals(dateiname, StringComparison.OrdinalIgnoreCase)) AndAlso
         (dr(col.Zeilentyp).ToString.Equals(erp.Projektdaten.TypeName)) Then
        ' Project rows for the main file lose their position and quantity values. MengeEbeneTmp is
        ' recomputed below, but their line type stays project data, so no output quantity is set
        ' for them.
        dr.Item(col.PosNrTmp) = DBNull.Value
        dr.Item(col.PosNrDatTmp) = DBNull.Value
        dr.Item(col.PosNrAusgabeTmp) = DBNull.Value
        dr.Item(col.PosNrAusgabePosNrTmp) = DBNull.Value
        dr.Item(col.PosNrAusgabeLfdNrTmp) = DBNull.Value
        dr.Item(col.MengeTmp) = DBNull.Value
        dr.Item(col.MengeEbeneTmp) = DBNull.Value
      End If

      'Positionen ermitteln
      Dim pNr As String
      ' Position-type documents already received their output positions in the loop above.
      If ((dateiTyp = ModelType.Part) OrElse (dateiTyp = ModelType.Assembly)) AndAlso (stk <> StuecklistentypEnum.Position) Then
        ' For non-position bills, the prefix replaces the part before the first dot. A dotted row
        ' climbs parents until it finds an undotted row and uses that row's PosNrDatTmp. So 3.1
        ' under a row with prefix 12 gives 12.1, and an undotted row with prefix 7 becomes 7.
        Dim posNr As String = dr.Item(col.PosNrTmp).ToString
        Dim posNrDat As String = dr.Item(col.PosNrDatTmp).ToString
        If posNr.Contains(".") Then
          Dim parentDpsGuid = dr.Item(col.DpsGuidParent).ToString
          Do Until String.IsNullOrEmpty(parentDpsGuid)
            ' Finds the row whose child is the current parent. The climb continues only while that
            ' row is itself a dotted part line.
            dvParentChild.RowFilter = String.Format("{0}='{1}'", col.DpsGuidChild, parentDpsGuid)
            parentDpsGuid = String.Empty
            If dvParentChild.Count >= 0 Then
              If dvParentChild.Item(0).Item(col.PosNrTmp).ToString.Contains(".") Then
                parentDpsGuid = dvParentChild.Item(0).Item(col.DpsGuidParent).ToString
              Else
                posNrDat = dvParentChild.Item(0).Item(col.PosNrDatTmp).ToString
              End If
            End If
          Loop
        End If
        ' Without a prefix, the internal position is used unchanged as output.
        If String.IsNullOrEmpty(posNrDat) Then
          dr.Item(col.PosNrAusgabeTmp) = posNr
        Else
          If posNr.Contains(".") Then
            posNr = posNrDat & Mid(posNr, InStr(posNr, "."))
          Else
            posNr = posNrDat
          End If
          dr.Item(col.PosNrAusgabeTmp) = posNr
        End If
      End If

      ' Output positions with a dot become part data and those without become position data. Rows
      ' with no output position keep their line type.
      pNr = dr.Item(col.PosNrAusgabeTmp).ToString
      If Not String.IsNullOrEmpty(pNr) Then
        If pNr.Contains(".") Then
          dr.Item(col.Zeilentyp) = erp.Teiledaten.TypeName
        Else
          dr.Item(col.Zeilentyp) = erp.Positionsdaten.TypeName
        End If
      End If
      ' The output number is split at the first dot: 12.1 gives 12 and 1, and 5.3.1 gives 5 and
      ' 3.1. An undotted number fills only the position part.
      If InStr(pNr, ".") > 0 Then
        dr.Item(col.PosNrAusgabePosNrTmp) = pNr.Split(CType(".", Char))(0)
        dr.Item(col.PosNrAusgabeLfdNrTmp) = Mid(pNr, InStr(pNr, ".") + 1)
      Else
        dr.Item(col.PosNrAusgabePosNrTmp) = pNr
      End If

      'Mengen zählen
      'Gesamtmenge
      If IsDBNull(dr.Item(col.MengeEbeneTmp)) Then
        ' Computed only while still DBNull, because QuantityCount already fills ancestors' values
        ' as it recurses.
        dr.Item(col.MengeEbeneTmp) = QuantityCount(dtParentChild, dr, QuantityType, dpsGuid, col)
      End If

      dr.Item(col.MengeAusgabeTmp) = DBNull.Value
      'Bezugsmenge Anwenden
      If Not IsDBNull(dr.Item(col.MengeEbeneTmp)) Then
        'Bezugsmenge erstmals wird invers(Unterteile) behandelt als immer 1*1*1*1 usw. wenn bezug auf Projekt, nur 1 x 
        Dim bMengeCount As Long = 1
        ' bMengeCount starts at 1. The Projekt flag brings in the main reference quantity, and the
        ' Position flag multiplies in every numeric BMengeTmp from this row up to the root. So PJP
        ' with main 2 and chain factors 3 and 1 gives 6.
        If (bMengeVon And BMengeVonEnum.Projekt) > 0 Then
          If IsNumeric(bMenge) Then
            bMengeCount = CLng(bMenge)
          End If
        End If
        'Bezugsmenge erstmals wird invers(Unterteile) behandelt als immer 1*1*1*1 usw. wenn bezug auf Position, die neu ermittelte Menge 1*(Stkmenge) ermitteln
        If (bMengeVon And BMengeVonEnum.Position) > 0 Then
          Dim [structure] As List(Of DataRow) = GetStructureRows(dr, dtParentChild, col)
          For Each item As DataRow In [structure]
            If IsNumeric(item(col.BMengeTmp).ToString) Then
              bMengeCount = bMengeCount * CLng(item(col.BMengeTmp).ToString)
            End If
          Next
        End If
        ' In SOLIDWORKS mode, position lines are scaled by the multiplier and part lines keep
        ' their per-level quantity. Other line types get no output. Non-numeric quantities are set
        ' to 1 first.
        If QuantityType = QuantityTypeEnum.SwxQuantity Then
          Select Case dr.Item(col.Zeilentyp).ToString
            Case erp.Positionsdaten.TypeName
              If Not IsNumeric(dr.Item(col.MengeTmp).ToString) Then
                dr.Item(col.MengeTmp) = "1"
              End If
              ' MengeTmp holds text, so this product depends on late-bound conversion of the
              ' numeric string.
              dr.Item(col.MengeAusgabeTmp) = (dr.Item(col.MengeTmp) * bMengeCount).ToString
            Case erp.Teiledaten.TypeName
              If Not IsNumeric(dr.Item(col.MengeTmp).ToString) Then
                dr.Item(col.MengeTmp) = "1"
              End If
              dr.Item(col.MengeAusgabeTmp) = dr.Item(col.MengeTmp)
          End Select
        Else
          ' Total mode uses the cumulative quantity from QuantityCount for every row except
          ' project lines.
          If Not dr.Item(col.Zeilentyp).ToString.Equals(erp.Projektdaten.TypeName) Then
            dr.Item(col.MengeAusgabeTmp) = (dr.Item(col.MengeEbeneTmp) * bMengeCount).ToString
          End If
        End If
      End If

      ' The results go into the output columns. When no output column is configured,
      ' ColumnDefinition points these at the input Position and Menge columns.
      dr.Item(col.PositionAusgabe) = dr.Item(col.PosNrAusgabeTmp)
      dr.Item(col.MengeAusgabe) = dr.Item(col.MengeAusgabeTmp)
      ' The split position parts are written only when the XML file names columns for them.
      If Not String.IsNullOrEmpty(erp.ParentChild.PositionPosNr) Then
        dr.Item(col.PositionPosNr) = dr.Item(col.PosNrAusgabePosNrTmp)
      End If
      If Not String.IsNullOrEmpty(erp.ParentChild.PositionLfdNr) Then
        dr.Item(col.PositionLfdNr) = dr.Item(col.PosNrAusgabeLfdNrTmp)
      End If
    Next

    'SPEICHERN
    util.Write(dtMetaData, "MetaData", {col.Guid, col.DpsGuid}.ToList)
    ' Both tables go back through SQLUtil.Write with their listed column lists. For ParentChild
    ' the list combines task, parent, child, file name and configuration.
    util.Write(dtParentChild, "ParentChild", {col.Guid, col.DpsGuidParent, col.DpsGuidChild, col.Dateiname, col.Konfiguration}.ToList)
  End Sub

  ''' <summary>
  ''' Collects column names. The configurable ones come from the ERP XML file; the key names and the
  ''' Col_Tmp_ names, which Run adds to the ParentChild table, are fixed.
  ''' </summary>
  Private Class ColumnDefinition
    ''' <summary>
    ''' Der Positionsname.
    ''' </summary>
    Public Property Position As String
    ''' <summary>
    ''' Der Ausgabe-Positionsname.
    ''' </summary>
    Public Property PositionAusgabe As String
    ''' <summary>
    ''' Die Ausgabe-Laufende Nummer.
    ''' </summary>
    Public Property PositionPosNr As String
    ''' <summary>
    ''' Die Ausgabe-Lfd-Nr innerhalb der Pos.
    ''' </summary>
    Public Property PositionLfdNr As String
    ''' <summary>
    ''' Die Menge.
    ''' </summary>
    Public Property Menge As String
    ''' <summary>
    ''' Die Ausgabe-Menge.
    ''' </summary>
    Public Property MengeAusgabe As String

    Public Property Dateiname As String
    Public Property Konfiguration As String

    Public Property DateitypSwx As String

    Public Property PNummer As String
    Public Property PMenge As String
    Public Property Datum As String
    Public Property Zeilentyp As String

    Public Sub New(erp As ErpXml)
      Me.Dateiname = erp.ParentChild.Dateiname
      Me.Konfiguration = erp.ParentChild.Konfiguration
      Me.DateitypSwx = erp.MetaData.DateitypSwx

      Me.PNummer = erp.MetaData.PNummer
      ' PMenge takes the reference-quantity column name from the metadata settings.
      Me.PMenge = erp.MetaData.BMenge
      Me.Datum = erp.MetaData.Datum

      Me.Position = erp.ParentChild.Position
      Me.PositionAusgabe = erp.ParentChild.PositionAusgabe
      ' Without configured output columns, the computed positions and quantities are written over
      ' the input Position and Menge columns.
      If String.IsNullOrEmpty(Me.PositionAusgabe) Then
        Me.PositionAusgabe = erp.ParentChild.Position
      End If
      Me.PositionPosNr = erp.ParentChild.PositionPosNr
      Me.PositionLfdNr = erp.ParentChild.PositionLfdNr
      Me.Menge = erp.ParentChild.Menge
      Me.MengeAusgabe = erp.ParentChild.MengeAusgabe
      If String.IsNullOrEmpty(Me.MengeAusgabe) Then
        Me.MengeAusgabe = erp.ParentChild.Menge
      End If
      Me.Zeilentyp = erp.ParentChild.Zeilentyp
    End Sub
    ''' <summary>
    ''' Fixed key column names used for filtering, joining and writing, independent of the XML file.
    ''' </summary>
    Public ReadOnly Property Guid As String = "GUID"
    Public ReadOnly Property DpsGuid As String = "DPSGUID"
    Public ReadOnly Property DpsGuidParent As String = "DPSGUIDParent"
    Public ReadOnly Property DpsGuidChild As String = "DPSGUIDChild"

    Public ReadOnly Property PosNrTmp As String = "Col_Tmp_PosNr"
    Public ReadOnly Property PosNrDatTmp As String = "Col_Tmp_PosNrDat"
    Public ReadOnly Property PosNrAusgabeTmp As String = "Col_Tmp_PosNrAusgabe"
    Public ReadOnly Property PosNrAusgabePosNrTmp As String = "Col_Tmp_PosNrAusgabePosNr"
    Public ReadOnly Property PosNrAusgabeLfdNrTmp As String = "Col_Tmp_PosNrAusgabeLfdNr"
    Public ReadOnly Property MengeTmp As String = "Col_Tmp_Menge"
    Public ReadOnly Property MengeEbeneTmp As String = "Col_Tmp_MengeEbene"
    Public ReadOnly Property MengeAusgabeTmp As String = "Col_Tmp_MengeAusgabe"
    Public ReadOnly Property StuecklistentypTmp As String = "Col_Tmp_Stuecklistentyp"
    Public ReadOnly Property BMengeTmp As String = "Col_Tmp_BMenge"
  End Class

  ''' <summary>
  ''' Multiplies the row's quantity by its parent row's cumulative quantity, stopping at rows
  ''' directly under the main document. Menge 2 under a row with Menge 3 whose parent is the main
  ''' gives 6. Non-numeric quantities count as 1, and a missing parent row ends the product.
  ''' Ancestors' results are stored in MengeEbeneTmp, so shared ancestors are computed once.
  ''' </summary>
  Private Function QuantityCount(dtParentChild As DataTable, row As DataRow, qt As QuantityTypeEnum, mainDpsGuid As String, col As ColumnDefinition, Optional level As Integer = 0) As Long
    Dim result As Long = 1
    If IsNumeric(row(col.MengeTmp).ToString) Then result = CLng(row(col.MengeTmp).ToString)
    If Not row(col.DpsGuidParent).ToString.Equals(mainDpsGuid, StringComparison.OrdinalIgnoreCase) Then
      Dim rowParentChild = dtParentChild.Rows.Cast(Of DataRow).
        Where(Function(r) r(col.DpsGuidChild).ToString.Equals(row(col.DpsGuidParent).ToString, StringComparison.OrdinalIgnoreCase)).FirstOrDefault
      If rowParentChild IsNot Nothing Then
        If IsDBNull(rowParentChild(col.MengeEbeneTmp)) Then
          rowParentChild(col.MengeEbeneTmp) = QuantityCount(dtParentChild, rowParentChild, qt, mainDpsGuid, col, level + 1)
        End If
        result = CLng(result * rowParentChild(col.MengeEbeneTmp))
      End If
    End If
    Return result
  End Function

  ''' <summary>
  ''' Compares the lowercased text with the lowercased enum names, so only Position and Komponente
  ''' are recognised. Any other text returns the default.
  ''' </summary>
  Private Function GetStucklistenTyp(valueMetaData As String, Optional defaultValue As StuecklistentypEnum = StuecklistentypEnum.Projekt) As StuecklistentypEnum
    Dim result As StuecklistentypEnum = defaultValue
    Select Case valueMetaData.ToLower
      Case StuecklistentypEnum.Position.ToString.ToLower
        result = StuecklistentypEnum.Position
      Case StuecklistentypEnum.Komponente.ToString.ToLower
        result = StuecklistentypEnum.Komponente
    End Select
    Return result
  End Function

  ''' <summary>
  ''' Builds the chain from a row up to the root. It starts with the row itself, then adds the first
  ''' row whose child guid equals the current parent guid (case-insensitive), until none exists. The
  ''' list runs leaf to root, which the structure pass walks backwards.
  ''' </summary>
  Private Function GetStructureRows(pc As DataRow, dtParentChild As DataTable, col As ColumnDefinition) As List(Of DataRow)
    Dim rows As New List(Of DataRow)
    Dim child = pc
    Do
      rows.Add(child)
      Dim n As DataRow = dtParentChild.Rows.Cast(Of DataRow).Where(Function(r) r.Item(col.DpsGuidChild).ToString.Equals(child.Item(col.DpsGuidParent).ToString, StringComparison.OrdinalIgnoreCase)).FirstOrDefault
      If n Is Nothing Then
        Exit Do
      Else
        child = n
      End If
    Loop
    Return rows
  End Function

  ''' <summary>
  ''' Bestimmung des Stücklistentyps
  ''' </summary>
  Private Enum StuecklistentypEnum
    ''' <summary>
    ''' The numeric order Projekt &lt; Position &lt; Komponente is what the structure pass compares.
    ''' NotSet is 0 and sits below all three.
    ''' </summary>
    NotSet = 0
    Projekt = 1
    Position = 2
    Komponente = 3
  End Enum

  ''' <summary>
  ''' Matches the numeric file type read from metadata: Part is 1 and Assembly takes 2 implicitly.
  ''' </summary>
  Private Enum ModelType
    Part = 1
    Assembly
  End Enum

  ''' <summary>
  ''' Only SwxQuantity is tested by value, so any other value takes the total-quantity path.
  ''' </summary>
  Public Enum QuantityTypeEnum
    <Description("ErpPreprocessor_QuantityTypeEnum_TotalQuantity")>
    TotalQuantity = 1
    <Description("ErpPreprocessor_QuantityTypeEnum_SwxBom")>
    SwxQuantity = 3
  End Enum

  ''' <summary>
  ''' Used as bit flags: ProjektUndPosition (3) contains both Projekt (1) and Position (2), which
  ''' the And tests rely on.
  ''' </summary>
  Private Enum BMengeVonEnum
    Projekt = 1
    Position = 2
    ProjektUndPosition = 3
  End Enum

End Class
