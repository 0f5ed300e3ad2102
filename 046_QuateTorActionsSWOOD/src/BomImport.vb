' Runs a bill-of-materials import by calling other actions in a fixed order and then merging their
' results in the MetaData table. Run first gets the open SolidWorks session and exports a report
' into a per-document folder. It then imports the exported XML under one GUID and the BOM table
' under the task GUID, and finally copies each Attribute column from the XML rows onto the
' matching BOM rows. The child actions share state only through context variables named by
' CSolidWorks, CGuidSwood and DpsTaskId, so the order of calls in Run matters.
Imports QuateTor.Interfaces
Imports QuateTor.Interfaces.CategoryOrderAttribute
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.CompilerServices

<ActionAttribute("{895D3407-4AF9-462E-A265-E53AF84CB897}",
                 Name:="BomImport",
                 Title:="BomImport_Title",
                 Description:="BomImport_Description",
                 Category:="Global_Category_Swood",
                 Position:=6,
                 AllowSubAction:=False,
                 UseTimeout:=True)>
<Obsolete("Use CreateReport instead")>
Partial Public Class BomImport
    Implements IAction

    ''' <summary>
    ''' Name of the context variable for the SolidWorks reference. Each child action receives this
    ''' name rather than an object, and Run sets the variable to Nothing after a successful run.
    ''' </summary>
    Private Const CSolidWorks As String = "BomImport_SOLIDWORKS"
    ''' <summary>
    ''' Name of the context variable that holds the XML import's GUID. Run reads it to select the
    ''' imported rows and optionally delete them, then sets it to Nothing.
    ''' </summary>
    Private Const CGuidSwood As String = "BomImport_GUID_SWOOD"
    ''' <summary>
    ''' Default for SwoodMetaDataAlias, with one alias per line, handed unchanged to the XML import
    ''' action. Instances whose SwoodMetaDataAlias has been set keep their own text.
    ''' </summary>
    Private Const CMetaDataAliasList As String = "Dateiname
