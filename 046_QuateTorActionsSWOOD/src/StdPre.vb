' Prepares one task's MetaData and ParentChild rows for export. It reads them from the SQL
' datasource by task GUID and finds the single root document. It then inserts synthetic project,
' position and part rows, works out output position numbers, row types and quantities in temporary
' columns, and copies the results into the configured output columns. After that it normalises
' edge-corner codes, edge order and part dimensions, deletes the task's rows and inserts the
' edited tables again. Run drives the flow; QuantityCount, GetStructureRows and GetChildRows walk
' the tree through the DPSGUIDParent/DPSGUIDChild links, while ColumnDefinition supplies the
' column names. The steps depend on their order: temporary columns are seeded first, synthetic
' rows are added before numbering, and numbering sets Zeilentyp before the quantity and output
' steps read it.
Imports System.ComponentModel
Imports QuateTor.Actions.SWOOD.ERP
Imports QuateTor.Actions.SWOOD.ERP.StdXml
Imports QuateTor.Interfaces

''' <summary>
''' Registers the action under a fixed GUID, with resource keys for its title, description and
''' category; sub-actions and the timeout are turned off.
''' </summary>
<ActionAttribute("{9DFA9871-06B7-4983-88A7-6E4DE08AB879}", Name:="StdPreprocessor", Title:="StdPre_Title", Description:="StdPre_Description", Category:="Global_Category_SwoodExportPre", Position:=1, AllowSubAction:=False, UseTimeout:=False)>
Public Class StdPre
    Implements IAction

#Region "Types/Enumerations"
    ''' <summary>
    ''' Run casts the numeric DateitypSwx of the root metadata row to this enum and rejects any
    ''' value other than 1 or 2.
    ''' </summary>
    Private Enum ModelType
        Part = 1
        Assembly = 2
    End Enum

    ''' <summary>
    ''' Selects which computed quantity Run copies into MengeAusgabe. The numeric values do not
    ''' follow declaration order (SwxQuantity is 3 but listed second), so code compares by member
    ''' and not by number. The Description attributes hold resource keys rather than display text.
    ''' </summary>
    Enum QuantityTypeEnum
        <Description("StdPre_QuantityTypeEnum_TotalQuantity")>
        TotalQuantity = 1
        <Description("StdPre_QuantityTypeEnum_SwxBom")>
        SwxQuantity = 3
        <Description("StdPre_QuantityTypeEnum_StructuralQuantitySecondLevel")>
        StructuralQuantitySecondLevel = 2
        <Description("StdPre_QuantityTypeEnum_StructuralQuantityThirdLevel")>
        StructuralQuantityThirdLevel = 4
    End Enum

    ''' <summary>
    ''' The numeric order matters: the structure pass compares these values with &lt;=, so Projekt
    ''' (1) ranks above Position (2), which ranks above Komponente (3). NotSet only seeds the
    ''' temporary column before a real type is assigned.
    ''' </summary>
    Friend Enum StuecklistentypEnum
        NotSet = 0
        Projekt = 1
        Position = 2
        Komponente = 3
    End Enum

    ''' <summary>
    ''' Used as bit flags: ProjektUndPosition (3) has both the Projekt (1) bit and the Position (2)
    ''' bit, so the (value And flag) &gt; 0 tests in Run hold for either flag.
    ''' </summary>
    Private Enum BMengeVonEnum
        Projekt = 1
        Position = 2
        ProjektUndPosition = 3
    End Enum

    ''' <summary>
    ''' Bundles every column name Run needs: fixed GUID column names, the field descriptors the XML
    ''' control file gives for MetaData and ParentChild, and the names of the temporary working
    ''' columns.
    ''' </summary>
    Private Class ColumnDefinition
        ''' <summary>
        ''' Keeps the control file's descriptors; each descriptor member exposes a .Field string
        ''' that names the real table column.
        ''' </summary>
        Sub New(erp As IStdXml)
            Me.MetaData = erp.MetaData
            Me.ParentChild = erp.ParentChild
        End Sub

        Property MetaData As IXmlMetaData
        Property ParentChild As IXmlParentChild

        ''' <summary>
        ''' Fixed column names, used directly in SQL, joins and RowFilter expressions, independent
        ''' of the control file.
        ''' </summary>
        ReadOnly Property [Guid] As String = "GUID"
        ReadOnly Property SolrotiaGuid As String = "DPSGUID"
        ReadOnly Property SolrotiaGuidParent As String = "DPSGUIDParent"
        ReadOnly Property SolrotiaGuidChild As String = "DPSGUIDChild"

        ''' <summary>
        ''' Names of working columns that Run adds to both ParentChild tables; the ...Ebene columns
        ''' cache per-level quantity products, and the plain ones hold the final string results.
        ''' </summary>
        Class TmpColumns
            ReadOnly Property PosNr As String = "Col_Tmp_PosNr"
            ReadOnly Property PosNrDat As String = "Col_Tmp_PosNrDat"
            ReadOnly Property PosNrAusgabe As String = "Col_Tmp_PosNrAusgabe"
            ReadOnly Property PosNrAusgabePosNr As String = "Col_Tmp_PosNrAusgabePosNr"
            ReadOnly Property PosNrAusgabeLfdNr As String = "Col_Tmp_PosNrAusgabeLfdNr"
            ReadOnly Property Menge As String = "Col_Tmp_Menge"
            ReadOnly Property Stuecklistentyp As String = "Col_Tmp_Stuecklistentyp"
            ReadOnly Property BMenge As String = "Col_Tmp_BMenge"
            ReadOnly Property MengeSwxEbene As String = "Col_Tmp_MengeSwxEbene"
            ReadOnly Property MengeSwx As String = "Col_Tmp_MengeSwxAusgabe"
            ReadOnly Property GesamtMengeEbene As String = "Col_Tmp_GesamtMengeEbene"
            ReadOnly Property GesamtMenge As String = "Col_Tmp_GesamtMenge"
            ReadOnly Property Menge2teEbene As String = "Col_Tmp_Menge2teEbene"
            ReadOnly Property Menge2teEbeneEbene As String = "Col_Tmp_Menge2teEbeneEbene"
            ReadOnly Property Menge3teEbene As String = "Col_Tmp_Menge3teEbene"
            ReadOnly Property Menge3teEbeneEbene As String = "Col_Tmp_Menge3teEbeneEbene"
        End Class
        ''' <summary>
        ''' One shared instance, so every caller sees the same temporary names.
        ''' </summary>
        ReadOnly Property Tmp As New TmpColumns
    End Class

#End Region

#Region "Properties"

    ''' <summary>
    ''' Resolved through the run context's variables; an empty result stops Run before any database
    ''' access.
    ''' </summary>
    <CategoryOrderAttribute("Global_Category_Input", 1),
        DisplayName("Global_SolrotiaTaksId_DisplayName"),
        Description("Global_SolrotiaTaksId_Import_Description"),
        PropertyOrder(1),
        Required(),
        Variable(False)>
    Public Property SolrotiaTaskId As String = "%GUID%"

    ''' <summary>
    ''' Path to the XML control file; it is resolved through variables and completed by the context
    ''' before StdXml loads it.
    ''' </summary>
    <CategoryOrderAttribute("Global_Category_Input", 1),
     DisplayName("Global_XmlControlFile_DisplayName"),
     Description("Global_XmlControlFile_Description"),
     PropertyOrder(2),
     Required(),
     FileAttribute(FileAttribute.FileDialog.OpenFileDialog, "Global_XmlControlFile_DialogTitle", "Global_XmlControlFile_DialogFilter"),
     Variable(False),
     SyntaxEditor(SyntaxEditorAttribute.SyntaxType.Xml, SyntaxEditorAttribute.IoType.Input, False, "Global_XmlControlFile_DisplayName", "Global_XmlControlFile_DialogTitle", "Global_XmlControlFile_DialogFilter")>
    Public Property XmlFile As String = "OW.xml"

    ''' <summary>
    ''' Decides which of the four computed quantities ends up in the ParentChild MengeAusgabe
    ''' column.
    ''' </summary>
    <CategoryOrderAttribute("Global_Category_Options", 2),
       DisplayName("StdPre_QuantityType_DisplayName"),
       Description("StdPre_QuantityType_Description"),
       PropertyOrder(2)>
    Public Property QuantityType As QuantityTypeEnum = QuantityTypeEnum.SwxQuantity

    ''' <summary>
    ''' Only consulted when the root's Stuecklistentyp is Projekt; False then forces the model count
    ''' to 1, so the root's BMenge does not multiply quantities.
    ''' </summary>
    <CategoryOrderAttribute("Global_Category_Options", 2),
       DisplayName("StdPre_PaQuantity_DisplayName"),
       Description("StdPre_PaQuantity_Description"),
       PropertyOrder(3)>
    Public Property PaQuantity As Boolean = True

    ''' <summary>
    ''' When True, each undotted position row that has no non-marker children gets a synthetic part
    ''' row numbered "&lt;PosNr&gt;.1".
    ''' </summary>
    <CategoryOrderAttribute("Global_Category_Options", 2),
       DisplayName("StdPre_PartLines_DisplayName"),
       Description("StdPre_PartLines_Description"),
       DefaultValue(True),
       PropertyOrder(4)>
    Public Property PartLines As Boolean = True

    ''' <summary>
    ''' Name of a context variable that must hold a datasource dictionary accepted by
    ''' SqlUtil.CheckDatasource.
    ''' </summary>
    <CategoryOrderAttribute("Global_Category_Datasource", 3),
      DisplayName("Global_Datasource_DisplayName"),
      Description("Global_Datasource_Description"),
      DefaultValue("Global_Datasource_DefaultValue"),
      PropertyOrder(1),
      Required(),
      Variable(True)>
    Public Property Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue

