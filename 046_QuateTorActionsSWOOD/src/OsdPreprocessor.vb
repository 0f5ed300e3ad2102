' Prepares the bill-of-materials tables of one task so that a later export step can write them
' into an XML file. It reads the MetaData and ParentChild rows for the task id and finds the
' single root document. Above that root it inserts an extra top row, and depending on the list
' type it also inserts a position row or synthetic ".1" part rows. All column names come from the
' XML definition through ColumnDefinition. Run then works out output position numbers, row types
' and quantities for every ParentChild row, using GetStructureRows for the path to the root and
' QuantityCount for recursive level quantities. It also rewrites edge columns of part metadata and
' writes both tables back through SqlUtil.
Imports System.ComponentModel
Imports SOLROTIA.Framework.SolidWorks
Imports QuateTor.Interfaces

''' <summary>
''' The osd-preprocessor is responsible for calculating the quantities in the datastructure of a assembly,
''' so the osd-datatransfer can generate the data in the xml-file.
''' </summary>
<Action("{00A13C9E-1ABE-4044-BCBF-99952E42AD80}",
    Name:="OsdPreprocessor",
    Title:="OsdPreprocessor_Title",
    Description:="OsdPreprocessor_Description",
    Category:="Global_Category_SwoodExportOld",
    Position:=3, AllowSubAction:=False, UseTimeout:=False)>