PJ_Bezeichnung
PJ_Bemerkung
PJ_Nummer
PJ_Kunde
PJ_Bauvorhaben
PJ_Ort
PJ_Termin
PJ_Lieferart
PJ_Projektleiter
PJ_Arbeitsvorbereiter
PJ_Gewicht
PosNrDAT
PosBezeichnung
Bezeichnung
Bemerkung
Artikelnummer
Material
MakeOrBuy
Gewicht
Kosten
Lieferant
L-Artikelnummer
Hersteller
H-Artikelnummer
NC_PROGRAMM
Breite
Tiefe
Hoehe
OBERFLAECHE_OBEN
OBERFLAECHE_UNTEN
TRAEGER_MATERIAL
TRAEGER_MATERIAL_BESCHREIBUNG
TRAEGER_F_ZUSCHNITT
TRAEGER_FASERRICHTUNG
TRAEGER_FERTIG_LAENGE
TRAEGER_FERTIG_BREITE
TRAEGER_FERTIG_DICKE
TRAEGER_FERTIG_FASERRICHTUNG
TRAEGER_ZUSCHNITT_LAENGE
TRAEGER_ZUSCHNITT_BREITE
TRAEGER_ZUSCHNITT_DICKE
TRAEGER_ROH_LAENGE
TRAEGER_ROH_BREITE
TRAEGER_ROH_DICKE
BELAG_OBEN_MATERIAL
BELAG_OBEN_MATERIAL_BESCHREIBUNG
BELAG_OBEN_ZUSCHNITT_LAENGE
BELAG_OBEN_ZUSCHNITT_BREITE
BELAG_OBEN_ZUSCHNITT_DICKE
BELAG_OBEN_ZUSCHNITT_FASERRICHTUNG
BELAG_UNTEN_MATERIAL
BELAG_UNTEN_MATERIAL_BESCHREIBUNG
BELAG_UNTEN_ZUSCHNITT_LAENGE
BELAG_UNTEN_ZUSCHNITT_BREITE
BELAG_UNTEN_ZUSCHNITT_DICKE
BELAG_UNTEN_ZUSCHNITT_FASERRICHTUNG
KANTEN_ECKE_VL
KANTEN_ECKE_VR
KANTEN_ECKE_HL
KANTEN_ECKE_HR
KANTEN_REIHENFOLGE_VORNE
KANTEN_REIHENFOLGE_HINTEN
KANTEN_REIHENFOLGE_LINKS
KANTEN_REIHENFOLGE_RECHTS
KANTE_VORNE_MATERIAL
KANTE_VORNE_MATERIAL_BESCHREIBUNG
KANTE_VORNE_FERTIG_LAENGE
KANTE_VORNE_FERTIG_BREITE
KANTE_VORNE_FERTIG_DICKE
KANTE_VORNE_ZUSCHNITT_LAENGE
KANTE_VORNE_ZUSCHNITT_BREITE
KANTE_VORNE_ZUSCHNITT_DICKE
KANTE_HINTEN_MATERIAL
KANTE_HINTEN_MATERIAL_BESCHREIBUNG
KANTE_HINTEN_FERTIG_LAENGE
KANTE_HINTEN_FERTIG_BREITE
KANTE_HINTEN_FERTIG_DICKE
KANTE_HINTEN_ZUSCHNITT_LAENGE
KANTE_HINTEN_ZUSCHNITT_BREITE
KANTE_HINTEN_ZUSCHNITT_DICKE
KANTE_LINKS_MATERIAL
KANTE_LINKS_MATERIAL_BESCHREIBUNG
KANTE_LINKS_FERTIG_LAENGE
KANTE_LINKS_FERTIG_BREITE
KANTE_LINKS_FERTIG_DICKE
KANTE_LINKS_ZUSCHNITT_LAENGE
KANTE_LINKS_ZUSCHNITT_BREITE
KANTE_LINKS_ZUSCHNITT_DICKE
KANTE_RECHTS_MATERIAL
KANTE_RECHTS_MATERIAL_BESCHREIBUNG
KANTE_RECHTS_FERTIG_LAENGE
KANTE_RECHTS_FERTIG_BREITE
KANTE_RECHTS_FERTIG_DICKE
KANTE_RECHTS_ZUSCHNITT_LAENGE
KANTE_RECHTS_ZUSCHNITT_BREITE
KANTE_RECHTS_ZUSCHNITT_DICKE
"

    ''' <summary>
    ''' Selects which child action GetActionInstance creates; the numbers matter only to its Select
    ''' Case mapping onto action GUIDs.
    ''' </summary>
    Private Enum ActionTypeEnum
        SwoodXmlImport = 1
        BomTableToTempDb = 2
        GetOpenSwx = 3
    End Enum