#End Region

#Region "Methods"

    ''' <summary>
    ''' Performs the whole preprocessing for one task and writes the result back by replacing the
    ''' task's rows in MetaData and ParentChild.
    ''' </summary>
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Dim taskId = context.Variable.Resolve(SolrotiaTaskId)
        If String.IsNullOrEmpty(taskId) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDpsTaksId)
        ' Variables in the control file name are resolved first; PathCompletion then turns the
        ' result into the path StdXml loads.
        Dim xmlIn = context.PathCompletion(context.Variable.Resolve(XmlFile))

        If String.IsNullOrEmpty(XmlFile) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_XmlControlFileMustBeSubmitted)
        If String.IsNullOrEmpty(xmlIn) Then Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoXmlControlFileInVariable, XmlFile))
        Dim ds As Dictionary(Of String, Object) = Nothing
        ' The datasource is read as a dictionary variable, not as a string, and is validated
        ' before SqlUtil uses it.
        ds = context.Variable.Get(Datasource)
        If ds Is Nothing OrElse Not SqlUtil.CheckDatasource(ds) Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Datasource))
        End If

        Dim sql As New SqlUtil(ds)

        ' Loads the "Standardparameter" section of the control file; CheckParametersExistsForPre
        ' must pass before any field names are used.
        Dim erp As IStdXml = New StdXml(xmlIn, "Standardparameter")
        erp.CheckParametersExistsForPre()
        Dim col As New ColumnDefinition(erp)

        ' Apostrophes are doubled so the task id can be embedded as a SQL string literal in the
        ' reads and deletes below.
        Dim taskIdSql As String = taskId.Replace("'", "''")

        Dim meta As DataTable = sql.Read($"SELECT * FROM MetaData WHERE {col.Guid}='{taskIdSql}'", False)
        Dim parent As DataTable = sql.Read($"SELECT * FROM ParentChild WHERE {col.Guid}='{taskIdSql}'", False)
        ' WHERE 1=0 returns no rows, only the table schema; these empty tables receive the final
        ' rows for the bulk insert.
        Dim metaIns As DataTable = sql.Read("SELECT * FROM MetaData WHERE 1=0", False)
        Dim parentIns As DataTable = sql.Read("SELECT * FROM ParentChild WHERE 1=0", False)

        ' Checks the read tables against the control file's column list before any field is
        ' accessed by name.
        erp.CheckColumnsExistsForPre(meta, parent)

        ' The root document is a DPSGUIDParent that never occurs as a DPSGUIDChild, ignoring rows
        ' whose Attribute01 is "<SWOOD-XML>". Example: with links A→B and B→C only A qualifies, so
        ' ids = {A}. Zero or several candidates abort the run.
        Dim ids = (From r As DataRow In parent.Rows
                   Where Not (From r2 As DataRow In parent.Rows Select r2(col.SolrotiaGuidChild)).Contains(r(col.SolrotiaGuidParent)) AndAlso Not r("Attribute01").ToString.Equals("<SWOOD-XML>")
                   Select r(col.SolrotiaGuidParent)).Distinct().ToList()
        If ids.Count = 0 Then Throw New ApplicationException("Kein Hauptdokument gefunden.")
        If ids.Count > 1 Then Throw New ApplicationException("Mehr als ein Hauptdokument gefunden.")

        ' Both views are reused: later steps reassign RowFilter over and over to look up parents,
        ' children and metadata.
        Dim metaView As New DataView(meta)
        Dim parentView As New DataView(parent)

        metaView.RowFilter = $"{col.SolrotiaGuid}='{ids.First()}'"
        If metaView.Count = 0 Then Throw New ApplicationException("Hauptdokument in Metadaten nicht gefunden.")
        Dim mainRow = metaView.Item(0).Row
        ' Val turns a non-numeric type into 0, which the range check further down rejects.
        Dim docType As ModelType = CType(CInt(Val(mainRow(col.MetaData.DateitypSwx.Field).ToString)), ModelType)
        Dim modelCount = mainRow(col.MetaData.BMenge.Field).ToString()

        ' A missing or zero BMenge on the root counts as one model.
        If String.IsNullOrEmpty(modelCount) OrElse modelCount = "0" Then modelCount = "1"

        ' Unrecognised values default to Projekt for the root. A Komponente root always counts as
        ' one model, and a Projekt root does too when PaQuantity is False.
        Dim mainLstType As StuecklistentypEnum = GetStucklistenTyp(mainRow(col.MetaData.Stuecklistentyp.Field).ToString, StuecklistentypEnum.Projekt)
        If mainLstType = StuecklistentypEnum.Komponente Then
            modelCount = "1"
        ElseIf mainLstType = StuecklistentypEnum.Projekt Then
            If Not PaQuantity Then
                modelCount = "1"
            End If
        End If

        ' The Stuecklistenexplorer flag counts as set only for the exact text "1".
        Dim stueckListenExplorer As Boolean = mainRow(col.MetaData.Stuecklistenexplorer.Field).ToString.Equals("1")

        Dim bMengeVon As BMengeVonEnum = BMengeVonEnum.Projekt

        ' "PJ", "PA" and every unlisted code keep the default Projekt; the comparison is
        ' case-insensitive through ToUpper.
        Select Case mainRow(col.MetaData.BMengeVon.Field).ToString.ToUpper
            Case "PJ", "PA"
            Case "P"
                bMengeVon = BMengeVonEnum.Position
            Case "PJP", "PAP"
                bMengeVon = BMengeVonEnum.ProjektUndPosition
        End Select

        ' An assembly whose own type is Position takes its quantity basis from the project only.
        If docType = ModelType.Assembly AndAlso mainLstType = StuecklistentypEnum.Position Then
            bMengeVon = BMengeVonEnum.Projekt
        End If


        ' Dots in PNummer are replaced by a placeholder so later splits of output numbers at "."
        ' ignore them; the placeholder becomes a dot again near the end of Run. An empty PNummer
        ' becomes "1".
        Dim pNummer As String = mainRow(col.MetaData.PNummer.Field).ToString.Trim().Replace(".", "{" & ChrW(1) & "}")
        If String.IsNullOrEmpty(pNummer) Then pNummer = "1"

        Dim mainDateiname As String = mainRow(col.MetaData.Dateiname.Field).ToString
        Dim mainKonfiguration As String = mainRow(col.MetaData.Konfiguration.Field).ToString
        Dim mainZuschnittselement As String = mainRow(col.MetaData.Zuschnittselement.Field).ToString
        ' The root's DPSGUID; the synthetic rows below point to it, and QuantityCount and the
        ' PosNrDat step stop climbing when they reach it.
        Dim mainSolrotiaGuidChild As String = mainRow(col.SolrotiaGuid).ToString()

        ' Only Part (1) and Assembly (2) are handled by the model-type switch below.
        If docType < ModelType.Part OrElse docType > ModelType.Assembly Then
            Throw New ApplicationException($"Dateityp SOLIDWORKS ({col.MetaData.DateitypSwx.Field}) ist nicht 1 oder 2")
        End If

        ' The ...Ebene columns are Double so DBNull can mark a level value that is not computed
        ' yet; the others hold strings or the list type.
        Dim tmpColumns As New Dictionary(Of String, Type) From {
            {col.Tmp.PosNr, GetType(String)},
            {col.Tmp.PosNrDat, GetType(String)},
            {col.Tmp.PosNrAusgabe, GetType(String)},
            {col.Tmp.PosNrAusgabePosNr, GetType(String)},
            {col.Tmp.PosNrAusgabeLfdNr, GetType(String)},
            {col.Tmp.Menge, GetType(String)},
            {col.Tmp.MengeSwxEbene, GetType(Double)},
            {col.Tmp.MengeSwx, GetType(String)},
            {col.Tmp.Stuecklistentyp, GetType(StuecklistentypEnum)},
            {col.Tmp.BMenge, GetType(String)},
            {col.Tmp.GesamtMengeEbene, GetType(Double)},
            {col.Tmp.GesamtMenge, GetType(String)},
            {col.Tmp.Menge2teEbeneEbene, GetType(Double)},
            {col.Tmp.Menge2teEbene, GetType(String)},
            {col.Tmp.Menge3teEbeneEbene, GetType(Double)},
            {col.Tmp.Menge3teEbene, GetType(String)}
        }
        ' Adding the same columns to parentIns keeps column count and order equal, so the
        ' ItemArray copy at the end lines up.
        For Each c In tmpColumns
            parent.Columns.Add(c.Key, c.Value)
            parentIns.Columns.Add(c.Key, c.Value)
        Next

        ' Pairs each ParentChild row with the metadata row of its child (same GUID, DPSGUIDChild =
        ' DPSGUID). The query is deferred, so each enumeration of it (or of output and
        ' allMetadatas) rebuilds the pairs and includes rows added in the meantime.
        Dim metadatas = From pc As DataRow In parent.Rows
                        Join md As DataRow In meta.Rows On pc("GUID") Equals md("GUID") And pc("DPSGUIDChild") Equals md("DPSGUID")
                        Select pc, md

        Dim output = From a In metadatas
                     Where Not a.pc("Attribute01").ToString.Equals("<SWOOD-XML>")
                     Select New StdXml.MetaDataParentChild(a.md, a.pc)

        Dim allMetadatas = From pc As DataRow In parent.Rows
                           Join md As DataRow In meta.Rows On pc("GUID") Equals md("GUID") And pc("DPSGUIDChild") Equals md("DPSGUID")
                           Select New StdXml.MetaDataParentChild(md, pc)

        ' Seeds the temporary columns of every non-marker row that has metadata.
        For Each row In output
            row.pc(col.Tmp.Menge) = row.pc(col.ParentChild.Menge.Field).ToString

            ' With the explorer flag set and a MengeManuell field configured, a numeric manual
            ' quantity replaces the ParentChild Menge.
            If stueckListenExplorer AndAlso Not String.IsNullOrEmpty(col.MetaData.MengeManuell.Field) Then
                Dim menge As String = row(col.MetaData.MengeManuell, "")
                If Not String.IsNullOrEmpty(menge) AndAlso IsNumeric(menge) Then
                    row.pc(col.Tmp.Menge) = menge
                End If
            End If

            row.pc(col.Tmp.PosNr) = row.pc(col.ParentChild.Position.Field).ToString
            row.pc(col.Tmp.Stuecklistentyp) = StuecklistentypEnum.NotSet
            ' Rows default to Komponente when their metadata value is not recognised, unlike the
            ' root, which defaults to Projekt.
            row.pc(col.Tmp.Stuecklistentyp) = GetStucklistenTyp(row.md(col.MetaData.Stuecklistentyp.Field).ToString, StuecklistentypEnum.Komponente)

            ' A non-numeric BMenge becomes "1" so the later multiplications have a factor.
            If IsNumeric(row.md(col.MetaData.BMenge.Field).ToString) Then
                'SWOOD Projekt Kopfdaten.BMENGE -> PART Projekt.XML.BZAHLEN/BCUTTED (Projekt)
                row.pc(col.Tmp.BMenge) = row.md(col.MetaData.BMenge.Field).ToString
            Else
                row.pc(col.Tmp.BMenge) = "1"
            End If
        Next

        ' Runs for Position and ProjektUndPosition: 2 And 2 = 2 and 3 And 2 = 2, while Projekt
        ' gives 1 And 2 = 0.
        If (bMengeVon And BMengeVonEnum.Position) > 0 Then

            ' Type rules are enforced down each path from its top row to the current row.
            For Each row In (From r As DataRow In parent.Rows Where Not r("Attribute01").ToString.Equals("<SWOOD-XML>"))

                Dim stlTypCurrent = mainLstType
                Dim structureRows = GetStructureRows(row, parent, col)
                ' GetStructureRows puts the row at index 0 and its topmost ancestor last, so
                ' counting down walks from the top toward the row.
                For i = structureRows.Count - 1 To 0 Step -1
                    Dim row2 = structureRows(i)
                    Dim stlTypRow As StuecklistentypEnum = row2(col.Tmp.Stuecklistentyp)
                    ' A row whose type is not below the type above it becomes Komponente. Example:
                    ' root Projekt (1), ancestor Position (2) stays, and a child also marked
                    ' Position (2 <= 2) turns into Komponente.
                    If stlTypRow <> StuecklistentypEnum.Komponente AndAlso stlTypRow <= stlTypCurrent Then
                        'Komponente ist jeweils nächst höher
                        stlTypRow = StuecklistentypEnum.Komponente
                        row2(col.Tmp.Stuecklistentyp) = stlTypRow
                    End If

                    If stlTypRow = StuecklistentypEnum.Komponente Then
                        ' Komponente rows contribute factor 1; other rows keep a numeric non-zero
                        ' BMenge or fall back to "1".
                        row2(col.Tmp.BMenge) = "1"
                    Else
                        If Not IsNumeric(row2(col.Tmp.BMenge).ToString) OrElse row2(col.Tmp.BMenge).ToString.Equals("0") Then
                            row2(col.Tmp.BMenge) = "1"
                        End If
                    End If

                    stlTypCurrent = stlTypRow
                Next
            Next

        End If

        Select Case docType
            Case ModelType.Part
                ' Part model: a new GUID serves as a synthetic project parent above the root
                ' document, and the root's metadata is copied under that GUID so the join finds
                ' it.
                Dim id = Guid.NewGuid()
                Dim solrotiaGuidParent = id.ToString()

                Dim rowPC As DataRow = parent.NewRow()
                rowPC(col.Guid) = taskId
                rowPC(col.SolrotiaGuidParent) = solrotiaGuidParent
                rowPC(col.SolrotiaGuidChild) = mainSolrotiaGuidChild
                rowPC(col.ParentChild.Dateiname.Field) = mainDateiname
                rowPC(col.ParentChild.Konfiguration.Field) = mainKonfiguration
                rowPC(col.ParentChild.Zuschnittselement.Field) = mainZuschnittselement
                rowPC(col.ParentChild.Zeilentyp.Field) = erp.ZeilentypProjektdaten
                parent.Rows.Add(rowPC)

                Dim rowMD As DataRow = meta.NewRow()
                For Each c As DataColumn In meta.Columns
                    ' Copies every metadata column of the root; only DPSGUID is replaced
                    ' afterwards.
                    rowMD(c.ColumnName) = mainRow(c.ColumnName)
                Next
                rowMD(col.SolrotiaGuid) = solrotiaGuidParent
                meta.Rows.Add(rowMD)

                If PartLines Then
                    ' Candidates are rows with a non-empty, undotted PosNr; the synthetic project
                    ' row has no PosNr and so is skipped.
                    Dim part = (From pc As DataRow In parent.Rows
                                Where Not String.IsNullOrEmpty(pc(col.Tmp.PosNr).ToString) AndAlso Not pc(col.Tmp.PosNr).ToString.Contains(".") AndAlso Not pc("Attribute01").ToString.Equals("<SWOOD-XML>")
                                Select pc).ToList()

                    For Each row In part
                        ' A part row is added only when the position has no children apart from
                        ' marker rows.
                        parentView.RowFilter = $"{col.SolrotiaGuidParent}='{row(col.SolrotiaGuidChild)}' AND ISNULL({CParentChildSwoodXmlAttribute},'')<>'{CParentChildSwoodXmlValue}'"

                        If parentView.Count = 0 Then

                            id = Guid.NewGuid()
                            Dim solrotiaGuidP = id.ToString()

                            ' The new part row hangs under the position, is numbered "<PosNr>.1"
                            ' with quantity and BMenge "1", and is flagged as a new part line.
                            ' Example: PosNr "4" gets the child "4.1".
                            Dim row2 = parent.NewRow()
                            row2(col.Guid) = taskId
                            row2(col.SolrotiaGuidParent) = row(col.SolrotiaGuidChild).ToString()
                            row2(col.SolrotiaGuidChild) = solrotiaGuidP
                            row2(col.ParentChild.Dateiname.Field) = row(col.ParentChild.Dateiname.Field)
                            row2(col.ParentChild.Konfiguration.Field) = row(col.ParentChild.Konfiguration.Field)
                            row2(col.ParentChild.Zuschnittselement.Field) = row(col.ParentChild.Zuschnittselement.Field)
                            row2(col.Tmp.PosNr) = row(col.Tmp.PosNr).ToString() & ".1"
                            row2(col.Tmp.Menge) = "1"
                            row2(col.Tmp.BMenge) = "1"
                            row2(col.ParentChild.TeilzeileNeu.Field) = "1"
                            parent.Rows.Add(row2)

                            Dim row3 = meta.NewRow()
                            ' The part row takes a copy of the position's metadata, taking the
                            ' first metadata row that matches the position's DPSGUIDChild, under
                            ' the new GUID.
                            metaView.RowFilter = $"{col.SolrotiaGuid}='{row(col.SolrotiaGuidChild)}'"
                            For Each c As DataColumn In meta.Columns
                                row3(c.ColumnName) = metaView.Item(0)(c.ColumnName)
                            Next
                            row3(col.SolrotiaGuid) = solrotiaGuidP
                            meta.Rows.Add(row3)

                            ' Marker rows that hung under the position are moved under the new
                            ' part row so they stay with the part.
                            parentView.RowFilter = $"{col.SolrotiaGuidParent}='{row(col.SolrotiaGuidChild)}' AND {CParentChildSwoodXmlAttribute}='{CParentChildSwoodXmlValue}'"
                            For Each rowView As DataRowView In parentView
                                rowView(col.SolrotiaGuidParent) = solrotiaGuidP
                            Next

                        End If

                    Next

                End If

                'Komponenten Typ nur bei BMengeVon=Projekt

                Select Case mainLstType
                    ' With a Position root every non-marker row gets an output number here; rows
                    ' without PosNr count as "1".
                    Case StuecklistentypEnum.Position
                        For Each row In (From r As DataRow In parent.Rows Where Not r("Attribute01").ToString.Equals("<SWOOD-XML>"))

                            If String.IsNullOrEmpty(row(col.Tmp.PosNr).ToString) Then
                                row(col.Tmp.PosNr) = "1"
                            End If

                            row(col.Tmp.PosNrDat) = pNummer

                            ' Rows of the root file get pNummer, explorer rows keep their own
                            ' PosNr, and all others get pNummer.PosNr. Example: pNummer "12" and
                            ' PosNr "3" give "12.3".
                            If mainDateiname.Equals(row(col.ParentChild.Dateiname.Field).ToString, StringComparison.OrdinalIgnoreCase) Then
                                row(col.Tmp.PosNrAusgabe) = pNummer
                            ElseIf stueckListenExplorer Then
                                row(col.Tmp.PosNrAusgabe) = row(col.Tmp.PosNr).ToString()
                            Else
                                row(col.Tmp.PosNrAusgabe) = pNummer & "." & row(col.Tmp.PosNr).ToString()
                            End If

                        Next

                End Select


            Case ModelType.Assembly
                ' Assembly model: same synthetic project row and metadata copy as for a part.
                Dim id = Guid.NewGuid()
                Dim solrotiaGuidParent = id.ToString()

                Dim rowProject As DataRow = parent.NewRow()
                rowProject(col.Guid) = taskId
                rowProject(col.SolrotiaGuidParent) = solrotiaGuidParent
                rowProject(col.SolrotiaGuidChild) = mainSolrotiaGuidChild
                rowProject(col.ParentChild.Dateiname.Field) = mainDateiname
                rowProject(col.ParentChild.Konfiguration.Field) = mainKonfiguration
                rowProject(col.ParentChild.Zuschnittselement.Field) = mainZuschnittselement
                rowProject(col.ParentChild.Zeilentyp.Field) = erp.ZeilentypProjektdaten
                parent.Rows.Add(rowProject)

                Dim rowMetaData = meta.NewRow
                For Each c As DataColumn In meta.Columns
                    rowMetaData(c.ColumnName) = mainRow(c.ColumnName)
                Next
                rowMetaData(col.SolrotiaGuid) = solrotiaGuidParent
                meta.Rows.Add(rowMetaData)

                Select Case mainLstType
                    Case StuecklistentypEnum.Projekt,
                         StuecklistentypEnum.Komponente
                        If PartLines Then
                            ' Unlike the Part case, rows with an empty PosNr are not excluded
                            ' here. The values are collected into a list before rows are added, so
                            ' the loop does not see its own new rows.
                            Dim part = (From pc As DataRow In parent.Rows
                                        Join md As DataRow In meta.Rows On pc(col.Guid) Equals md(col.Guid) And pc(col.SolrotiaGuidChild) Equals md(col.SolrotiaGuid)
                                        Where Not pc(col.Tmp.PosNr).ToString.Contains(".") AndAlso Not pc("Attribute01").ToString.Equals("<SWOOD-XML>")
                                        Select solrotiaGuidChild = pc(col.SolrotiaGuidChild).ToString,
                                               dateiname = pc(col.ParentChild.Dateiname.Field).ToString,
                                               konfiguration = pc(col.ParentChild.Konfiguration.Field).ToString,
                                               zuschnittselement = pc(col.ParentChild.Zuschnittselement.Field).ToString,
                                               position = pc(col.Tmp.PosNr).ToString,
                                               BMengeTmp = pc(col.Tmp.BMenge).ToString,
                                               StuecklistentypTmp = pc(col.Tmp.Stuecklistentyp).ToString,
                                               metadata = md).ToList()
                            Dim parView As New DataView(parent)
                            For Each row In part
                                parentView.RowFilter = $"{col.SolrotiaGuidParent}='{row.solrotiaGuidChild}' AND ISNULL({CParentChildSwoodXmlAttribute},'')<>'{CParentChildSwoodXmlValue}'"

                                ' Adds the "<position>.1" part row only for rows without
                                ' non-marker children; it gets Zeilentyp Teiledaten and inherits
                                ' the row's temporary list type.
                                If parentView.Count = 0 Then
                                    id = Guid.NewGuid()
                                    Dim solrotiaGuidP = id.ToString()

                                    Dim rowP = parent.NewRow()
                                    rowP(col.Guid) = taskId
                                    rowP(col.SolrotiaGuidParent) = row.solrotiaGuidChild
                                    rowP(col.SolrotiaGuidChild) = solrotiaGuidP
                                    rowP(col.ParentChild.Dateiname.Field) = row.dateiname
                                    rowP(col.ParentChild.Konfiguration.Field) = row.konfiguration
                                    rowP(col.ParentChild.Zuschnittselement.Field) = row.zuschnittselement
                                    rowP(col.Tmp.PosNr) = row.position & ".1"
                                    rowP(col.Tmp.Menge) = "1"
                                    rowP(col.Tmp.BMenge) = "1"
                                    rowP(col.ParentChild.Zeilentyp.Field) = erp.ZeilentypTeiledaten
                                    rowP(col.Tmp.Stuecklistentyp) = row.StuecklistentypTmp
                                    rowP(col.ParentChild.TeilzeileNeu.Field) = "1"
                                    parent.Rows.Add(rowP)

                                    Dim rowM = meta.NewRow()
                                    For Each c As DataColumn In meta.Columns
                                        rowM(c.ColumnName) = row.metadata(c.ColumnName)
                                    Next
                                    rowM(col.SolrotiaGuid) = solrotiaGuidP
                                    meta.Rows.Add(rowM)

                                    ' A separate view is used to move marker children, so
                                    ' parentView keeps the filter that the row check used.
                                    parView.RowFilter = $"{col.SolrotiaGuidParent}='{row.solrotiaGuidChild}' AND {CParentChildSwoodXmlAttribute}='{CParentChildSwoodXmlValue}'"
                                    For Each rowView As DataRowView In parView
                                        rowView(col.SolrotiaGuidParent) = solrotiaGuidP
                                    Next
                                Else
                                    'gleichlautende Datensätze nur einmal übernehmen...
                                End If

                            Next
                        End If

                        ' Direct children of the root get their own PNummer as PosNrDat only when
                        ' typed Position; deeper rows always get it. Dots are replaced by the
                        ' placeholder, as with pNummer.
                        For Each row In output
                            If row.pc(col.SolrotiaGuidParent).ToString.Equals(mainSolrotiaGuidChild, StringComparison.OrdinalIgnoreCase) Then
                                If row.pc(col.Tmp.Stuecklistentyp) = StuecklistentypEnum.Position Then
                                    row.pc(col.Tmp.PosNrDat) = row.md(col.MetaData.PNummer.Field).ToString.Trim().Replace(".", "{" & ChrW(1) & "}")
                                End If
                            Else
                                'da DPSGUIDChild eindeutig ist
                                row.pc(col.Tmp.PosNrDat) = row.md(col.MetaData.PNummer.Field).ToString.Trim().Replace(".", "{" & ChrW(1) & "}")
                            End If
                        Next

                    ' A Position assembly gets an extra position row linking a new GUID to the
                    ' root document; the project row is redirected to point at it.
                    Case StuecklistentypEnum.Position

                        id = Guid.NewGuid()
                        Dim solrotiaGuidPos = id.ToString()

                        Dim rowPart = parent.NewRow()
                        rowPart(col.Guid) = taskId
                        rowPart(col.SolrotiaGuidParent) = solrotiaGuidPos
                        rowPart(col.SolrotiaGuidChild) = mainSolrotiaGuidChild
                        rowPart(col.ParentChild.Dateiname.Field) = mainDateiname
                        rowPart(col.ParentChild.Konfiguration.Field) = mainKonfiguration
                        rowPart(col.ParentChild.Zuschnittselement.Field) = mainZuschnittselement
                        rowPart(col.ParentChild.Zeilentyp.Field) = erp.ZeilentypPositionsdaten
                        parent.Rows.Add(rowPart)

                        rowProject(col.SolrotiaGuidChild) = solrotiaGuidPos

                        Dim rowMd = meta.NewRow()
                        For Each c As DataColumn In meta.Columns
                            ' The position row's metadata is also a copy of the root row, stored
                            ' under the position GUID.
                            rowMd(c.ColumnName) = mainRow(c.ColumnName)
                        Next
                        rowMd(col.SolrotiaGuid) = solrotiaGuidPos
                        meta.Rows.Add(rowMd)

                        ' Numbering follows the same rules as for a Position root part.
                        For Each row In (From r As DataRow In parent.Rows Where Not r("Attribute01").ToString.Equals("<SWOOD-XML>"))
                            If String.IsNullOrEmpty(row(col.Tmp.PosNr).ToString) Then
                                row(col.Tmp.PosNr) = "1"
                            End If

                            row(col.Tmp.PosNrDat) = pNummer

                            If mainDateiname.Equals(row(col.ParentChild.Dateiname.Field).ToString, StringComparison.OrdinalIgnoreCase) Then
                                row(col.Tmp.PosNrAusgabe) = pNummer
                            ElseIf stueckListenExplorer Then
                                row(col.Tmp.PosNrAusgabe) = row(col.Tmp.PosNr).ToString()
                            Else
                                row(col.Tmp.PosNrAusgabe) = pNummer & "." & row(col.Tmp.PosNr).ToString()
                            End If
                        Next

                End Select

        End Select


        ' Main pass over all non-marker rows, including every synthetic row: it fixes output
        ' numbers, row types and quantities and fills the ParentChild output columns.
        For Each row In (From r As DataRow In parent.Rows Where Not r("Attribute01").ToString.Equals("<SWOOD-XML>"))

            ' The project row of the root file loses its number. Its level columns are cleared so
            ' they are recomputed below, starting from a Menge of 1.
            If row(col.ParentChild.Dateiname.Field).ToString.Equals(mainDateiname, StringComparison.OrdinalIgnoreCase) AndAlso
                    row(col.ParentChild.Zeilentyp.Field).ToString.Equals(erp.ZeilentypProjektdaten) Then

                row(col.Tmp.PosNr) = DBNull.Value
                row(col.Tmp.PosNrDat) = DBNull.Value
                row(col.Tmp.PosNrAusgabe) = DBNull.Value
                row(col.Tmp.PosNrAusgabePosNr) = DBNull.Value
                row(col.Tmp.PosNrAusgabeLfdNr) = DBNull.Value

                row(col.Tmp.Menge) = DBNull.Value
                row(col.Tmp.MengeSwxEbene) = DBNull.Value
                row(col.Tmp.GesamtMengeEbene) = DBNull.Value
                row(col.Tmp.Menge2teEbeneEbene) = DBNull.Value
                row(col.Tmp.Menge3teEbeneEbene) = DBNull.Value

            End If

            ' For Part or Assembly, unless of Position type, the output number is rebuilt from
            ' the top-level row's PosNrDat. A dotted position climbs through dotted ancestors to
            ' the first undotted one and keeps its own suffix from the first dot on. Example:
            ' PosNr "3.1.2" under a top row with PosNrDat "P7" gives "P7.1.2". An undotted row
            ' takes PosNrDat as it is; with no PosNrDat the PosNr is used unchanged.
            If (docType = ModelType.Part OrElse docType = ModelType.Assembly) AndAlso
                    mainLstType <> StuecklistentypEnum.Position Then

                Dim pos = row(col.Tmp.PosNr).ToString()
                Dim posDat = row(col.Tmp.PosNrDat).ToString()

                If pos.Contains(".") Then
                    Dim parentGuid = row(col.SolrotiaGuidParent).ToString()
                    Do While Not String.IsNullOrEmpty(parentGuid)
                        ' Looks up the row's parent; parentGuid is cleared first, so the loop goes
                        ' on only while the parent itself has a dotted PosNr.
                        parentView.RowFilter = $"{col.SolrotiaGuidChild}='{parentGuid}' AND ISNULL({CParentChildSwoodXmlAttribute},'')<>'{CParentChildSwoodXmlValue}'"
                        parentGuid = String.Empty

                        If parentView.Count > 0 Then
                            If parentView(0)(col.Tmp.PosNr).ToString.Contains(".") Then
                                parentGuid = parentView(0)(col.SolrotiaGuidParent).ToString()
                            Else
                                posDat = parentView(0)(col.Tmp.PosNrDat).ToString()
                            End If

                        End If
                    Loop
                End If

                If String.IsNullOrEmpty(posDat) Then
                    row(col.Tmp.PosNrAusgabe) = pos
                Else
                    If pos.Contains(".") Then
                        ' Mid and InStr are 1-based, so the kept suffix starts with the dot.
                        pos = posDat & Mid(pos, InStr(pos, "."))
                    Else
                        pos = posDat
                    End If
                    row(col.Tmp.PosNrAusgabe) = pos
                End If
            End If

            ' The output number decides the row type: a dotted number is a part row and an
            ' undotted one a position row. Empty numbers, such as the cleared project row's, keep
            ' their type. Placeholder dots from PNummer do not count.
            Dim PosAusgabe As String = row(col.Tmp.PosNrAusgabe).ToString
            If Not String.IsNullOrEmpty(PosAusgabe) Then
                If PosAusgabe.Contains(".") Then
                    row(col.ParentChild.Zeilentyp.Field) = erp.ZeilentypTeiledaten
                Else
                    row(col.ParentChild.Zeilentyp.Field) = erp.ZeilentypPositionsdaten
                End If
            End If

            ' Splits at the first dot. Example: "12.3.1" gives PosNr "12" and LfdNr "3.1"; without
            ' a dot, LfdNr keeps whatever was there before.
            If InStr(PosAusgabe, ".") > 0 Then
                row(col.Tmp.PosNrAusgabePosNr) = PosAusgabe.Split("."c)(0)
                row(col.Tmp.PosNrAusgabeLfdNr) = Mid(PosAusgabe, InStr(PosAusgabe, ".") + 1)
            Else
                row(col.Tmp.PosNrAusgabePosNr) = PosAusgabe
            End If


            ' Level values may already be set, because QuantityCount fills a parent's column while
            ' handling one of its children; only missing ones are computed.
            If IsDBNull(row(col.Tmp.MengeSwxEbene)) Then
                row(col.Tmp.MengeSwxEbene) = QuantityCount(parent, row, QuantityTypeEnum.SwxQuantity, mainSolrotiaGuidChild, col)
            End If

            If IsDBNull(row(col.Tmp.GesamtMengeEbene)) Then
                row(col.Tmp.GesamtMengeEbene) = QuantityCount(parent, row, QuantityTypeEnum.TotalQuantity, mainSolrotiaGuidChild, col)
            End If

            If IsDBNull(row(col.Tmp.Menge2teEbeneEbene)) Then
                row(col.Tmp.Menge2teEbeneEbene) = QuantityCount(parent, row, QuantityTypeEnum.StructuralQuantitySecondLevel, mainSolrotiaGuidChild, col)
            End If

            If IsDBNull(row(col.Tmp.Menge3teEbeneEbene)) Then
                row(col.Tmp.Menge3teEbeneEbene) = QuantityCount(parent, row, QuantityTypeEnum.StructuralQuantityThirdLevel, mainSolrotiaGuidChild, col)
            End If

            ' Output quantities are cleared so rows that match no branch below end with DBNull
            ' rather than old values.
            row(col.Tmp.MengeSwx) = DBNull.Value
            row(col.Tmp.GesamtMenge) = DBNull.Value
            row(col.Tmp.Menge2teEbene) = DBNull.Value
            row(col.Tmp.Menge3teEbene) = DBNull.Value

            If Not IsDBNull(row(col.Tmp.MengeSwxEbene)) OrElse
                Not IsDBNull(row(col.Tmp.GesamtMengeEbene)) OrElse
                Not IsDBNull(row(col.Tmp.Menge2teEbeneEbene)) OrElse
                Not IsDBNull(row(col.Tmp.Menge3teEbeneEbene)) Then

                ' The multiplier is the model count when the Projekt bit is set, times the numeric
                ' BMenge of every row from this row up to the top when the Position bit is set.
                ' Example: ProjektUndPosition, modelCount 2, BMenge 1 on the row and 3 above it
                ' gives 6.
                Dim Quantity As Long = 1
                If (bMengeVon And BMengeVonEnum.Projekt) > 0 Then
                    If IsNumeric(modelCount) Then
                        Quantity = CLng(modelCount)
                    End If
                End If

                If (bMengeVon And BMengeVonEnum.Position) > 0 Then
                    Dim subRows = GetStructureRows(row, parent, col)
                    For Each subRow In subRows
                        If IsNumeric(subRow(col.Tmp.BMenge).ToString) Then
                            'SWOOD Positionsdaten.BCUTTED(Position) -> PART Projekt.XML.PMENGE (BCUTTED der Position)

                            Quantity = Quantity * CLng(subRow(col.Tmp.BMenge).ToString)

                        End If
                    Next
                End If

                ' The SOLIDWORKS quantity uses the row's own Menge, not the level product: Menge
                ' "4" with multiplier 6 gives "24". Project rows get none.
                If Not IsDBNull(row(col.Tmp.MengeSwxEbene)) AndAlso Not row(col.ParentChild.Zeilentyp.Field).ToString.Equals(erp.ZeilentypProjektdaten) Then
                    If Not IsNumeric(row(col.Tmp.Menge).ToString) Then
                        row(col.Tmp.Menge) = "1"
                    End If
                    row(col.Tmp.MengeSwx) = (row(col.Tmp.Menge) * Quantity).ToString
                End If

                ' The total quantity uses the accumulated level product. Example: Menge 3 under a
                ' parent whose level value is 2 gives 6, and with multiplier 2 the result is "12".
                If Not IsDBNull(row(col.Tmp.GesamtMengeEbene)) AndAlso Not row(col.ParentChild.Zeilentyp.Field).ToString.Equals(erp.ZeilentypProjektdaten) Then
                    row(col.Tmp.GesamtMenge) = (row(col.Tmp.GesamtMengeEbene) * Quantity).ToString
                End If

                ' Position rows get Menge times the multiplier. Part rows numbered at third level
                ' or deeper (three or more dot parts, e.g. "12.3.1") get the accumulated level
                ' product, and shallower part rows get their own Menge. Other row types get
                ' nothing.
                If Not IsDBNull(row(col.Tmp.Menge2teEbeneEbene)) Then
                    Select Case row(col.ParentChild.Zeilentyp.Field).ToString
                        Case erp.ZeilentypPositionsdaten
                            If Not IsNumeric(row(col.Tmp.Menge).ToString) Then
                                row(col.Tmp.Menge) = "1"
                            End If
                            row(col.Tmp.Menge2teEbene) = (row(col.Tmp.Menge) * Quantity).ToString
                        Case erp.ZeilentypTeiledaten
                            If row(col.Tmp.PosNrAusgabe).ToString.Split("."c).Count > 2 Then
                                row(col.Tmp.Menge2teEbene) = row(col.Tmp.Menge2teEbeneEbene).ToString
                            Else
                                If Not IsNumeric(row(col.Tmp.Menge).ToString) Then
                                    row(col.Tmp.Menge) = "1"
                                End If
                                row(col.Tmp.Menge2teEbene) = row(col.Tmp.Menge)
                            End If
                    End Select
                End If

                ' Same scheme one level deeper: only part rows with four or more dot parts take
                ' the accumulated product.
                If Not IsDBNull(row(col.Tmp.Menge3teEbeneEbene)) Then
                    Select Case row(col.ParentChild.Zeilentyp.Field).ToString
                        Case erp.ZeilentypPositionsdaten
                            If Not IsNumeric(row(col.Tmp.Menge).ToString) Then
                                row(col.Tmp.Menge) = "1"
                            End If
                            row(col.Tmp.Menge3teEbene) = (row(col.Tmp.Menge) * Quantity).ToString
                        Case erp.ZeilentypTeiledaten
                            If row(col.Tmp.PosNrAusgabe).ToString.Split("."c).Count > 3 Then
                                row(col.Tmp.Menge3teEbene) = row(col.Tmp.Menge3teEbeneEbene).ToString
                            Else
                                If Not IsNumeric(row(col.Tmp.Menge).ToString) Then
                                    row(col.Tmp.Menge) = "1"
                                End If
                                row(col.Tmp.Menge3teEbene) = row(col.Tmp.Menge)
                            End If
                    End Select
                End If


            End If

            ' Copies the temporary results to the configured output columns; QuantityType picks
            ' which quantity becomes MengeAusgabe.
            row(col.ParentChild.PositionAusgabe.Field) = row(col.Tmp.PosNrAusgabe)
            Select Case QuantityType
                Case QuantityTypeEnum.SwxQuantity
                    row(col.ParentChild.MengeAusgabe.Field) = row(col.Tmp.MengeSwx)
                Case QuantityTypeEnum.TotalQuantity
                    row(col.ParentChild.MengeAusgabe.Field) = row(col.Tmp.GesamtMenge)
                Case QuantityTypeEnum.StructuralQuantitySecondLevel
                    row(col.ParentChild.MengeAusgabe.Field) = row(col.Tmp.Menge2teEbene)
                Case QuantityTypeEnum.StructuralQuantityThirdLevel
                    row(col.ParentChild.MengeAusgabe.Field) = row(col.Tmp.Menge3teEbene)
            End Select

            row(col.ParentChild.GesamtMenge.Field) = row(col.Tmp.GesamtMenge)
            ' The second- and third-level output columns are optional and are written only when
            ' the control file names them.
            If Not String.IsNullOrEmpty(col.ParentChild.Menge2teEbene.Field) Then row(col.ParentChild.Menge2teEbene.Field) = row(col.Tmp.Menge2teEbene)
            If Not String.IsNullOrEmpty(col.ParentChild.Menge3teEbene.Field) Then row(col.ParentChild.Menge3teEbene.Field) = row(col.Tmp.Menge3teEbene)
            row(col.ParentChild.PositionPosNr.Field) = row(col.Tmp.PosNrAusgabePosNr)
            row(col.ParentChild.PositionLfdNr.Field) = row(col.Tmp.PosNrAusgabeLfdNr)
        Next

        'Zeilentyp ParentChild Neu:
        For Each entry In allMetadatas.Where(Function(item) item.pc("Attribute01").ToString.Equals("<SWOOD-XML>"))
            ' Marker rows take their Zeilentyp directly from their metadata instead of from the
            ' numbering.
            entry.pc(col.ParentChild.Zeilentyp.Field) = entry.md(col.MetaData.Zeilentyp.Field)
        Next

        ' Post-processing for position, part and project rows: description fallback, edge-corner
        ' codes, edge order and the return of placeholder dots.
        For Each row In output.Where(Function(item) {erp.ZeilentypPositionsdaten, erp.ZeilentypTeiledaten, erp.ZeilentypProjektdaten}.ToList().Contains(item.pc(col.ParentChild.Zeilentyp.Field).ToString))

            If String.IsNullOrEmpty(row(col.MetaData.Beschreibung, "")) Then
                row(col.MetaData.Beschreibung, "") = row(col.MetaData.Dateiname, "")
            End If

            Dim tmp As String

            ' Both type objects select edge rows; their ZeilentypId is switched per corner to the
            ' two edges that meet there.
            Dim zelltyp As New XmlType(erp.ZeilentypTeiledatenKante)
            Dim zelltyp2 As New XmlType(erp.ZeilentypTeiledatenKante)

            tmp = row(erp.MetaData.KantenEckeVL, "")
            zelltyp.ZeilentypId = "F"
            zelltyp2.ZeilentypId = "L"
            ' Select Case True takes the first true case, so the G1 test comes before the prefix
            ' mapping. A corner becomes "5" only when its value contains "G1" and edge children
            ' exist for both sides, here "F" and "L". Front-left swaps codes 1↔2 and 3↔4: "2…"
            ' becomes "1".
            Select Case True
                Case tmp Like "*G1*" AndAlso GetChildRows(allMetadatas.ToList(), row, zelltyp, col, True).Any AndAlso GetChildRows(allMetadatas.ToList(), row, zelltyp2, col, True).Any
                    tmp = "5"
                Case tmp Like "0*"
                    tmp = "0"
                Case tmp Like "2*"
                    tmp = "1"
                Case tmp Like "1*"
                    tmp = "2"
                Case tmp Like "4*"
                    tmp = "3"
                Case tmp Like "3*"
                    tmp = "4"
                Case Else
                    tmp = "0"
            End Select
            row(erp.MetaData.KantenEckeVL, "") = tmp

            tmp = row(erp.MetaData.KantenEckeVR, "")
            zelltyp.ZeilentypId = "F"
            zelltyp2.ZeilentypId = "R"
            ' Front-right keeps codes 1–4 unchanged; unknown values become "0".
            Select Case True
                Case tmp Like "*G1*" AndAlso GetChildRows(allMetadatas.ToList(), row, zelltyp, col, True).Any AndAlso GetChildRows(allMetadatas.ToList(), row, zelltyp2, col, True).Any
                    tmp = "5"
                Case tmp Like "0*"
                    tmp = "0"
                Case tmp Like "1*"
                    tmp = "1"
                Case tmp Like "2*"
                    tmp = "2"
                Case tmp Like "3*"
                    tmp = "3"
                Case tmp Like "4*"
                    tmp = "4"
                Case Else
                    tmp = "0"
            End Select
            row(erp.MetaData.KantenEckeVR, "") = tmp

            tmp = row(erp.MetaData.KantenEckeHL, "")
            zelltyp.ZeilentypId = "B"
            zelltyp2.ZeilentypId = "L"
            ' Back-left keeps codes 1–4 unchanged and checks edges "B" and "L" for "5".
            Select Case True
                Case tmp Like "*G1*" AndAlso GetChildRows(allMetadatas.ToList(), row, zelltyp, col, True).Any AndAlso GetChildRows(allMetadatas.ToList(), row, zelltyp2, col, True).Any
                    tmp = "5"
                Case tmp Like "0*"
                    tmp = "0"
                Case tmp Like "1*"
                    tmp = "1"
                Case tmp Like "2*"
                    tmp = "2"
                Case tmp Like "3*"
                    tmp = "3"
                Case tmp Like "4*"
                    tmp = "4"
                Case Else
                    tmp = "0"
            End Select
            row(erp.MetaData.KantenEckeHL, "") = tmp

            tmp = row(erp.MetaData.KantenEckeHR, "")
            zelltyp.ZeilentypId = "B"
            zelltyp2.ZeilentypId = "R"
            ' Back-right swaps 1↔2 and 3↔4 like front-left and checks edges "B" and "R" for "5".
            Select Case True
                Case tmp Like "*G1*" AndAlso GetChildRows(allMetadatas.ToList(), row, zelltyp, col, True).Any AndAlso GetChildRows(allMetadatas.ToList(), row, zelltyp2, col, True).Any
                    tmp = "5"
                Case tmp Like "0*"
                    tmp = "0"
                Case tmp Like "2*"
                    tmp = "1"
                Case tmp Like "1*"
                    tmp = "2"
                Case tmp Like "4*"
                    tmp = "3"
                Case tmp Like "3*"
                    tmp = "4"
                Case Else
                    tmp = "0"
            End Select
            row(erp.MetaData.KantenEckeHR, "") = tmp


            ' Edge rows under this row are sorted by numeric Reihenfolge and numbered in reverse:
            ' values 10, 20, 30 become 3, 2, 1. An empty Kantenreferenz falls back to the edge's
            ' Artikel.
            Dim pcm = allMetadatas.Where(Function(item) item(erp.MetaData.Zeilentyp, "").ToString.Equals(erp.ZeilentypTeiledatenKante, StringComparison.OrdinalIgnoreCase) AndAlso item.DpsGuidParent.Equals(row.DpsGuid)).Select(Function(item) item)
            Dim lst As List(Of StdXml.MetaDataParentChild) = pcm.OrderBy(Function(item) Val(item(erp.MetaData.Reihenfolge, ""))).ToList()
            Dim i = lst.Count
            If i > 0 Then
                For Each kante In lst
                    kante(erp.MetaData.Reihenfolge, "") = i.ToString
                    i = i - 1
                    If String.IsNullOrEmpty(kante(erp.MetaData.Kantenreferenz, "")) Then
                        kante(erp.MetaData.Kantenreferenz, "") = kante(erp.MetaData.Artikel, "")
                    End If
                Next
            End If

            ' Turns the placeholder back into dots now that the dot-based splitting is done.
            row(col.ParentChild.Position, "") = row(col.ParentChild.Position, "").Replace("{" & ChrW(1) & "}", ".")
            row(col.ParentChild.PositionAusgabe, "") = row(col.ParentChild.PositionAusgabe, "").Replace("{" & ChrW(1) & "}", ".")
            row(col.ParentChild.PositionPosNr, "") = row(col.ParentChild.PositionPosNr, "").Replace("{" & ChrW(1) & "}", ".")
            row(col.ParentChild.PositionLfdNr, "") = row(col.ParentChild.PositionLfdNr, "").Replace("{" & ChrW(1) & "}", ".")
        Next

        ' Fills and normalises dimensions for rows whose SOLIDWORKS file type is 1, 2 or 3; type 3
        ' casts to no ModelType member and takes the non-assembly branch.
        For Each mdpc In output.Where(Function(item) {"1", "2", "3"}.ToList().Contains(item.md(col.MetaData.DateitypSwx.Field).ToString))
            Dim modelType1 As ModelType = CType(CInt(Val(mdpc(col.MetaData.DateitypSwx, ""))), ModelType)
            Dim breiteLaenge As String = mdpc(col.MetaData.BreiteLaenge, "")
            Dim tiefeBreite As String = mdpc(col.MetaData.TiefeBreite, "")
            Dim hoeheDicke As String = mdpc(col.MetaData.HoeheDicke, "")
            If String.IsNullOrEmpty(breiteLaenge) OrElse
                        String.IsNullOrEmpty(tiefeBreite) OrElse
                        String.IsNullOrEmpty(hoeheDicke) Then

                'Nicht nachbearbeiteter Teileumfang

                If modelType1 = ModelType.Assembly Then
                    'Baugruppe
                    If String.IsNullOrEmpty(breiteLaenge) Then
                        breiteLaenge = mdpc(col.MetaData.Breite, "")
                    End If
                    If String.IsNullOrEmpty(tiefeBreite) Then
                        tiefeBreite = mdpc(col.MetaData.Tiefe, "")
                    End If
                    If String.IsNullOrEmpty(hoeheDicke) Then
                        hoeheDicke = mdpc(col.MetaData.Hoehe, "")
                    End If
                Else
                    Dim traeger = GetChildRows(allMetadatas.ToList(), mdpc, New XmlType(erp.ZeilentypTeiledatenTraeger), col, False).FirstOrDefault()
                    If traeger Is Nothing Then
                        'Projekt/Position
                        If String.IsNullOrEmpty(breiteLaenge) Then
                            breiteLaenge = mdpc(col.MetaData.Laenge, "")
                        End If
                        If String.IsNullOrEmpty(tiefeBreite) Then
                            tiefeBreite = mdpc(col.MetaData.Breite, "")
                        End If
                        If String.IsNullOrEmpty(hoeheDicke) Then
                            hoeheDicke = mdpc(col.MetaData.Dicke, "")
                        End If
                    Else
                        'Teil
                        If String.IsNullOrEmpty(breiteLaenge) Then
                            breiteLaenge = traeger(col.MetaData.FertigLaenge, "")
                        End If
                        If String.IsNullOrEmpty(tiefeBreite) Then
                            tiefeBreite = traeger(col.MetaData.FertigBreite, "")
                        End If
                        If String.IsNullOrEmpty(hoeheDicke) Then
                            hoeheDicke = traeger(col.MetaData.FertigDicke, "")
                        End If
                    End If

                End If

                ' These two clean-ups run only when at least one dimension was missing.
                If mdpc(col.MetaData.Artikelnummer, "").Trim().Equals("-x-") Then
                    mdpc(col.MetaData.Artikelnummer, "") = String.Empty
                End If
                If String.IsNullOrEmpty(mdpc(col.MetaData.KantenVorBelag, "")) AndAlso GetChildRows(allMetadatas.ToList(), mdpc, New XmlType(erp.ZeilentypTeiledatenKante), col, False).Any Then
                    mdpc(col.MetaData.KantenVorBelag, "") = "0"
                End If
            End If

            'Zahlenformat korrigieren
            If breiteLaenge.Length > 0 AndAlso (Not IsNumeric(breiteLaenge) OrElse breiteLaenge.Equals("0")) Then
                breiteLaenge = ""
            End If
            If tiefeBreite.Length > 0 AndAlso (Not IsNumeric(tiefeBreite) OrElse tiefeBreite.Equals("0")) Then
                tiefeBreite = ""
            End If
            If hoeheDicke.Length > 0 AndAlso (Not IsNumeric(hoeheDicke) OrElse hoeheDicke.Equals("0")) Then
                hoeheDicke = ""
            End If
            mdpc(col.MetaData.BreiteLaenge, "") = breiteLaenge
            mdpc(col.MetaData.TiefeBreite, "") = tiefeBreite
            mdpc(col.MetaData.HoeheDicke, "") = hoeheDicke

        Next

        ' The task's rows are replaced as a whole: delete all existing ones, then insert every row
        ' of the edited tables, synthetic rows included.
        sql.Execute($"DELETE FROM MetaData WHERE {col.Guid}='{taskIdSql}'")
        sql.Execute($"DELETE FROM ParentChild WHERE {col.Guid}='{taskIdSql}'")

        ' ItemArray copies by column position, which is why the temporary columns were also added
        ' to parentIns.
        For Each r3 As DataRow In meta.Rows
            metaIns.Rows.Add(r3.ItemArray)
        Next

        For Each r3 As DataRow In parent.Rows
            parentIns.Rows.Add(r3.ItemArray)
        Next


        sql.Insert(metaIns)
        sql.Insert(parentIns)

    End Sub

    ''' <summary>
    ''' Returns the row's Menge (1 if non-numeric) times the parent's cached level value. It
    ''' computes and stores that value in the parent first when it is missing. Example: root → A
    ''' (Menge 2) → B (3) → C (4) gives A = 2, B = 6, C = 24. All four types build this same
    ''' product; qt only picks the cache column. Level is only passed on.
    ''' </summary>
    Private Function QuantityCount(dtParentChild As DataTable,
                                   row As DataRow,
                                   qt As QuantityTypeEnum,
                                   mainSolrotiaGuid As String,
                                   col As ColumnDefinition,
                                   Optional level As Integer = 0) As Double

        Dim quantity As Double = 1

        If IsNumeric(row(col.Tmp.Menge).ToString) Then
            quantity = CDbl(row(col.Tmp.Menge).ToString)
        End If

        ' Children of the root, and rows whose parent is not found among non-marker rows, keep
        ' just their own Menge.
        If Not row(col.SolrotiaGuidParent).ToString.Equals(mainSolrotiaGuid, StringComparison.OrdinalIgnoreCase) Then
            Dim parentRow = (From r In dtParentChild.Rows Where r(col.SolrotiaGuidChild).ToString.Equals(row(col.SolrotiaGuidParent).ToString, StringComparison.OrdinalIgnoreCase) AndAlso Not r("Attribute01").ToString.Equals("<SWOOD-XML>")).FirstOrDefault()

            If parentRow IsNot Nothing Then
                Dim colname = String.Empty
                ' Each type reads and stores its level column: MengeSwxEbene, GesamtMengeEbene,
                ' Menge2teEbeneEbene or Menge3teEbeneEbene.
                Select Case qt
                    Case QuantityTypeEnum.SwxQuantity
                        colname = col.Tmp.MengeSwxEbene
                    Case QuantityTypeEnum.TotalQuantity
                        colname = col.Tmp.GesamtMengeEbene
                    Case QuantityTypeEnum.StructuralQuantitySecondLevel
                        colname = col.Tmp.Menge2teEbeneEbene
                    Case QuantityTypeEnum.StructuralQuantityThirdLevel
                        colname = col.Tmp.Menge3teEbeneEbene
                End Select

                If Not String.IsNullOrEmpty(colname) AndAlso IsDBNull(parentRow(colname)) Then
                    ' The recursion fills the parent's column, so each node is computed once and
                    ' reused by its siblings and by the main loop in Run.
                    parentRow(colname) = QuantityCount(dtParentChild, parentRow, qt, mainSolrotiaGuid, col, level + 1)
                End If

                quantity *= parentRow(colname)
            End If

        End If

        Return quantity
    End Function

    ''' <summary>
    ''' Case-insensitive match of the two recognised type names; every other value, "Projekt"
    ''' included, returns the caller's default. Example: "POSITION" gives Position.
    ''' </summary>
    Friend Shared Function GetStucklistenTyp(valueMetaData As String, defaultValue As StuecklistentypEnum) As StuecklistentypEnum
        Dim val As StuecklistentypEnum = defaultValue

        Select Case valueMetaData.ToLower()
            Case "Position".ToLower
                val = StuecklistentypEnum.Position
            Case "Komponente".ToLower
                val = StuecklistentypEnum.Komponente
        End Select
        Return val
    End Function

    ''' <summary>
    ''' Collects the row and then each parent found among non-marker rows. Index 0 is the row itself
    ''' and the last item is the highest row reached, which is where the walk stops because no
    ''' parent is found.
    ''' </summary>
    Private Function GetStructureRows(pc As DataRow, dtParentChild As DataTable, col As ColumnDefinition) As List(Of DataRow)
        Dim lst As New List(Of DataRow)
        Dim child = pc
        Do

            lst.Add(child)
            Dim parent = (From r In dtParentChild.Rows Where r(col.SolrotiaGuidChild).ToString.Equals(child(col.SolrotiaGuidParent).ToString, StringComparison.OrdinalIgnoreCase) AndAlso Not r("Attribute01").ToString.Equals("<SWOOD-XML>")).FirstOrDefault()

            If parent Is Nothing Then
                Exit Do
            End If

            child = parent

        Loop
        Return lst
    End Function

    ''' <summary>
    ''' Returns the pairs whose metadata Zeilentyp matches (and, when zeilentypId is True, whose
    ''' ZeilentypId matches too) and whose DpsGuidParent equals this row's DPSGUIDChild. The type
    ''' tests ignore case; the GUID test is exact.
    ''' </summary>
    Private Function GetChildRows(mdpcList As List(Of StdXml.MetaDataParentChild), mdpc As StdXml.MetaDataParentChild, zeilentyp As IXmlType, col As ColumnDefinition, zeilentypId As Boolean) As List(Of StdXml.MetaDataParentChild)

        Dim guid = mdpc.pc(col.SolrotiaGuidChild).ToString

        Dim lst As IEnumerable(Of MetaDataParentChild) = mdpcList _
            .Where(Function(item) item.md(col.MetaData.Zeilentyp.Field).ToString.Equals(zeilentyp.Zeilentyp, StringComparison.OrdinalIgnoreCase) AndAlso
                            (Not zeilentypId OrElse item.md(col.MetaData.ZeilentypId.Field).ToString.Equals(zeilentyp.ZeilentypId, StringComparison.OrdinalIgnoreCase)) AndAlso
                            item.DpsGuidParent.Equals(guid)
            )

        Return lst.Select(Function(item) item).ToList

    End Function

#End Region

End Class