<System.Obsolete("Use StdPre instead")>
Public Class OsdPreprocessor
    Implements IAction

    Private Const PartLines As Boolean = True
    ''' <summary>
    ''' Holds the column names that Run reads and writes. Most names are taken from the parsed XML
    ''' definition in the constructor; the Tmp names are working columns that Run adds to the
    ''' ParentChild table.
    ''' </summary>
    Private Class ColumnDefinition

        ''' <summary>
        ''' Runs once per Run call, after the XML file is loaded. Every later column access goes
        ''' through the names captured here.
        ''' </summary>
        Public Sub New(ByVal osd As OsdXml)
            Dateiname = osd.ParentChild.Dateiname
            Konfiguration = osd.ParentChild.Konfiguration
            DateitypSwx = osd.MetaData.DateitypSwx
            PNummer = osd.MetaData.PNummer
            PMenge = osd.MetaData.BMenge
            Datum = osd.MetaData.Datum

            Position = osd.ParentChild.Position
            PositionAusgabe = osd.ParentChild.PositionAusgabe
            ' If no separate output column is configured, the output position is written into the
            ' position column itself.
            If String.IsNullOrEmpty(PositionAusgabe) Then PositionAusgabe = osd.ParentChild.Position
            PositionPosNr = osd.ParentChild.PositionPosNr
            PositionLfdNr = osd.ParentChild.PositionLfdNr
            Menge = osd.ParentChild.Menge
            MengeAusgabe = osd.ParentChild.MengeAusgabe
            ' Same fallback for the output quantity column: with none configured, the input
            ' quantity column receives the result.
            If String.IsNullOrEmpty(MengeAusgabe) Then MengeAusgabe = osd.ParentChild.Menge
            Zeilentyp = osd.ParentChild.Zeilentyp
            ' These three lookups use the null-conditional operator, so a missing parameter leaves
            ' the name Nothing rather than raising an error.
            _OsdPosition = osd.Positionsdaten.GetParameterByName("#position")?.Field
            _OsdLfdnr = osd.Teiledaten.GetParameterByName("#lfdnr")?.Field
            _OsdMenge = osd.Positionsdaten.GetParameterByName("#menge")?.Field
            ' The edge names below are read per side: material from Teiledaten, and processing
            ' order plus the two mitre neighbour fields from that side's edge sketch section. Run
            ' only processes a side whose material name is non-empty.
            _OsdKanteMatLinks = osd.Teiledaten.GetParameterByName("#tkantematlinks").Field
            _OsdKanteLinksBearbeitungsreihenfolge = osd.KantenskizzeKantelinks.GetParameterByName("#bearbeitungsreihenfolge").Field
            _OsdKanteLinksVorgaenger = osd.KantenskizzeKantelinks.GetParameterByName("#gehrung_vorgaenger").Field
            _OsdKanteLinksGehrungNachfolger = osd.KantenskizzeKantelinks.GetParameterByName("#gehrung_nachfolger").Field

            _OsdKanteMatRechts = osd.Teiledaten.GetParameterByName("#tkantematrechts").Field
            _OsdKanteRechtsBearbeitungsreihenfolge = osd.KantenskizzeKanterechts.GetParameterByName("#bearbeitungsreihenfolge").Field
            _OsdKanteRechtsVorgaenger = osd.KantenskizzeKanterechts.GetParameterByName("#gehrung_vorgaenger").Field
            _OsdKanteRechtsGehrungNachfolger = osd.KantenskizzeKanterechts.GetParameterByName("#gehrung_nachfolger").Field

            _OsdKanteMatVorne = osd.Teiledaten.GetParameterByName("#tkantematvorn").Field
            _OsdKanteVorneBearbeitungsreihenfolge = osd.KantenskizzeKantevorne.GetParameterByName("#bearbeitungsreihenfolge").Field
            _OsdKanteVorneVorgaenger = osd.KantenskizzeKantevorne.GetParameterByName("#gehrung_vorgaenger").Field
            _OsdKanteVorneGehrungNachfolger = osd.KantenskizzeKantevorne.GetParameterByName("#gehrung_nachfolger").Field

            _OsdKanteMatHinten = osd.Teiledaten.GetParameterByName("#tkantemathinten").Field
            _OsdKanteHintenBearbeitungsreihenfolge = osd.KantenskizzeKantehinten.GetParameterByName("#bearbeitungsreihenfolge").Field
            _OsdKanteHintenVorgaenger = osd.KantenskizzeKantehinten.GetParameterByName("#gehrung_vorgaenger").Field
            _OsdKanteHintenGehrungNachfolger = osd.KantenskizzeKantehinten.GetParameterByName("#gehrung_nachfolger").Field

            _OsdKanteMatOben = osd.Teiledaten.GetParameterByName("#tkantematoben").Field
            _OsdKanteObenBearbeitungsreihenfolge = osd.KantenskizzeKanteoben.GetParameterByName("#bearbeitungsreihenfolge").Field
            _OsdKanteObenVorgaenger = osd.KantenskizzeKanteoben.GetParameterByName("#gehrung_vorgaenger").Field
            _OsdKanteObenGehrungNachfolger = osd.KantenskizzeKanteoben.GetParameterByName("#gehrung_nachfolger").Field

            _OsdKanteMatUnten = osd.Teiledaten.GetParameterByName("#tkantematunten").Field
            _OsdKanteUntenBearbeitungsreihenfolge = osd.KantenskizzeKanteunten.GetParameterByName("#bearbeitungsreihenfolge").Field
            _OsdKanteUntenVorgaenger = osd.KantenskizzeKanteunten.GetParameterByName("#gehrung_vorgaenger").Field
            _OsdKanteUntenGehrungNachfolger = osd.KantenskizzeKanteunten.GetParameterByName("#gehrung_nachfolger").Field

            ' Veneer uses two material names but a single processing order and direction, which
            ' Run sets together.
            _OsdFurnierMat1 = osd.Teiledaten.GetParameterByName("#tfurniermat1").Field
            _OsdFurnierMat2 = osd.Teiledaten.GetParameterByName("#tfurniermat2").Field
            _OsdFunierBearbeitungsreihenfolge = osd.KantenskizzeFurnier.GetParameterByName("#bearbeitungsreihenfolge").Field
            _OsdFunierFurnierrichtung = osd.KantenskizzeFurnier.GetParameterByName("#furnierrichtung").Field
        End Sub

        Public Property Position As String
        Public Property PositionAusgabe As String
        Public Property PositionPosNr As String
        Public Property PositionLfdNr As String
        Public Property Menge As String
        Public Property MengeAusgabe As String
        Public Property Dateiname As String
        Public Property Konfiguration As String
        Public Property DateitypSwx As String
        Public Property PNummer As String
        Public Property PMenge As String
        Public Property Datum As String
        Public Property Zeilentyp As String

        ''' <summary>
        ''' Fixed database column names: GUID holds the task id, and the DPSGUID columns link
        ''' MetaData rows to the parent and child ends of ParentChild rows.
        ''' </summary>
        Public ReadOnly Property Guid As String = "GUID"
        Public ReadOnly Property SolrotiaGuid As String = "DPSGUID"
        Public ReadOnly Property SolrotiaGuidParent As String = "DPSGUIDParent"
        Public ReadOnly Property SolrotiaGuidChild As String = "DPSGUIDChild"
        ''' <summary>
        ''' Names of the working columns added to the ParentChild table in Run. They carry
        ''' intermediate position numbers, quantities and list types between the passes.
        ''' </summary>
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

        ''' <summary>
        ''' Read-only auto properties whose backing fields are assigned in the constructor. The
        ''' empty initializer is only the value before construction.
        ''' </summary>
        Public ReadOnly Property OsdPosition As String = ""
        Public ReadOnly Property OsdLfdnr As String = ""
        Public ReadOnly Property OsdMenge As String = ""
        Public ReadOnly Property OsdKanteMatLinks As String = ""
        Public ReadOnly Property OsdKanteLinksBearbeitungsreihenfolge As String = ""
        Public ReadOnly Property OsdKanteLinksVorgaenger As String = ""
        Public ReadOnly Property OsdKanteLinksGehrungNachfolger As String = ""
        Public ReadOnly Property OsdKanteMatRechts As String = ""
        Public ReadOnly Property OsdKanteRechtsBearbeitungsreihenfolge As String = ""
        Public ReadOnly Property OsdKanteRechtsVorgaenger As String = ""
        Public ReadOnly Property OsdKanteRechtsGehrungNachfolger As String = ""
        Public ReadOnly Property OsdKanteMatVorne As String = ""
        Public ReadOnly Property OsdKanteVorneBearbeitungsreihenfolge As String = ""
        Public ReadOnly Property OsdKanteVorneVorgaenger As String = ""
        Public ReadOnly Property OsdKanteVorneGehrungNachfolger As String = ""
        Public ReadOnly Property OsdKanteMatHinten As String = ""
        Public ReadOnly Property OsdKanteHintenBearbeitungsreihenfolge As String = ""
        Public ReadOnly Property OsdKanteHintenVorgaenger As String = ""
        Public ReadOnly Property OsdKanteHintenGehrungNachfolger As String = ""
        Public ReadOnly Property OsdKanteMatOben As String = ""
        Public ReadOnly Property OsdKanteObenBearbeitungsreihenfolge As String = ""
        Public ReadOnly Property OsdKanteObenVorgaenger As String = ""
        Public ReadOnly Property OsdKanteObenGehrungNachfolger As String = ""
        Public ReadOnly Property OsdKanteMatUnten As String = ""
        Public ReadOnly Property OsdKanteUntenBearbeitungsreihenfolge As String = ""
        Public ReadOnly Property OsdKanteUntenVorgaenger As String = ""
        Public ReadOnly Property OsdKanteUntenGehrungNachfolger As String = ""
        Public ReadOnly Property OsdFurnierMat1 As String = ""
        Public ReadOnly Property OsdFurnierMat2 As String = ""
        Public ReadOnly Property OsdFunierBearbeitungsreihenfolge As String = ""
        Public ReadOnly Property OsdFunierFurnierrichtung As String = ""

    End Class

    ''' <summary>
    ''' The numbers match the numeric file type read from metadata; Run rejects any value outside 1
    ''' to 2.
    ''' </summary>
    Private Enum ModelType
        Part = 1
        Assembly = 2
    End Enum

    ''' <summary>
    ''' The numeric order matters: the structure pass treats a row whose value is less than or equal
    ''' to its parent's as a component. For example, Position (2) under Position (2) becomes
    ''' Komponente.
    ''' </summary>
    Private Enum StuecklistentypEnum
        NotSet = 0
        Projekt = 1
        Position = 2
        Komponente = 3
    End Enum

    ''' <summary>
    ''' Used as bit flags: ProjektUndPosition (3) is Projekt (1) Or Position (2), so Run tests each
    ''' part with a bitwise And.
    ''' </summary>
    Private Enum BMengeVonEnum
        Projekt = 1
        Position = 2
        ProjektUndPosition = 3
    End Enum

    ''' <summary>
    ''' The default is a variable placeholder; Run resolves it through the run context before use
    ''' and aborts if the result is empty.
    ''' </summary>
    Private _SolrotiaTaskId As String = "%GUID%"
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Global_SolrotiaTaksId_DisplayName")>
    <Description("Global_SolrotiaTaksId_Import_Description")>
    <PropertyOrder(1), Required(), Variable(False)>
    Public Property SolrotiaTaskId As String
        Get
            Return Me._SolrotiaTaskId
        End Get
        Set(value As String)
            Me._SolrotiaTaskId = value
        End Set
    End Property

    ''' <summary>
    ''' The path is resolved as a variable and then completed by the run context before the XML
    ''' definition is loaded.
    ''' </summary>
    Private _XmlFile As String = "OSD.xml"
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("OsdPreprocessor_XmlFile_DisplayName")>
    <Description("OsdPreprocessor_XmlFile_Description")>
    <PropertyOrder(2), Required()>
    <File(FileAttribute.FileDialog.Open, "OsdPreprocessor_XmlFile_DialogTitle", "OsdPreprocessor_XmlFile_DialogFilter")>
    <Variable(False)>
    Public Property XmlFile As String
        Get
            Return Me._XmlFile
        End Get
        Set(value As String)
            Me._XmlFile = value
        End Set
    End Property

    ''' <summary>
    ''' Selects how Run computes output quantities. TotalQuantity multiplies quantities along the
    ''' whole path, while StructuralQuantitySecondLevel resets the multiplier at the level below the
    ''' root document.
    ''' </summary>
    Public Enum QuantityTypeEnum
        <Description("OsdPreprocessor_QuantityTypeEnum_TotalQuantity")>
        TotalQuantity = 1
        <Description("OsdPreprocessor_QuantityTypeEnum_StructuralQuantitySecondLevel")>
        StructuralQuantitySecondLevel = 2
    End Enum

    ''' <summary>
    ''' Second-level structural quantities are used unless the option is changed.
    ''' </summary>
    Private _QuantityType As QuantityTypeEnum = QuantityTypeEnum.StructuralQuantitySecondLevel

    <CategoryOrder("Global_Category_Options", 2)>
    <DisplayName("OsdPreprocessor_QuantityType_DisplayName")>
    <Description("OsdPreprocessor_QuantityType_Description")>
    <PropertyOrder(1)>
    Public Property QuantityType As QuantityTypeEnum
        Get
            Return Me._QuantityType
        End Get
        Set(value As QuantityTypeEnum)
            Me._QuantityType = value
        End Set
    End Property

    ''' <summary>
    ''' Names a run-context variable that must hold a datasource dictionary accepted by
    ''' SqlUtil.CheckDatasource.
    ''' </summary>
    Private _Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue
    ''' <summary>
    ''' Gets or sets the datsource for datatransfer.
    ''' </summary>
    <CategoryOrder("Global_Category_Datasource", 3)>
    <DisplayName("Global_Datasource_DisplayName")>
    <Description("Global_Datasource_Description")>
    <DefaultValue("Global_Datasource_DefaultValue")>
    <PropertyOrder(1), Required(), Variable(True)>
    Public Property Datasource As String
        Get
            Return Me._Datasource
        End Get
        Set(value As String)
            Me._Datasource = value
        End Set
    End Property

    ''' <summary>
    ''' Steps run in a fixed order: validate inputs, load both tables, find the root, derive flags
    ''' from root metadata, fill working columns, insert structure rows, compute output values per
    ''' row, then write back. Each later pass depends on the working columns filled by the earlier
    ''' ones.
    ''' </summary>
    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run

        ' Without a resolved task id no rows can be selected, so the action fails at once.
        Dim taskId As String = context.Variable.Resolve(Me.SolrotiaTaskId)
        If String.IsNullOrEmpty(taskId) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDpsTaksId)

        Dim osdXmlFile As String = context.PathCompletion(context.Variable.Resolve(Me.XmlFile))
        If String.IsNullOrEmpty(Me.XmlFile) Then Throw New ApplicationException(My.Resources.Language.OsdPreprocessor_Msg_XmlFileMustBeSubmitted)
        If String.IsNullOrEmpty(osdXmlFile) Then Throw New ApplicationException(My.Resources.Language.OsdPreprocessor_Msg_NoXmlFileInVariable)

        Dim datasourceDict As Dictionary(Of String, Object) = Nothing
        ' DirectCast fails if the variable holds a different type; a missing value gives Nothing
        ' and reaches the check below.
        datasourceDict = DirectCast(context.Variable.Get(Me.Datasource), Dictionary(Of String, Object))
        If datasourceDict Is Nothing OrElse Not SqlUtil.CheckDatasource(datasourceDict) Then Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Me.Datasource))

        Dim sql As New SqlUtil(datasourceDict)

        Dim osd As New OsdXml(osdXmlFile)
        Dim colDef As New ColumnDefinition(osd)

        ' Both queries select by task id in the GUID column; single quotes are doubled so the id
        ' stays inside the SQL string literal.
        Dim dtMetaData As DataTable = sql.Read(String.Format("SELECT * FROM MetaData WHERE {0}='{1}'", colDef.Guid, taskId.Replace("'", "''")), False)
        Dim dtParentChild As DataTable = sql.Read(String.Format("SELECT * FROM ParentChild WHERE {0}='{1}'", colDef.Guid, taskId.Replace("'", "''")), False)

        ' Called on both freshly read tables before any configured column is accessed.
        osd.CheckColumnsExists(dtMetaData, dtParentChild)

        ' The root is a parent guid that never appears as a child anywhere in the task. Distinct
        ' collapses the many rows that share that root into one value.
        Dim mainSolrotiaGuids As List(Of Object) = (From r As DataRow In dtParentChild.Rows
                    Where Not (From r2 As DataRow In dtParentChild.Rows
                               Select r2(colDef.SolrotiaGuidChild)).Contains(r(colDef.SolrotiaGuidParent))
                    Select r(colDef.SolrotiaGuidParent)).Distinct.ToList

        ' An empty task yields no root; disconnected trees yield several roots. Either case
        ' aborts.
        If mainSolrotiaGuids.Count = 0 Then Throw New ApplicationException("Kein Hauptdokument gefunden.")
        If mainSolrotiaGuids.Count > 1 Then Throw New ApplicationException("Mehr als ein Hauptdokument gefunden.")

        Dim dvMetaData As New DataView(dtMetaData)
        Dim dvParentChild As New DataView(dtParentChild)

        ' Finds the root document's own metadata row. This view is reused later with other
        ' filters.
        dvMetaData.RowFilter = String.Format("{0}='{1}'", colDef.SolrotiaGuid, mainSolrotiaGuids.First)
        If dvMetaData.Count = 0 Then Throw New ApplicationException("Hauptdokument in Metadaten nicht gefunden.")

        Dim rowMetadata As DataRow = dvMetaData(0).Row
        ' Val turns the stored text into a number, and non-numeric text gives 0. For example, "2"
        ' maps to Assembly.
        Dim swxModelType As ModelType = CInt(Val(rowMetadata.Item(osd.MetaData.DateitypSwx).ToString))
        Dim mengeChild As String = rowMetadata.Item(osd.MetaData.BMenge).ToString
        ' A missing or zero root quantity counts as one, so the later multiplication never
        ' collapses to zero from here.
        If String.IsNullOrEmpty(mengeChild) OrElse mengeChild = "0" Then mengeChild = "1"

        ' The root defaults to Projekt, while ParentChild rows default to Komponente when their
        ' list type is not recognised.
        Dim stuecklistentypMetaData As StuecklistentypEnum = GetStucklistenTyp(rowMetadata.Item(osd.MetaData.Stuecklistentyp).ToString, StuecklistentypEnum.Projekt)
        ' A component-type root always contributes a quantity of one.
        If stuecklistentypMetaData = StuecklistentypEnum.Komponente Then mengeChild = "1"

        ' Codes are compared case-insensitively; any unrecognised code keeps Projekt.
        Dim bMengeVon As BMengeVonEnum = BMengeVonEnum.Projekt
        Select Case rowMetadata.Item(osd.MetaData.BMengeVon).ToString.ToUpper

            Case "PJ" : bMengeVon = BMengeVonEnum.Projekt
            Case "P" : bMengeVon = BMengeVonEnum.Position
            Case "PJP" : bMengeVon = BMengeVonEnum.ProjektUndPosition
        End Select

        ' An assembly listed as Position takes only the project quantity, not the per-position
        ' quantities.
        If swxModelType = ModelType.Assembly AndAlso stuecklistentypMetaData = StuecklistentypEnum.Position Then bMengeVon = BMengeVonEnum.Projekt


        ' Used as the leading part of output position numbers in the Position branches; an empty
        ' value becomes "1".
        Dim pnummer As String = rowMetadata.Item(osd.MetaData.PNummer).ToString
        If String.IsNullOrEmpty(pnummer) Then pnummer = "1"

        Dim dateiname As String = rowMetadata.Item(osd.MetaData.Dateiname).ToString
        Dim konfiguration As String = rowMetadata.Item(osd.MetaData.Konfiguration).ToString


        ' The root's guid; QuantityCount and the PosNrDat pass compare parent guids against it.
        Dim solrotiaGuidChild As String = rowMetadata.Item(colDef.SolrotiaGuid).ToString
        ' The timestamp is stored on the root metadata row and reaches the database with the
        ' MetaData write at the end.
        rowMetadata.Item(colDef.Datum) = Date.Now.ToString

        ' Rejects any other file type before the ParentChild table is given its working columns.
        If swxModelType < ModelType.Part OrElse swxModelType > ModelType.Assembly Then Throw New ApplicationException(String.Format("Dateityp SOLIDWORKS ({0}) ist nicht 1 oder 2", osd.MetaData.DateitypSwx))

        ' Working columns start as DBNull in every row. Several later checks rely on that, such as
        ' the IS NOT NULL filter and the IsDBNull test before QuantityCount.
        dtParentChild.Columns.Add(colDef.PosNrTmp, GetType(String))
        dtParentChild.Columns.Add(colDef.PosNrDatTmp, GetType(String))
        dtParentChild.Columns.Add(colDef.PosNrAusgabeTmp, GetType(String))
        dtParentChild.Columns.Add(colDef.PosNrAusgabePosNrTmp, GetType(String))
        dtParentChild.Columns.Add(colDef.PosNrAusgabeLfdNrTmp, GetType(String))
        dtParentChild.Columns.Add(colDef.MengeTmp, GetType(String))
        dtParentChild.Columns.Add(colDef.MengeEbeneTmp, GetType(Long))
        dtParentChild.Columns.Add(colDef.MengeAusgabeTmp, GetType(String))
        ' Typed as the enum, so later reads go through CInt to compare the numeric list types.
        dtParentChild.Columns.Add(colDef.StuecklistentypTmp, GetType(StuecklistentypEnum))
        dtParentChild.Columns.Add(colDef.BMengeTmp, GetType(String))

        ' Joins each ParentChild row to the metadata of its child document. Rows without matching
        ' metadata are skipped here and keep DBNull working values.
        For Each pcRow In From pc As DataRow In dtParentChild.Rows
                          Join md As DataRow In dtMetaData.Rows On pc(colDef.Guid) Equals md(colDef.Guid) And pc(colDef.SolrotiaGuidChild) Equals md(colDef.SolrotiaGuid)
                          Select rowParentChild = pc, StklTyp = md(osd.MetaData.Stuecklistentyp).ToString, BMenge = md(osd.MetaData.BMenge).ToString
            pcRow.rowParentChild(colDef.MengeTmp) = pcRow.rowParentChild(colDef.Menge).ToString
            pcRow.rowParentChild(colDef.PosNrTmp) = pcRow.rowParentChild(colDef.Position).ToString
            pcRow.rowParentChild(colDef.StuecklistentypTmp) = StuecklistentypEnum.NotSet
            ' Here the default is Komponente, so a child whose list type is neither position nor
            ' component, including project, is treated as a component.
            pcRow.rowParentChild(colDef.StuecklistentypTmp) = GetStucklistenTyp(pcRow.StklTyp, StuecklistentypEnum.Komponente)
            ' A non-numeric per-position quantity falls back to one.
            If IsNumeric(pcRow.BMenge) Then
                pcRow.rowParentChild(colDef.BMengeTmp) = pcRow.BMenge
            Else
                pcRow.rowParentChild(colDef.BMengeTmp) = "1"
            End If
        Next

        ' True for P and PJP. For example, PJP gives 3 And 2 = 2, so per-position quantities take
        ' part.
        If (bMengeVon And BMengeVonEnum.Position) > 0 Then
            For Each rowPc As DataRow In dtParentChild.Rows
                ' Walks every row's path starting from the root document's list type, so each
                ' level is compared with the level directly above it.
                Dim typParent As StuecklistentypEnum = stuecklistentypMetaData
                Dim structureRows As List(Of DataRow) = GetStructureRows(rowPc, dtParentChild, colDef)
                ' GetStructureRows returns the row first and the root-most row last, so counting
                ' down walks from the top toward the row.
                For i As Integer = structureRows.Count - 1 To 0 Step -1
                    Dim structureRow As DataRow = structureRows(i)
                    Dim typRow As StuecklistentypEnum = CInt(structureRow(colDef.StuecklistentypTmp))
                    ' A Projekt or Position row is demoted to Komponente when its parent has the
                    ' same or a higher list type. Under a Projekt root a Position row stays, but a
                    ' Position directly under a Position becomes Komponente.
                    If typRow <> StuecklistentypEnum.Komponente AndAlso typRow <= typParent Then
                        typRow = StuecklistentypEnum.Komponente
                        structureRow(colDef.StuecklistentypTmp) = typRow
                    End If
                    ' Components never multiply the quantity, so their per-position quantity is
                    ' forced to one.
                    If typRow = StuecklistentypEnum.Komponente Then
                        structureRow(colDef.BMengeTmp) = "1"
                    ElseIf Not IsNumeric(structureRow(colDef.BMengeTmp).ToString) Then
                        structureRow(colDef.BMengeTmp) = "1"
                    End If
                    typParent = typRow
                Next
            Next
        End If

        ' The branch inserts rows that sit above or below the existing structure. The per-row pass
        ' after it treats these rows like the original ones.
        Select Case swxModelType
            '-------------------------------------------------------------------------------------------
            '> Part
            '-------------------------------------------------------------------------------------------
            Case ModelType.Part

                ' A fresh parent guid makes the root document a child of a new top row typed as
                ' project data.
                Dim solrotiaGuidParent As String = Guid.NewGuid.ToString

                Dim rowParentChild As DataRow = dtParentChild.NewRow
                rowParentChild(colDef.Guid) = taskId
                rowParentChild(colDef.SolrotiaGuidParent) = solrotiaGuidParent
                rowParentChild(colDef.SolrotiaGuidChild) = solrotiaGuidChild
                rowParentChild(colDef.Dateiname) = dateiname
                rowParentChild(colDef.Konfiguration) = konfiguration
                rowParentChild(colDef.Zeilentyp) = osd.Projektdaten.TypeName
                dtParentChild.Rows.Add(rowParentChild)

                ' Gives the new top guid its own metadata by copying every column of the root
                ' metadata row.
                Dim rowMetadataNew As DataRow = dtMetaData.NewRow
                For Each col As DataColumn In dtMetaData.Columns
                    rowMetadataNew(col.ColumnName) = rowMetadata(col.ColumnName)
                Next
                rowMetadataNew(colDef.SolrotiaGuid) = solrotiaGuidParent
                dtMetaData.Rows.Add(rowMetadataNew)


                ' Only rows that received a position number in the join pass are visited, so the
                ' new top row, which has none, is skipped.
                dvParentChild.RowFilter = String.Format("{0} IS NOT NULL", colDef.PosNrTmp)
                Dim dvParentChild2 As New DataView(dtParentChild)
                For Each rowDvPc As DataRowView In dvParentChild
                    ' If no row lists this row's child as its parent, the child is a leaf, and a
                    ' synthetic part row is hung beneath it.
                    dvParentChild2.RowFilter = String.Format("{0}='{1}'", colDef.SolrotiaGuidParent, rowDvPc(colDef.SolrotiaGuidChild))
                    If dvParentChild2.Count = 0 Then
                        Dim solrotiaGuidNew As String = Guid.NewGuid.ToString()
                        Dim rowParentChild2 As DataRow = dtParentChild.NewRow
                        rowParentChild2(colDef.Guid) = taskId
                        rowParentChild2(colDef.SolrotiaGuidParent) = rowDvPc(colDef.SolrotiaGuidChild).ToString
                        rowParentChild2(colDef.SolrotiaGuidChild) = solrotiaGuidNew
                        rowParentChild2(colDef.Dateiname) = rowDvPc(colDef.Dateiname)
                        rowParentChild2(colDef.Konfiguration) = rowDvPc(colDef.Konfiguration)

                        ' The synthetic row's position extends its parent's. For example, "3"
                        ' becomes "3.1" with quantity one.
                        rowParentChild2(colDef.PosNrTmp) = rowDvPc(colDef.PosNrTmp).ToString & ".1"
                        rowParentChild2(colDef.MengeTmp) = "1"
                        rowParentChild2(colDef.BMengeTmp) = "1"

                        dtParentChild.Rows.Add(rowParentChild2)

                        ' Copies the leaf's metadata to the synthetic child's new guid. The view
                        ' must find the leaf's metadata row.
                        Dim rowMetadataNew2 As DataRow = dtMetaData.NewRow
                        dvMetaData.RowFilter = String.Format("{0}='{1}'", colDef.SolrotiaGuid, rowDvPc(colDef.SolrotiaGuidChild).ToString)
                        For Each col As DataColumn In dtMetaData.Columns
                            rowMetadataNew2(col.ColumnName) = dvMetaData(0)(col.ColumnName)
                        Next
                        rowMetadataNew2(colDef.SolrotiaGuid) = solrotiaGuidNew
                        dtMetaData.Rows.Add(rowMetadataNew2)
                    End If
                Next

                ' For a position list, each row gets pnummer as its position number source. Rows
                ' of the root file output pnummer alone, and others output pnummer.PosNr; for
                ' example, pnummer 7 and PosNr 3 give "7.3".
                If stuecklistentypMetaData = StuecklistentypEnum.Position Then
                    For Each row As DataRow In dtParentChild.Rows
                        If String.IsNullOrEmpty(row(colDef.PosNrTmp).ToString) Then row(colDef.PosNrTmp) = "1"
                        row(colDef.PosNrDatTmp) = pnummer
                        ' The file name comparison ignores case.
                        If dateiname.Equals(row(colDef.Dateiname).ToString(), StringComparison.OrdinalIgnoreCase) Then
                            row(colDef.PosNrAusgabeTmp) = pnummer
                        Else
                            row(colDef.PosNrAusgabeTmp) = String.Format("{0}.{1}", pnummer, row(colDef.PosNrTmp).ToString)
                        End If
                    Next
                End If

            '-------------------------------------------------------------------------------------------
            '> Assembly
            '-------------------------------------------------------------------------------------------
            Case ModelType.Assembly


                ' As in the part case, a new top row with a fresh parent guid is placed above the
                ' root document.
                Dim rowParentChild As DataRow = dtParentChild.NewRow
                Dim solrotiaGuidParent As String = Guid.NewGuid.ToString

                rowParentChild(colDef.Guid) = taskId
                rowParentChild(colDef.SolrotiaGuidParent) = solrotiaGuidParent
                rowParentChild(colDef.SolrotiaGuidChild) = solrotiaGuidChild
                rowParentChild(colDef.Dateiname) = dateiname
                rowParentChild(colDef.Konfiguration) = konfiguration
                rowParentChild(colDef.Zeilentyp) = osd.Projektdaten.TypeName
                dtParentChild.Rows.Add(rowParentChild)

                ' Project and component lists keep the existing tree and add synthetic part rows.
                ' A position list instead inserts one position row between the top row and the
                ' root.
                Select Case stuecklistentypMetaData

                    Case StuecklistentypEnum.Projekt, StuecklistentypEnum.Komponente
                        ' Collects rows whose position number has no dot, together with their
                        ' child metadata. The tuple fields are child guid, file name,
                        ' configuration, position, per-position quantity, list type and metadata
                        ' row.
                        Dim dt As List(Of Tuple(Of String, String, String, String, String, String, DataRow)) = (
                            From pc As DataRow In dtParentChild.Rows
                            Join md As DataRow In dtMetaData.Rows On pc(colDef.Guid) Equals md(colDef.Guid) And pc(colDef.SolrotiaGuidChild) Equals md(colDef.SolrotiaGuid)
                            Where pc(colDef.PosNrTmp).ToString.Contains(".") = False
                            Select New Tuple(Of String, String, String, String, String, String, DataRow)(
                                pc(colDef.SolrotiaGuidChild).ToString,
                                pc(colDef.Dateiname).ToString,
                                pc(colDef.Konfiguration).ToString,
                                pc(colDef.PosNrTmp).ToString,
                                pc(colDef.BMengeTmp).ToString,
                                pc(colDef.StuecklistentypTmp).ToString,
                                md
                            )
                        ).ToList

                        ' Any collected row whose child has no children gets a synthetic part row
                        ' ".1" with quantity one, typed as part data.
                        For Each r As Tuple(Of String, String, String, String, String, String, DataRow) In dt
                            dvParentChild.RowFilter = String.Format("{0}='{1}'", colDef.SolrotiaGuidParent, r.Item1)
                            If dvParentChild.Count = 0 Then
                                Dim solrotiaGuidNew As String = Guid.NewGuid().ToString()

                                '------------------------------------------------------------------------------------------------------------------------
                                Dim rowParentChild2 As DataRow = dtParentChild.NewRow
                                rowParentChild2(colDef.Guid) = taskId
                                rowParentChild2(colDef.SolrotiaGuidParent) = r.Item1
                                rowParentChild2(colDef.SolrotiaGuidChild) = solrotiaGuidNew
                                rowParentChild2(colDef.Dateiname) = r.Item2
                                rowParentChild2(colDef.Konfiguration) = r.Item3
                                ' For example, position "4" produces "4.1".
                                rowParentChild2(colDef.PosNrTmp) = r.Item4 & ".1"
                                rowParentChild2(colDef.MengeTmp) = "1"
                                rowParentChild2(colDef.BMengeTmp) = "1"
                                rowParentChild2(colDef.Zeilentyp) = osd.Teiledaten.TypeName
                                rowParentChild2(colDef.StuecklistentypTmp) = r.Item6
                                dtParentChild.Rows.Add(rowParentChild2)
                                '------------------------------------------------------------------------------------------------------------------------
                                Dim rowMetadataNew2 As DataRow = dtMetaData.NewRow
                                ' The synthetic child's metadata is a copy of the leaf's metadata
                                ' row.
                                For Each col As DataColumn In dtMetaData.Columns
                                    rowMetadataNew2(col.ColumnName) = r.Item7(col.ColumnName)
                                Next
                                rowMetadataNew2(colDef.SolrotiaGuid) = solrotiaGuidNew
                                dtMetaData.Rows.Add(rowMetadataNew2)
                                '------------------------------------------------------------------------------------------------------------------------
                            End If
                        Next

                        ' Re-joins after the synthetic rows were added so they also receive a
                        ' position-number source from their own metadata.
                        Dim join = From pc As DataRow In dtParentChild.Rows
                                   Join md As DataRow In dtMetaData.Rows On pc(colDef.Guid) Equals md(colDef.Guid) And pc(colDef.SolrotiaGuidChild) Equals md(colDef.SolrotiaGuid)
                                   Select pc, pnummerMd = md(colDef.PNummer).ToString, parent = pc(colDef.SolrotiaGuidParent).ToString, stuecklistentyp = pc(colDef.StuecklistentypTmp)

                        For Each j In join
                            ' Rows directly under the root take their document's PNummer only if
                            ' they are Position type. Deeper rows always take it.
                            If j.parent.Equals(solrotiaGuidChild, StringComparison.OrdinalIgnoreCase) Then
                                If j.stuecklistentyp = StuecklistentypEnum.Position Then
                                    j.pc(colDef.PosNrDatTmp) = j.pnummerMd
                                End If
                            Else
                                j.pc(colDef.PosNrDatTmp) = j.pnummerMd
                            End If
                        Next

                    Case StuecklistentypEnum.Position
                        ' This guid becomes the position level between the new top row and the
                        ' root document.
                        Dim solrotiaPosGuid As String = Guid.NewGuid.ToString()

                        '------------------------------------------------------------------------------------------------------------------------
                        Dim rowParentChild2 As DataRow = dtParentChild.NewRow()
                        rowParentChild2(colDef.Guid) = taskId
                        ' The new row links the position guid to the root document.
                        rowParentChild2(colDef.SolrotiaGuidParent) = solrotiaPosGuid
                        rowParentChild2(colDef.SolrotiaGuidChild) = solrotiaGuidChild
                        rowParentChild2(colDef.Dateiname) = dateiname
                        rowParentChild2(colDef.Konfiguration) = konfiguration
                        rowParentChild2(colDef.Zeilentyp) = osd.Positionsdaten.TypeName
                        dtParentChild.Rows.Add(rowParentChild2)
                        ' Repointing the top row to the position guid gives the chain top row,
                        ' then position row, then root.
                        rowParentChild(colDef.SolrotiaGuidChild) = solrotiaPosGuid
                        '------------------------------------------------------------------------------------------------------------------------
                        Dim rowMetadataNew As DataRow = dtMetaData.NewRow
                        ' The position guid receives a copy of the root metadata.
                        For Each col As DataColumn In dtMetaData.Columns
                            rowMetadataNew(col.ColumnName) = rowMetadata(col.ColumnName)
                        Next
                        rowMetadataNew(colDef.SolrotiaGuid) = solrotiaPosGuid
                        dtMetaData.Rows.Add(rowMetadataNew)
                        '------------------------------------------------------------------------------------------------------------------------


                        For Each row As DataRow In dtParentChild.Rows
                            ' Every row, including the inserted ones, gets the same pnummer-based
                            ' output numbering as in the part case.
                            If String.IsNullOrEmpty(row(colDef.PosNrTmp).ToString) Then row(colDef.PosNrTmp) = "1"
                            row(colDef.PosNrDatTmp) = pnummer
                            If dateiname.Equals(row(colDef.Dateiname).ToString, StringComparison.OrdinalIgnoreCase) Then
                                row(colDef.PosNrAusgabeTmp) = pnummer
                            Else
                                row(colDef.PosNrAusgabeTmp) = String.Format("{0}.{1}", pnummer, row(colDef.PosNrTmp).ToString)
                            End If
                        Next
                End Select

        End Select

        ' Final pass. Each row gets its output position, split numbers, row type and quantities,
        ' plus edge data when it is a part row.
        For Each row As DataRow In dtParentChild.Rows

            ' The inserted top row, which belongs to the root file and is typed as project data,
            ' has every working value cleared, so it receives no position.
            If row(colDef.Dateiname).ToString.Equals(dateiname, StringComparison.OrdinalIgnoreCase) AndAlso
                row(colDef.Zeilentyp).ToString.Equals(osd.Projektdaten.TypeName) Then

                row(colDef.PosNrTmp) = DBNull.Value
                row(colDef.PosNrDatTmp) = DBNull.Value
                row(colDef.PosNrAusgabeTmp) = DBNull.Value
                row(colDef.PosNrAusgabePosNrTmp) = DBNull.Value
                row(colDef.PosNrAusgabeLfdNrTmp) = DBNull.Value
                row(colDef.MengeTmp) = DBNull.Value
                row(colDef.MengeEbeneTmp) = DBNull.Value
            End If

            ' For project and component lists, the output position is built from the PosNrDat of
            ' the nearest ancestor whose position has no dot.
            If (swxModelType = ModelType.Part OrElse swxModelType = ModelType.Assembly) AndAlso stuecklistentypMetaData <> StuecklistentypEnum.Position Then
                Dim posTmp As String = row(colDef.PosNrTmp).ToString
                Dim posDatTmp As String = row(colDef.PosNrDatTmp).ToString

                ' Walks up while parents still have dotted positions. The first dot-free ancestor
                ' supplies posDatTmp; for example, row "3.1" under "3" with PosNrDat "P100"
                ' becomes "P100.1".
                If posTmp.Contains(".") Then
                    Dim solrotiaGuidParent As String = row(colDef.SolrotiaGuidParent).ToString
                    Do Until String.IsNullOrEmpty(solrotiaGuidParent)
                        dvParentChild.RowFilter = String.Format("{0}='{1}'", colDef.SolrotiaGuidChild, solrotiaGuidParent)
                        solrotiaGuidParent = String.Empty
                        If dvParentChild.Count >= 0 Then
                            If dvParentChild(0)(colDef.PosNrTmp).ToString.Contains(".") Then
                                solrotiaGuidParent = dvParentChild(0)(colDef.SolrotiaGuidParent).ToString
                            Else
                                posDatTmp = dvParentChild(0)(colDef.PosNrDatTmp).ToString
                            End If
                        End If
                    Loop
                End If

                ' Without a position-number source the plain position is output.
                If String.IsNullOrEmpty(posDatTmp) Then
                    row(colDef.PosNrAusgabeTmp) = posTmp
                Else
                    If posTmp.Contains(".") Then
                        ' Mid from the first dot keeps the dot and everything after it. For
                        ' example, "3.1.2" keeps ".1.2".
                        posTmp = posDatTmp & Mid(posTmp, InStr(posTmp, "."))
                    Else
                        posTmp = posDatTmp
                    End If
                    row(colDef.PosNrAusgabeTmp) = posTmp
                End If
            End If

            ' A dotted output position marks a part data row and a plain one marks a position data
            ' row. An empty position leaves the type unchanged, so the top row stays project data.
            Dim pos As String = row(colDef.PosNrAusgabeTmp).ToString
            If Not String.IsNullOrEmpty(pos) Then
                If pos.Contains(".") Then
                    row(colDef.Zeilentyp) = osd.Teiledaten.TypeName
                Else
                    row(colDef.Zeilentyp) = osd.Positionsdaten.TypeName
                End If
            End If

            ' The text before the first dot is the position number, and the rest is the running
            ' number. For example, "7.3.1" gives "7" and "3.1".
            If InStr(pos, ".") > 0 Then
                row(colDef.PosNrAusgabePosNrTmp) = pos.Split("."c)(0)
                row(colDef.PosNrAusgabeLfdNrTmp) = Mid(pos, InStr(pos, ".") + 1)
            Else
                row(colDef.PosNrAusgabePosNrTmp) = pos
            End If


            ' Level quantities may already be filled by an earlier recursive call for a
            ' descendant. Only missing values are computed.
            If IsDBNull(row(colDef.MengeEbeneTmp)) Then row(colDef.MengeEbeneTmp) = QuantityCount(dtParentChild, row, QuantityType, solrotiaGuidChild, colDef)

            row(colDef.MengeAusgabeTmp) = DBNull.Value
            If Not IsDBNull(row(colDef.MengeEbeneTmp)) Then

                ' The multiplier starts at one and takes the root quantity when the project flag
                ' is set.
                Dim quantity As Long = 1
                If (bMengeVon And BMengeVonEnum.Projekt) > 0 AndAlso IsNumeric(mengeChild) Then
                    quantity = CLng(mengeChild)
                End If

                ' With the position flag, each numeric per-position quantity on the path, the row
                ' itself included, multiplies in. For example, root 2 and path values 1 and 3 give
                ' 6.
                If (bMengeVon And BMengeVonEnum.Position) > 0 Then
                    Dim structureRows As List(Of DataRow) = GetStructureRows(row, dtParentChild, colDef)
                    For Each structureRow As DataRow In structureRows
                        If IsNumeric(structureRow(colDef.BMengeTmp).ToString) Then quantity = quantity * CLng(structureRow(colDef.BMengeTmp).ToString)
                    Next
                End If

                ' Second-level mode scales position rows by the multiplier. Part rows with more
                ' than two number segments take their level quantity, and others take their own
                ' quantity.
                If QuantityType = QuantityTypeEnum.StructuralQuantitySecondLevel Then
                    Dim zeilentyp As String = row(colDef.Zeilentyp).ToString
                    Select Case zeilentyp
                        Case osd.Positionsdaten.TypeName
                            If Not IsNumeric(row(colDef.MengeTmp).ToString) Then row(colDef.MengeTmp) = "1"
                            row(colDef.MengeAusgabeTmp) = (row(colDef.MengeTmp) * quantity).ToString
                        Case osd.Teiledaten.TypeName
                            ' For example, "7.3.1" has three segments and uses the level quantity,
                            ' while "7.3" uses the row quantity.
                            If row(colDef.PosNrAusgabeTmp).ToString.Split("."c).Count > 2 Then
                                row(colDef.MengeAusgabeTmp) = row(colDef.MengeEbeneTmp).ToString
                            Else
                                If Not IsNumeric(row(colDef.MengeTmp).ToString) Then row(colDef.MengeTmp) = "1"
                                row(colDef.MengeAusgabeTmp) = row(colDef.MengeTmp).ToString
                            End If
                    End Select
                ElseIf Not row(colDef.Zeilentyp).ToString.Equals(osd.Projektdaten.TypeName) Then
                    ' In total mode every row except project data outputs level quantity times the
                    ' multiplier.
                    row(colDef.MengeAusgabeTmp) = (row(colDef.MengeEbeneTmp) * quantity).ToString
                End If
            End If

            ' For part rows, the edge columns of the child's metadata are rewritten. A side with a
            ' material gets a remapped processing order and zeroed mitre neighbours, and a side
            ' without one is blanked.
            If row(colDef.Zeilentyp).ToString.Equals(osd.Teiledaten.TypeName) Then
                dvMetaData.RowFilter = String.Format("{0}='{1}'", colDef.SolrotiaGuid, row(colDef.SolrotiaGuidChild).ToString)
                If dvMetaData.Count > 0 Then
                    Dim rowTeiledaten As DataRow = dvMetaData(0).Row
                    ' A side is skipped entirely when the XML definition gives no material column
                    ' for it.
                    If Not String.IsNullOrEmpty(colDef.OsdKanteMatLinks) Then
                        If Not String.IsNullOrEmpty(rowTeiledaten.Item(colDef.OsdKanteMatLinks).ToString) Then
                            rowTeiledaten.Item(colDef.OsdKanteLinksBearbeitungsreihenfolge) = Bearbeitungsreihenfolge(rowTeiledaten.Item(colDef.OsdKanteLinksBearbeitungsreihenfolge).ToString)
                            rowTeiledaten.Item(colDef.OsdKanteLinksVorgaenger) = "0"
                            rowTeiledaten.Item(colDef.OsdKanteLinksGehrungNachfolger) = "0"

                        Else
                            rowTeiledaten.Item(colDef.OsdKanteLinksBearbeitungsreihenfolge) = ""
                            rowTeiledaten.Item(colDef.OsdKanteLinksVorgaenger) = ""
                            rowTeiledaten.Item(colDef.OsdKanteLinksGehrungNachfolger) = ""
                        End If
                    End If

                    If Not String.IsNullOrEmpty(colDef.OsdKanteMatRechts) Then
                        If Not String.IsNullOrEmpty(rowTeiledaten.Item(colDef.OsdKanteMatRechts).ToString) Then
                            rowTeiledaten.Item(colDef.OsdKanteRechtsBearbeitungsreihenfolge) = Bearbeitungsreihenfolge(rowTeiledaten.Item(colDef.OsdKanteRechtsBearbeitungsreihenfolge).ToString)
                            rowTeiledaten.Item(colDef.OsdKanteRechtsVorgaenger) = "0"
                            rowTeiledaten.Item(colDef.OsdKanteRechtsGehrungNachfolger) = "0"

                        Else
                            rowTeiledaten.Item(colDef.OsdKanteRechtsBearbeitungsreihenfolge) = ""
                            rowTeiledaten.Item(colDef.OsdKanteRechtsVorgaenger) = ""
                            rowTeiledaten.Item(colDef.OsdKanteRechtsGehrungNachfolger) = ""
                        End If
                    End If

                    If Not String.IsNullOrEmpty(colDef.OsdKanteMatVorne) Then
                        If Not String.IsNullOrEmpty(rowTeiledaten.Item(colDef.OsdKanteMatVorne).ToString) Then
                            rowTeiledaten.Item(colDef.OsdKanteVorneBearbeitungsreihenfolge) = Bearbeitungsreihenfolge(rowTeiledaten.Item(colDef.OsdKanteVorneBearbeitungsreihenfolge).ToString)
                            rowTeiledaten.Item(colDef.OsdKanteVorneVorgaenger) = "0"
                            rowTeiledaten.Item(colDef.OsdKanteVorneGehrungNachfolger) = "0"

                        Else
                            rowTeiledaten.Item(colDef.OsdKanteVorneBearbeitungsreihenfolge) = ""
                            rowTeiledaten.Item(colDef.OsdKanteVorneVorgaenger) = ""
                            rowTeiledaten.Item(colDef.OsdKanteVorneGehrungNachfolger) = ""
                        End If
                    End If

                    If Not String.IsNullOrEmpty(colDef.OsdKanteMatHinten) Then
                        If Not String.IsNullOrEmpty(rowTeiledaten.Item(colDef.OsdKanteMatHinten).ToString) Then
                            rowTeiledaten.Item(colDef.OsdKanteHintenBearbeitungsreihenfolge) = Bearbeitungsreihenfolge(rowTeiledaten.Item(colDef.OsdKanteHintenBearbeitungsreihenfolge).ToString)
                            rowTeiledaten.Item(colDef.OsdKanteHintenVorgaenger) = "0"
                            rowTeiledaten.Item(colDef.OsdKanteHintenGehrungNachfolger) = "0"

                        Else
                            rowTeiledaten.Item(colDef.OsdKanteHintenBearbeitungsreihenfolge) = ""
                            rowTeiledaten.Item(colDef.OsdKanteHintenVorgaenger) = ""
                            rowTeiledaten.Item(colDef.OsdKanteHintenGehrungNachfolger) = ""
                        End If
                    End If

                    If Not String.IsNullOrEmpty(colDef.OsdKanteMatOben) Then
                        If Not String.IsNullOrEmpty(rowTeiledaten.Item(colDef.OsdKanteMatOben).ToString) Then
                            rowTeiledaten.Item(colDef.OsdKanteObenBearbeitungsreihenfolge) = Bearbeitungsreihenfolge(rowTeiledaten.Item(colDef.OsdKanteObenBearbeitungsreihenfolge).ToString)
                            rowTeiledaten.Item(colDef.OsdKanteObenVorgaenger) = "0"
                            rowTeiledaten.Item(colDef.OsdKanteObenGehrungNachfolger) = "0"

                        Else
                            rowTeiledaten.Item(colDef.OsdKanteObenBearbeitungsreihenfolge) = ""
                            rowTeiledaten.Item(colDef.OsdKanteObenVorgaenger) = ""
                            rowTeiledaten.Item(colDef.OsdKanteObenGehrungNachfolger) = ""
                        End If
                    End If

                    If Not String.IsNullOrEmpty(colDef.OsdKanteMatUnten) Then
                        If Not String.IsNullOrEmpty(rowTeiledaten.Item(colDef.OsdKanteMatUnten).ToString) Then
                            rowTeiledaten.Item(colDef.OsdKanteUntenBearbeitungsreihenfolge) = Bearbeitungsreihenfolge(rowTeiledaten.Item(colDef.OsdKanteUntenBearbeitungsreihenfolge).ToString)
                            rowTeiledaten.Item(colDef.OsdKanteUntenVorgaenger) = "0"
                            rowTeiledaten.Item(colDef.OsdKanteUntenGehrungNachfolger) = "0"

                        Else
                            rowTeiledaten.Item(colDef.OsdKanteUntenBearbeitungsreihenfolge) = ""
                            rowTeiledaten.Item(colDef.OsdKanteUntenVorgaenger) = ""
                            rowTeiledaten.Item(colDef.OsdKanteUntenGehrungNachfolger) = ""
                        End If
                    End If

                    ' When either veneer material column is configured, veneer order and direction
                    ' are set to "1".
                    If Not String.IsNullOrEmpty(colDef.OsdFurnierMat1) OrElse Not String.IsNullOrEmpty(colDef.OsdFurnierMat2) Then
                        If (Not String.IsNullOrEmpty(colDef.OsdFurnierMat1) AndAlso Not String.IsNullOrEmpty(rowTeiledaten.Item(colDef.OsdFurnierMat1).ToString)) OrElse (Not String.IsNullOrEmpty(colDef.OsdFurnierMat2) AndAlso Not String.IsNullOrEmpty(rowTeiledaten.Item(colDef.OsdFurnierMat2).ToString)) Then
                            rowTeiledaten.Item(colDef.OsdFunierBearbeitungsreihenfolge) = "1"
                            rowTeiledaten.Item(colDef.OsdFunierFurnierrichtung) = "1"
                        Else
                            rowTeiledaten.Item(colDef.OsdFunierBearbeitungsreihenfolge) = "1"
                            rowTeiledaten.Item(colDef.OsdFunierFurnierrichtung) = "1"
                        End If
                    End If
                End If
            End If

            ' Copies the working results into the configured output columns. The position-number
            ' and running-number columns are written only when the definition names them.
            row(colDef.PositionAusgabe) = row(colDef.PosNrAusgabeTmp)
            row(colDef.MengeAusgabe) = row(colDef.MengeAusgabeTmp)
            If Not String.IsNullOrEmpty(osd.ParentChild.PositionPosNr) Then row(colDef.PositionPosNr) = row(colDef.PosNrAusgabePosNrTmp)
            If Not String.IsNullOrEmpty(osd.ParentChild.PositionLfdNr) Then row(colDef.PositionLfdNr) = row(colDef.PosNrAusgabeLfdNrTmp)

            ' The parameter columns taken from the XML definition receive the split numbers and
            ' the output quantity as well.
            row(colDef.OsdPosition) = row(colDef.PosNrAusgabePosNrTmp)
            row(colDef.OsdLfdnr) = row(colDef.PosNrAusgabeLfdNrTmp)
            row(colDef.OsdMenge) = row(colDef.MengeAusgabeTmp)

        Next

        ' Writes back the modified tables. MetaData is keyed by task id and document guid, and
        ' ParentChild by task id, both link guids, file name and configuration.
        sql.Write(dtMetaData, "MetaData", (From col As String In {colDef.Guid, colDef.SolrotiaGuid} Select col).ToList)
        sql.Write(dtParentChild, "ParentChild", (From col As String In {colDef.Guid, colDef.SolrotiaGuidParent, colDef.SolrotiaGuidChild, colDef.Dateiname, colDef.Konfiguration} Select col).ToList)

    End Sub

    ''' <summary>
    ''' Reverses processing orders 1 to 4 onto 5 to 2 (1 becomes 5, 3 stays 3). Any other value,
    ''' including an empty one, becomes an empty string.
    ''' </summary>
    Private Function Bearbeitungsreihenfolge(rhf As String) As String
        Select Case rhf
            Case "1"
                Return "5"
            Case "2"
                Return "4"
            Case "3"
                Return "3"
            Case "4"
                Return "2"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Returns the row's quantity times the cached level quantity of its parent, recursing upward
    ''' and storing each parent's result in its MengeEbene column. The level argument counts how far
    ''' above the starting row the call is.
    ''' </summary>
    Private Function QuantityCount(dtPantentChild As DataTable, row As DataRow, qt As QuantityTypeEnum, mainSolrotiaGuid As String, col As ColumnDefinition, Optional level As Integer = 0) As Long
        Dim quantity As Long = 1
        If IsNumeric(row(col.MengeTmp).ToString) Then quantity = CLng(row(col.MengeTmp).ToString)
        ' Rows directly under the root document stop the recursion. In second-level mode such a
        ' row counts as one when reached as an ancestor (level > 0).
        If row(col.SolrotiaGuidParent).ToString.Equals(mainSolrotiaGuid, StringComparison.OrdinalIgnoreCase) Then
            If qt = QuantityTypeEnum.StructuralQuantitySecondLevel And level > 0 Then quantity = 1
        Else
            ' Finds the parent by matching its child guid, ignoring case. If none is found, for
            ' example above the top row, the row's own quantity is the result.
            Dim parentRow As Object = (From r In dtPantentChild.Rows Where r(col.SolrotiaGuidChild).ToString.Equals(row(col.SolrotiaGuidParent).ToString(), StringComparison.OrdinalIgnoreCase)).FirstOrDefault
            If parentRow IsNot Nothing Then
                If IsDBNull(parentRow(col.MengeEbeneTmp)) Then parentRow(col.MengeEbeneTmp) = QuantityCount(dtPantentChild, CType(parentRow, DataRow), qt, mainSolrotiaGuid, col, level + 1)
                ' Total-mode example: A (2) under the root, B (3) under A and C (4) under B give C
                ' 4 × 3 × 2 = 24.
                quantity = quantity * parentRow(col.MengeEbeneTmp)
            End If
        End If
        Return quantity
    End Function

    ''' <summary>
    ''' Recognises only position and component names, ignoring case; anything else, including
    ''' "projekt", yields the caller's default.
    ''' </summary>
    Private Function GetStucklistenTyp(valueMetaData As String, Optional defaultValue As StuecklistentypEnum = StuecklistentypEnum.Projekt) As StuecklistentypEnum
        Dim value As StuecklistentypEnum = defaultValue
        ' The enum member names are the accepted texts, so renaming a member changes which stored
        ' values match.
        Select Case valueMetaData.ToLower
            Case StuecklistentypEnum.Position.ToString.ToLower : value = StuecklistentypEnum.Position
            Case StuecklistentypEnum.Komponente.ToString.ToLower : value = StuecklistentypEnum.Komponente
        End Select
        Return value
    End Function

    ''' <summary>
    ''' Build a row list of the upper assembly levels.
    ''' </summary>
    ''' <param name="pc">ParentChild-Datarow</param>
    ''' <param name="dtParentChild">ParentChild-DataTable</param>
    ''' <param name="col">OsdSpecialColumnModel</param>
    ''' <returns>Row List of the Path from pc to the Root</returns>
    Private Function GetStructureRows(pc As DataRow, dtParentChild As DataTable, col As ColumnDefinition) As List(Of DataRow)
        ' The list starts with pc and appends each parent found by its child guid. For example, C
        ' under B under A gives C, B, A.
        Dim pcParentList As New List(Of DataRow)
        Dim pcTmp As DataRow = pc
        Do
            pcParentList.Add(pcTmp)
            ' The first row whose child guid equals the current parent guid is taken, ignoring
            ' case; when none exists the top has been reached.
            Dim rowObject As Object = (From r In dtParentChild.Rows Where r(col.SolrotiaGuidChild).ToString.Equals(pcTmp(col.SolrotiaGuidParent).ToString(), StringComparison.OrdinalIgnoreCase)).FirstOrDefault
            If rowObject Is Nothing Then
                Exit Do
            Else
                pcTmp = CType(rowObject, DataRow)
            End If
        Loop
        Return pcParentList
    End Function

End Class