#Region "Properties"
    ''' <summary>
    ''' Folder under which Run creates one subfolder per document. The value may contain variables,
    ''' which Run resolves and completes to a full path before use.
    ''' </summary>
    Private _ReportPath As String
    <CategoryOrder("Global_Category_Swood", CategoryPosition.First)>
    <DisplayName("BomImport_ReportPath_DisplayName")>
    <Description("BomImport_ReportPath_Description")>
    <PropertyOrder(1)>
    <Variable(False)>
    <Required>
    Public Property ReportPath() As String
        Get
            Return Me._ReportPath
        End Get
        Set(ByVal value As String)
            Me._ReportPath = value
        End Set
    End Property

    ''' <summary>
    ''' Passed as MetaDataAlias to the XML import action only; the BOM table action gets
    ''' BomTableMetaDataAlias instead.
    ''' </summary>
    Private _SwoodMetaDataAlias As String = CMetaDataAliasList
    <CategoryOrder("Global_Category_Swood", CategoryPosition.First)>
    <DisplayName("Global_MetaDataAlias_DisplayName")>
    <Description("Global_MetaDataAlias_Description")>
    <Editor(GetType(ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor))>
    <PropertyOrder(2)>
    <Variable(False)>
    Public Property SwoodMetaDataAlias() As String
        Get
            Return Me._SwoodMetaDataAlias
        End Get
        Set(ByVal value As String)
            Me._SwoodMetaDataAlias = value
        End Set
    End Property


    ''' <summary>
    ''' This and the next two settings reach the BOM table action as integers, so the enum numbers,
    ''' not their names, are what that action receives.
    ''' </summary>
    Private _CreateBomTable As CreateBomTableEnum = CreateBomTableEnum.Never
    <CategoryOrder("BomImport_Category_SolidWorks", CategoryPosition.Final)>
    <DisplayName("BomImport_CreateBomTable_DisplayName")>
    <Description("BomImport_CreateBomTable_Description")>
    <PropertyOrder(1)>
    Public Property CreateBomTable As CreateBomTableEnum
        Get
            Return _CreateBomTable
        End Get
        Set(ByVal value As CreateBomTableEnum)
            _CreateBomTable = value
        End Set
    End Property

    Private _BomType As BomTypeEnum = BomTypeEnum.IndentedNumberingTypeNone
    <CategoryOrder("BomImport_Category_SolidWorks", CategoryPosition.Final)>
    <DisplayName("BomImport_BomType_DisplayName")>
    <Description("BomImport_BomType_Description")>
    <PropertyOrder(2)>
    Public Property BomType As BomTypeEnum
        Get
            Return _BomType
        End Get
        Set(ByVal value As BomTypeEnum)
            _BomType = value
        End Set
    End Property

    Private _PartConfigurationGrouping As PartConfigurationGroupingEnum = PartConfigurationGroupingEnum.ConfigurationOfSamePartAsSeparateItem
    <CategoryOrder("BomImport_Category_SolidWorks", CategoryPosition.Final)>
    <DisplayName("BomImport_PartConfigurationGrouping_DisplayName")>
    <Description("BomImport_PartConfigurationGrouping_Description")>
    <PropertyOrder(3)>
    Public Property PartConfigurationGrouping As PartConfigurationGroupingEnum
        Get
            Return _PartConfigurationGrouping
        End Get
        Set(ByVal value As PartConfigurationGroupingEnum)
            _PartConfigurationGrouping = value
        End Set
    End Property

    Private _BomTableTemplate As String = ""
    <CategoryOrder("BomImport_Category_SolidWorks", CategoryPosition.Final)>
    <DisplayName("BomImport_BomTableTemplate_DisplayName")>
    <Description("BomImport_BomTableTemplate_Description")>
    <PropertyOrder(4)>
    <Variable(False)>
    Public Property BomTableTemplate As String
        Get
            Return _BomTableTemplate
        End Get
        Set(ByVal value As String)
            _BomTableTemplate = value
        End Set
    End Property

    ''' <summary>
    ''' This and the two alias texts below are forwarded unchanged to the BOM table action as
    ''' MainAssemblyProperties, MetaDataAlias and ParentChildAlias.
    ''' </summary>
    Private _BomTableMainAssemblyProperties As String = ""
    <CategoryOrder("BomImport_Category_SolidWorks", CategoryPosition.Final)>
    <DisplayName("BomImport_BomTableMainAssemblyProperties_DisplayName")>
    <Description("BomImport_BomTableMainAssemblyProperties_Description")>
    <Editor(GetType(ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor))>
    <PropertyOrder(5)>
    <Variable(False)>
    Public Property BomTableMainAssemblyProperties As String
        Get
            Return _BomTableMainAssemblyProperties
        End Get
        Set(ByVal value As String)
            _BomTableMainAssemblyProperties = value
        End Set
    End Property

    Private _BomTableMetaDataAlias As String = ""
    <CategoryOrder("BomImport_Category_SolidWorks", CategoryPosition.Final)>
    <DisplayName("BomImport_BomTableMetaDataAlias_DisplayName")>
    <Description("BomImport_BomTableMetaDataAlias_Description")>
    <Editor(GetType(ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor))>
    <PropertyOrder(6)>
    <Variable(False)>
    Public Property BomTableMetaDataAlias As String
        Get
            Return _BomTableMetaDataAlias
        End Get
        Set(ByVal value As String)
            _BomTableMetaDataAlias = value
        End Set
    End Property

    Private _BomTableParentChildAlias As String = ""
    <CategoryOrder("BomImport_Category_SolidWorks", CategoryPosition.Final)>
    <DisplayName("BomImport_BomTableParentChildAlias_DisplayName")>
    <Description("BomImport_BomTableParentChildAlias_Description")>
    <Editor(GetType(ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor))>
    <PropertyOrder(7)>
    <Variable(False)>
    Public Property BomTableParentChildAlias As String
        Get
            Return _BomTableParentChildAlias
        End Get
        Set(ByVal value As String)
            _BomTableParentChildAlias = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the name of a context variable rather than a connection. Run expects that variable to
    ''' hold a Dictionary(Of String, Object) accepted by SqlUtil.CheckDatasource, and it passes the
    ''' name itself on to both import actions.
    ''' </summary>
    Private _Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue
    <CategoryOrder("Global_Category_Datasource", CategoryPosition.Datasource)>
    <DisplayName("Global_Datasource_DisplayName")>
    <Description("Global_Datasource_Description")>
    <DefaultValue("Global_Datasource_DefaultValue")>
    <PropertyOrder(1)>
    <Variable(True)>
    <Required>
    Public Property Datasource() As String
        Get
            Return Me._Datasource
        End Get
        Set(ByVal value As String)
            Me._Datasource = value
        End Set
    End Property

    ''' <summary>
    ''' Name of the context variable that holds the task GUID, so with the default Run reads the
    ''' variable called GUID. The BOM table action receives this name as ProcessId, and the merge
    ''' updates the MetaData rows that carry that GUID.
    ''' </summary>
    Private _DpsTaskId As String = "GUID"
    <CategoryOrder("Global_Category_Output", CategoryPosition.Output)>
    <DisplayName("Global_DPSTaksID_DisplayName")>
    <Description("Global_DPSTaksID_Import_Description")>
    <PropertyOrder(1)>
    <Required>
    <Variable(True)>
    Public Property DpsTaskId As String
        Get
            Return _DpsTaskId
        End Get
        Set(ByVal value As String)
            _DpsTaskId = value
        End Set
    End Property

    ''' <summary>
    ''' When True, Run deletes the XML import's MetaData rows after their attributes have been
    ''' copied; when False those rows stay in the table under the CGuidSwood GUID.
    ''' </summary>
    Private _DeleteSwoodMetaData As Boolean = True
    <CategoryOrder("Global_Category_Output", CategoryPosition.Output)>
    <DisplayName("BomImport_DeleteSwoodMetaData_DisplayName")>
    <Description("BomImport_DeleteSwoodMetaData_Description")>
    <PropertyOrder(2)>
    Public Property DeleteSwoodMetaData As Boolean
        Get
            Return _DeleteSwoodMetaData
        End Get
        Set(ByVal value As Boolean)
            _DeleteSwoodMetaData = value
        End Set
    End Property
#End Region


    ''' <summary>
    ''' ReportPath and DpsTaskId are checked before the Try block, so those errors surface
    ''' unwrapped. Any exception inside the Try is rethrown as an ApplicationException formatted
    ''' with BomImport_Msg_Error, with the original kept as inner exception.
    ''' </summary>
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        ' Variables in ReportPath are resolved first, and PathCompletion then turns the result
        ' into the path used below; a setting that resolves to nothing is rejected separately.
        Dim outputReportPath = context.PathCompletion(context.Variable.Resolve(Me.ReportPath))
        If String.IsNullOrEmpty(Me.ReportPath) Then
            Throw New ApplicationException(My.Resources.Language.CreateReport_Msg_ExportPathMustBeSubmitted)
        End If
        If String.IsNullOrEmpty(outputReportPath) Then
            Throw New ApplicationException(My.Resources.Language.CreateReport_Msg_NoExportPathInVariable)
        End If
        context.Log(IRunContext.LogLevel.Info, $"{My.Resources.Language.BomImport_Title}: ReportPath = {outputReportPath}")
        If String.IsNullOrEmpty(Me.DpsTaskId) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDpsTaksId)
        End If

        Try
            Dim quarter = options.StepPercent / 4

            ' Runs before the other actions, which are all given the same CSolidWorks variable
            ' name.
            RunGetOpenSwx(context, options)

            ' The returned name becomes both the report subfolder and the XML file name. For
            ' example, ReportPath C:\Reports and filename Cab1 give C:\Reports\Cab1 and, later,
            ' C:\Reports\Cab1\Docs\Cab1.xml.
            Dim filename = GetFilename(context)
            If String.IsNullOrEmpty(filename) Then
                Throw New ApplicationException("Dateiname ist leer")
            End If
            Dim docReportPath = Path.Combine(outputReportPath, filename)
            ' Created before the emptiness check so that EnumerateFileSystemEntries has a folder
            ' to read.
            If Not Directory.Exists(docReportPath) Then
                Directory.CreateDirectory(docReportPath)
            End If
            context.Log(IRunContext.LogLevel.Info, $"{My.Resources.Language.BomImport_Title}: DocumentReportPath = {docReportPath}")

            ' A non-empty folder triggers a question. Yes deletes the folder recursively and
            ' recreates it, and No aborts the run. MsgBox blocks until answered, so this branch
            ' needs an interactive session.
            If Directory.EnumerateFileSystemEntries(docReportPath).Any Then
                If MsgBox($"Das Verzeichnis '{docReportPath}' ist nicht leer. Soll dieses geleert werden?", MsgBoxStyle.YesNo, My.Resources.Language.BomImport_Title) = MsgBoxResult.Yes Then
                    Directory.Delete(docReportPath, True)
                    Directory.CreateDirectory(docReportPath)
                Else
                    Throw New ApplicationException("Report Ordner ist nicht leer.")
                End If
            End If

            context.Log(IRunContext.LogLevel.Info, $"{My.Resources.Language.BomImport_Title}: Run CreateReport")
            ' Checks again that the folder exists just before the export, after the optional
            ' delete and recreate above.
            If Not Directory.Exists(docReportPath) Then
                If Directory.CreateDirectory(docReportPath) Is Nothing Then
                    Throw New ApplicationException($"{docReportPath} konnte nicht erstellt werden.")
                End If
            End If
            RunCreateReport(context, options, docReportPath)

            context.Log(IRunContext.LogLevel.Info, $"{My.Resources.Language.BomImport_Title}: Run SwoodXmlImport")
            ' The XML import receives CGuidSwood as its DpsTaskId, and Run reads the GUID of the
            ' imported rows from that variable right after.
            RunSwoodXmlImport(context, options, docReportPath, filename)

            Dim guidSwood = CType(context.Variable.Get(CGuidSwood), String)

            context.Log(IRunContext.LogLevel.Info, $"{My.Resources.Language.BomImport_Title}: Run BomTableToTempDb")
            RunBomTableToTempDb(context, options)
            ' The BOM table action was given DpsTaskId as ProcessId, and this variable supplies
            ' the GUID that selects its rows in the update below.
            Dim taskGuid = CType(context.Variable.Get(Me.DpsTaskId), String)
            context.Log(IRunContext.LogLevel.Info, $"{My.Resources.Language.BomImport_Title}: GUID = {taskGuid}")
            Dim datasourceDict As Dictionary(Of String, Object) = Nothing
            datasourceDict = CType(context.Variable.Get(Me.Datasource), Dictionary(Of String, Object))
            ' The dictionary must exist and pass SqlUtil.CheckDatasource before any SQL is run.
            If datasourceDict Is Nothing OrElse Not SqlUtil.CheckDatasource(datasourceDict) Then
                Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Me.Datasource))
            End If
            Dim util = New SqlUtil(datasourceDict)

            ' WHERE 1=0 returns no rows, only the table's columns, and those columns drive the SET
            ' list below.
            Dim sql = "SELECT * FROM MetaData WHERE 1=0"
            Dim dt = util.Read(sql, False)
            sql = "UPDATE SW SET "
            ' Each column whose name starts with Attribute, ignoring case, is copied. With
            ' Attribute01 to Attribute03 the loop builds UPDATE SW SET
            ' [Attribute01]=SWOOD.[Attribute01], [Attribute02]=SWOOD.[Attribute02],
            ' [Attribute03]=SWOOD.[Attribute03], followed by a trailing comma and space, which the
            ' next line cuts off.
            For Each dtcol As String In dt.Columns.Cast(Of DataColumn).Where(Function(c) c.ColumnName.StartsWith("Attribute", StringComparison.OrdinalIgnoreCase)).Select(Function(c) c.ColumnName)
                sql &= $"[{dtcol}]=SWOOD.[{dtcol}], "
            Next
            sql = sql.Substring(0, sql.Length - 2)

            ' Both aliases refer to the same MetaData table. Rows of the task GUID (SW) are paired
            ' with rows of the XML import GUID (SWOOD) that have equal Attribute01 and
            ' Attribute02, and SW takes SWOOD's Attribute values. SW rows without a partner keep
            ' their values.
            sql &= " FROM [Metadata] SW INNER JOIN [Metadata] SWOOD ON SW.[Attribute01]=SWOOD.[Attribute01] AND SW.[Attribute02]=SWOOD.[Attribute02] "
            ' Both GUIDs are embedded as SQL literals with single quotes doubled, so a quote
            ' inside a value stays part of the string.
            sql &= $"WHERE SW.GUID = '{Replace(taskGuid, "'", "''")}' AND SWOOD.GUID='{Replace(guidSwood, "'", "''")}'"
            context.Log(IRunContext.LogLevel.Info, $"{My.Resources.Language.BomImport_Title}: SQL = {sql}")
            util.Execute(sql)

            ' Runs only after the update, because the update reads the SWOOD rows that this
            ' deletes.
            If DeleteSwoodMetaData Then
                sql = $"DELETE FROM MetaData WHERE GUID = '{Replace(guidSwood, "'", "''")}'"
                util.Execute(sql)
            End If
            ' The shared variables are cleared only on success; after an exception they keep their
            ' values.
            context.Variable.Set(CSolidWorks, Nothing)
            context.Variable.Set(CGuidSwood, Nothing)
        Catch ex As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.BomImport_Msg_Error, ex.Message), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the action by GUID and hands it the SolidWorks variable name before running it.
    ''' </summary>
    Private Sub RunGetOpenSwx(context As IRunContext, options As IRunOptions)
        Dim action = GetActionInstance(context, ActionTypeEnum.GetOpenSwx)
        ' CObj makes the assignment late-bound, resolved by name at runtime. A child without the
        ' property throws MissingMemberException, which Run wraps.
        CObj(action).SolidWorks = CSolidWorks
        action.Run(context, options)
    End Sub

    Private Sub RunCreateReport(context As IRunContext, options As IRunOptions, docReportPath As String)
        ' CreateReport is constructed directly, so its properties are early-bound, unlike the
        ' three actions looked up by GUID.
        Dim action = New CreateReport()
        action.ExportPath = docReportPath
        action.SolidWorks = CSolidWorks
        action.Run(context, options)
    End Sub

    Private Sub RunSwoodXmlImport(context As IRunContext, options As IRunOptions, docReportPath As String, filename As String)
        ' The XML file is expected in the Docs subfolder of the report folder that CreateReport
        ' exported to, named after the document.
        Dim xmlFilePath = Path.Combine(docReportPath, "Docs", $"{filename}.xml")
        Dim action = GetActionInstance(context, ActionTypeEnum.SwoodXmlImport)
        With CObj(action)
            .XmlFile = xmlFilePath
            .MetaDataAlias = SwoodMetaDataAlias
            ' Datasource and CGuidSwood are passed as variable names, not values.
            .Datasource = Datasource
            .DpsTaskId = CGuidSwood
        End With
        action.Run(context, options)
    End Sub

    Private Sub RunBomTableToTempDb(context As IRunContext, options As IRunOptions)
        Dim action = GetActionInstance(context, ActionTypeEnum.BomTableToTempDb)
        With CObj(action)
            .SolidWorks = CSolidWorks
            .MainAssemblyProperties = Me.BomTableMainAssemblyProperties
            .MetaDataAlias = Me.BomTableMetaDataAlias
            .ParentChildAlias = Me.BomTableParentChildAlias

            ' Enums are passed as their integer values; for example, the default
            ' IndentedNumberingTypeNone goes over as 3 and CreateBomTableEnum.Never as 0.
            .CreateBomTable = CInt(Me.CreateBomTable)
            .BomType = CInt(Me.BomType)
            .PartConfigurationGrouping = CInt(Me.PartConfigurationGrouping)
            .BomTableTemplate = Me.BomTableTemplate
            .Datasource = Me.Datasource
            ' Gives the BOM table action the name of the task-GUID variable, which Run later reads
            ' for its update.
            .ProcessId = Me.DpsTaskId
        End With
        action.Run(context, options)
    End Sub

    ''' <summary>
    ''' Returns Nothing for a value outside ActionTypeEnum; the callers here pass only its three
    ''' members. The type itself is found through the context by GUID at runtime, late-bound.
    ''' </summary>
    Private Function GetActionInstance(context As IRunContext, act As ActionTypeEnum) As IAction
        Dim actionGuid As String
        Select Case act
            Case ActionTypeEnum.SwoodXmlImport
                actionGuid = "{0BC9E48D-F6CF-476D-BF93-E3DA8C491933}" 'SwoodXmlImport
            Case ActionTypeEnum.BomTableToTempDb
                actionGuid = "{8C617B25-AF62-46FE-8938-2D84448C790C}" 'BomTableToTempDb
            Case ActionTypeEnum.GetOpenSwx
                actionGuid = "{CF20340E-8A04-477F-9164-F35BE63073C8}" 'GetOpenSwx
            Case Else
                Return Nothing
        End Select

        Dim actionType = CType(CObj(context).GetActionTypeByGuid(actionGuid), Type)
        ' An unknown GUID yields no type, and that is reported with the GUID in the message.
        If actionType Is Nothing Then
            Throw New ApplicationException($"Aktion mit GUID '{actionGuid}' existiert nicht.")
        End If

        ' CreateInstance needs a public parameterless constructor. TryCast gives Nothing when the
        ' type is not an IAction, and that case is reported as a failed creation.
        Dim action = TryCast(Activator.CreateInstance(actionType), IAction)
        If action Is Nothing Then
            Throw New ApplicationException($"Konnte keine Instanz der Aktion mit der  GUID '{actionGuid}' erzeugen.")
        End If

        Return action
    End Function

    ''' <summary>
    ''' The values 0 to 2 reach the BOM table action through CInt, so renumbering them changes what
    ''' that action receives.
    ''' </summary>
    Public Enum CreateBomTableEnum
        <Description("BomImport_CreateBomTable_Enum_Never")> Never = 0
        <Description("BomImport_CreateBomTable_Enum_Always")> Always = 1
        <Description("BomImport_CreateBomTable_Enum_Unavailable")> Unavailable = 2
    End Enum

    ''' <summary>
    ''' Starts at 1, unlike CreateBomTableEnum; these numbers are what the BOM table action receives
    ''' as BomType.
    ''' </summary>
    Public Enum BomTypeEnum
        <Description("BomImport_BomType_Enum_PartsOnly")> PartsOnly = 1
        <Description("BomImport_BomType_Enum_TopLevelOnly")> TopLevelOnly = 2
        <Description("BomImport_BomType_Enum_IndentedNumberingTypeNone")> IndentedNumberingTypeNone = 3
        <Description("BomImport_BomType_Enum_IndentedNumberingTypeDetailed")> IndentedNumberingTypeDetailed = 4
        <Description("BomImport_BomType_Enum_IndentedNumberingTypeFlat")> IndentedNumberingTypeFlat = 5
    End Enum

    ''' <summary>
    ''' Sent as an integer from 1 to 3 to the BOM table action as PartConfigurationGrouping; the
    ''' default is 1.
    ''' </summary>
    Public Enum PartConfigurationGroupingEnum
        <Description("BomImport_PartConfigurationGrouping_Enum_ConfigurationOfSamePartAsSeparateItem")> ConfigurationOfSamePartAsSeparateItem = 1
        <Description("BomImport_PartConfigurationGrouping_Enum_AllConfigurationOfSamePartAsOneItem")> AllConfigurationOfSamePartAsOneItem = 2
        <Description("BomImport_PartConfigurationGrouping_Enum_ConfigurationWithSameNameAsOneItem")> ConfigurationWithSameNameAsOneItem = 3
    End Enum

End Class
