' Builds an XML export for one task ID from two SQL tables and writes it to a file. Run checks its
' inputs first: the task ID, the datasource variable, the output path and two alias sets, one for
' MetaData and one for ParentChild. It then reads every MetaData row and every ParentChild row for
' that ID. Each MetaData row is written under a single root node, and right after it come the
' ParentChild rows whose parent GUID matches it. Util then corrects empty collections across the
' whole tree before it is saved as indented XML. The database reads and the XML building share the
' one XmlDocument and its root DpsNode.
Imports QuateTor.Interfaces
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports System.Xml.Schema

Namespace eEvolution
''' <summary>
''' Registers the class as an action with a fixed GUID. Sub-actions and the timeout setting are both
''' switched off.
''' </summary>
<QuateTor.Interfaces.Action("{CDD9BC7E-1144-466B-BAC2-1D65CE90B6D0}", Name:="eEvolutionExport",
                          Title:="eEvolutionExport_Title",
                          Description:="eEvolutionExport_Description",
                          Category:="Global_Category_XmlExport",
                          Position:=15,
                          AllowSubAction:=False,
                          UseTimeout:=False)>
Public Class eEvolutionExport
    Implements IAction
    ''' <summary>
    ''' Default alias text for MetaData rows, with one entry per CRLF-separated line. Every path
    ''' starts at PDMEXPORT. Some lines hold two paths joined by "|", and paths use either "[]" or a
    ''' fixed index such as "[1]". The order and exact text matter because MetaDataAlias starts with
    ''' this value.
    ''' </summary>
    Private Const CMetaDataAliasList As String = _
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/ARTNR1|PDMEXPORT/STUECKLISTEN/STUECKLISTE[]/ARTNR1" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/INAKTIV" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/GESPERRT" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/SPERRLOGIN" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/SPERRTEXT" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/LAENDLOGIN" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/WGRUPNR" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/AGRUPNR" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/ABEZ1" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/ABEZ2" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/ABEZ3" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/ABEZ4" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/ABEZ5" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/ABEZ6" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/ABEZ7" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/ABEZ8" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/MENGENSCHL" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/MWSTSCHL" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/WAEHRUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/PREISKENNZ" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/GEBINDE" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/VOLUMEN" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/BILDPFAD" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/BILDPFAD2" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/TEXT1" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/AKTENEINTRAEGE/AKTENEINTRAG[1]/DATEI" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/AKTENEINTRAEGE/AKTENEINTRAG[1]/PFAD" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/AKTENEINTRAEGE/AKTENEINTRAG[1]/BESCHREIBUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/AKTENEINTRAEGE/AKTENEINTRAG[1]/DATUM" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/AKTENEINTRAEGE/AKTENEINTRAG[1]/EBUSINESS" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/AKTENEINTRAEGE/AKTENEINTRAG[1]/DOKUMENTTYP" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/AKTENEINTRAEGE/AKTENEINTRAG[2]/DATEI" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/AKTENEINTRAEGE/AKTENEINTRAG[2]/PFAD" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/AKTENEINTRAEGE/AKTENEINTRAG[2]/BESCHREIBUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/AKTENEINTRAEGE/AKTENEINTRAG[2]/DATUM" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/AKTENEINTRAEGE/AKTENEINTRAG[2]/EBUSINESS" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/AKTENEINTRAEGE/AKTENEINTRAG[2]/DOKUMENTTYP" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/AKTENEINTRAEGE/AKTENEINTRAG[3]/DATEI" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/AKTENEINTRAEGE/AKTENEINTRAG[3]/PFAD" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/AKTENEINTRAEGE/AKTENEINTRAG[3]/BESCHREIBUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/AKTENEINTRAEGE/AKTENEINTRAG[3]/DATUM" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/AKTENEINTRAEGE/AKTENEINTRAG[3]/EBUSINESS" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/AKTENEINTRAEGE/AKTENEINTRAG[3]/DOKUMENTTYP" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/AKTENEINTRAEGE/AKTENEINTRAG[4]/DATEI" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/AKTENEINTRAEGE/AKTENEINTRAG[4]/PFAD" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/AKTENEINTRAEGE/AKTENEINTRAG[4]/BESCHREIBUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/AKTENEINTRAEGE/AKTENEINTRAG[4]/DATUM" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/AKTENEINTRAEGE/AKTENEINTRAG[4]/EBUSINESS" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/AKTENEINTRAEGE/AKTENEINTRAG[4]/DOKUMENTTYP" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/KLASSIFIKATIONEN/KLASSIFIKATION[1]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/KLASSIFIKATIONEN/KLASSIFIKATION[2]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/KLASSIFIKATIONEN/KLASSIFIKATION[3]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/KLASSIFIKATIONEN/KLASSIFIKATION[4]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/KLASSIFIKATIONEN/KLASSIFIKATION[5]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/KLASSIFIKATIONEN/KLASSIFIKATION[6]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/KLASSIFIKATIONEN/KLASSIFIKATION[7]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/KLASSIFIKATIONEN/KLASSIFIKATION[8]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/KLASSIFIKATIONEN/KLASSIFIKATION[9]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/KLASSIFIKATIONEN/KLASSIFIKATION[10]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/KLASSIFIKATIONEN/KLASSIFIKATION[11]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/KLASSIFIKATIONEN/KLASSIFIKATION[12]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/KLASSIFIKATIONEN/KLASSIFIKATION[13]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/KLASSIFIKATIONEN/KLASSIFIKATION[14]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/KLASSIFIKATIONEN/KLASSIFIKATION[15]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/KLASSIFIKATIONEN/KLASSIFIKATION[16]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/KLASSIFIKATIONEN/KLASSIFIKATION[17]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/KLASSIFIKATIONEN/KLASSIFIKATION[18]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[1]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[1]/WERT" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[2]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[2]/WERT" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[3]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[3]/WERT" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[4]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[4]/WERT" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[5]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[5]/WERT" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[6]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[6]/WERT" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[7]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[7]/WERT" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[8]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[8]/WERT" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[9]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[9]/WERT" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[10]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[10]/WERT" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[11]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[11]/WERT" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[12]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[12]/WERT" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[13]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[13]/WERT" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[14]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[14]/WERT" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[15]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[15]/WERT" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[16]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[16]/WERT" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[17]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[17]/WERT" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[18]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/KLASSIFIKATIONSBAEUME/KLASSIFIKATIONSBAUM/MERKMALE/MERKMAL[18]/WERT" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/FERTIGUNGSVARIANTE|PDMEXPORT/STUECKLISTEN/STUECKLISTE[]/FERTIGUNGSVARIANTE" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/ARBEITSGAENGE/ARBEITSGANG[1]/BEZEICHNUNG|PDMEXPORT/STUECKLISTEN/STUECKLISTE[]/ARBEITSGAENGE/ARBEITSGANG[1]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/ARBEITSGAENGE/ARBEITSGANG[1]/ZEIT|PDMEXPORT/STUECKLISTEN/STUECKLISTE[]/ARBEITSGAENGE/ARBEITSGANG[1]/ZEIT" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/ARBEITSGAENGE/ARBEITSGANG[2]/BEZEICHNUNG|PDMEXPORT/STUECKLISTEN/STUECKLISTE[]/ARBEITSGAENGE/ARBEITSGANG[2]/BEZEICHNUNG" & vbCrLf &
      "PDMEXPORT/ARTIKELS/ARTIKEL[]/ARBEITSGAENGE/ARBEITSGANG[2]/ZEIT|PDMEXPORT/STUECKLISTEN/STUECKLISTE[]/ARBEITSGAENGE/ARBEITSGANG[2]/ZEIT"

    ''' <summary>
    ''' Default alias text for ParentChild rows, with five CRLF-separated paths under the
    ''' STUECKLISTE position element. Run passes it to AliasSetsUtil separately from the MetaData
    ''' list, so child rows are mapped only through these entries.
    ''' </summary>
    Private Const CParentChildAliasList As String = _
     "PDMEXPORT/STUECKLISTEN/STUECKLISTE[]/STUECKLISTENPOSITIONEN/STUECKLISTENPOSITION[]/POS" & vbCrLf &
     "PDMEXPORT/STUECKLISTEN/STUECKLISTE[]/STUECKLISTENPOSITIONEN/STUECKLISTENPOSITION[]/ARTNR1" & vbCrLf &
     "PDMEXPORT/STUECKLISTEN/STUECKLISTE[]/STUECKLISTENPOSITIONEN/STUECKLISTENPOSITION[]/ABEZ1" & vbCrLf &
     "PDMEXPORT/STUECKLISTEN/STUECKLISTE[]/STUECKLISTENPOSITIONEN/STUECKLISTENPOSITION[]/MENGE" & vbCrLf &
     "PDMEXPORT/STUECKLISTEN/STUECKLISTE[]/STUECKLISTENPOSITIONEN/STUECKLISTENPOSITION[]/FERTIGUNGSVARIANTE"

#Region "generic parameter"
    ''' <summary>
    ''' Raw task ID text, empty by default. Run resolves it through the context variables and fails
    ''' if the resolved value is empty. The value also selects rows by the GUID column in both
    ''' tables.
    ''' </summary>
    Private _DpsTaskId As String = ""
    <QuateTor.Interfaces.CategoryOrderAttribute("Global_Category_Input", 1),
    DisplayName("Global_DpsTaskId_DisplayName"),
    Description("Global_DpsTaskId_Description"),
    PropertyOrder(1),
    QuateTor.Interfaces.Variable(False),
    QuateTor.Interfaces.Required()>
    Public Property DpsTaskId() As String
        Get
            Return _DpsTaskId
        End Get
        Set(ByVal value As String)
            _DpsTaskId = value
        End Set
    End Property

    ''' <summary>
    ''' Passed unchanged to both AliasSetsUtil.GetAliasSet calls. When an alias set is not found,
    ''' Run reports the first line of the matching alias property as the set name.
    ''' </summary>
    Private _UseAliasSets As Boolean = False
    <QuateTor.Interfaces.CategoryOrderAttribute("Global_Category_Input", 1),
    DisplayName("Global_UseAliasSets_DisplayName"),
    Description("Global_UseAliasSets_Description"),
    PropertyOrder(2)>
    Public Property UseAliasSets() As Boolean
        Get
            Return _UseAliasSets
        End Get
        Set(ByVal value As Boolean)
            _UseAliasSets = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the MetaData alias text, which defaults to CMetaDataAliasList. Run hands it to
    ''' AliasSetsUtil and also takes its first CRLF-delimited line for the not-found error message.
    ''' </summary>
    Private _MetaDataAlias As String = CMetaDataAliasList
    <QuateTor.Interfaces.CategoryOrderAttribute("Global_Category_Input", 1),
     DisplayName("Global_MetaDataAlias_DisplayName"),
    Description("eEvolutionExport_MetaDataAlias_Description"),
   System.ComponentModel.Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor)),
    PropertyOrder(3),
    QuateTor.Interfaces.Variable(False)>
    Public Property MetaDataAlias() As String
        Get
            Return _MetaDataAlias
        End Get
        Set(ByVal value As String)
            _MetaDataAlias = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the ParentChild alias text, which defaults to CParentChildAliasList. It is handled the
    ''' same way as MetaDataAlias but yields the separate child alias set.
    ''' </summary>
    Private _ParentChildAlias As String = CParentChildAliasList
  <QuateTor.Interfaces.CategoryOrderAttribute("Global_Category_Input", 1),
     DisplayName("Global_ParentChildAlias_DisplayName"),
    Description("eEvolutionExport_ParentChildAlias_Description"),
  System.ComponentModel.Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor)),
   PropertyOrder(4),
   QuateTor.Interfaces.Variable(False)>
    Public Property ParentChildAlias() As String
        Get
            Return _ParentChildAlias
        End Get
        Set(ByVal value As String)
            _ParentChildAlias = value
        End Set
    End Property

    ''' <summary>
    ''' Name of a context variable, with a default taken from the language resources. Run reads that
    ''' variable as a dictionary of connection settings and checks it with SqlUtil.CheckDatasource
    ''' before any SqlUtil is built.
    ''' </summary>
    Private _Datasource As String = Global.QuateTor.Actions.Import_Export.My.Resources.Language.Global_Datasource_DefaultValue
    <QuateTor.Interfaces.CategoryOrderAttribute("Global_Category_Datasource", 2),
    DisplayName("Global_Datasource_DisplayName"),
    Description("Global_Datasource_Description"),
    DefaultValue("Global_Datasource_DefaultValue"),
    PropertyOrder(1),
    QuateTor.Interfaces.Variable(True),
    QuateTor.Interfaces.Required()>
    Public Property Datasource() As String
        Get
            Return _Datasource
        End Get
        Set(ByVal value As String)
            _Datasource = value
        End Set
    End Property


    ''' <summary>
    ''' When True, Run places a GUID comment before the root element and passes the flag on to every
    ''' Util.WriteRow call.
    ''' </summary>
    Private _DebugOutput As Boolean = False
    <QuateTor.Interfaces.CategoryOrderAttribute("Global_Category_ExtendedOptions", 3),
   DisplayName("Global_DebugOutput_DisplayName"),
   Description("Global_DebugOutput_Description"),
   PropertyOrder(1)>
    Public Property DebugOutput() As Boolean
        Get
            Return _DebugOutput
        End Get
        Set(ByVal value As Boolean)
            _DebugOutput = value
        End Set
    End Property

    ''' <summary>
    ''' Output path text, empty by default. Run resolves variables in it and then completes it with
    ''' context.PathCompletion; if the result is empty, Run throws before any database read.
    ''' </summary>
    Private _XmlFile As String = ""
    <QuateTor.Interfaces.CategoryOrderAttribute("Global_Category_Output", 4),
     DisplayName("Global_XmlFile_DisplayName"),
     Description("Global_XmlFile_Description"),
     PropertyOrder(1),
     QuateTor.Interfaces.Required(),
     QuateTor.Interfaces.Variable(False)>
    Public Property XmlFile() As String
        Get
            Return _XmlFile
        End Get
        Set(ByVal value As String)
            _XmlFile = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Checks the inputs and throws an ApplicationException at the first failure: task ID,
    ''' datasource, output file, MetaData alias set, then ParentChild alias set. Only after that
    ''' does it query the database, build the XML tree and write the file. Any failure from the
    ''' query step onward is wrapped in one localized error message.
    ''' </summary>
    Public Sub Run(ByVal context As QuateTor.Interfaces.IRunContext, ByVal options As QuateTor.Interfaces.IRunOptions) Implements QuateTor.Interfaces.IAction.Run

        ' The emptiness check below runs on the resolved value, so a variable reference that
        ' resolves to nothing is rejected just like a blank property.
        Dim sDpsTaskId As String = context.Variable.Resolve(DpsTaskId)

        If String.IsNullOrEmpty(sDpsTaskId) Then
            Throw New System.ApplicationException(My.Resources.Language.Global_Msg_NoDpsTaskId)
        End If

        'Get the db connection
        Dim dbSettings As Dictionary(Of String, Object) = context.Variable.Get(Datasource)
        ' OrElse stops at a Nothing dictionary, so CheckDatasource only ever receives a real
        ' settings dictionary. Both cases produce the same message, which names the variable.
        If dbSettings Is Nothing OrElse Not SqlUtil.CheckDatasource(dbSettings) Then
            'There is no DbSettings
            Throw New System.ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Datasource))
        End If
        ' The path is resolved and completed before the check, so the check applies to the final
        ' path that XmlWriter.Create will receive.
        Dim sXmlFile As String = context.PathCompletion(context.Variable.Resolve(XmlFile))

        If String.IsNullOrEmpty(sXmlFile) Then
            Throw New System.ApplicationException(My.Resources.Language.Global_Msg_XmlFileIsEmpty)
        End If

        Dim db As SqlUtil = New SqlUtil(dbSettings)

        Dim aliasSet As AliasSetsUtil.AliasSet = Nothing
        ' GetAliasSet fills aliasSet through its ByRef argument. Its three failure results each
        ' throw a different message, and any other result falls through to Case Else with aliasSet
        ' available for the export.
        Select Case AliasSetsUtil.GetAliasSet(context, UseAliasSets, MetaDataAlias, aliasSet)
            Case AliasSetsUtil.Result.NoAliasSet
                Throw New System.ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)
            Case AliasSetsUtil.Result.NoAlias
                Throw New System.ApplicationException(My.Resources.Language.Global_Msg_AliasSetNotFoundForMetaData)
            ' Split(...).First yields the text before the first CRLF. For example, a MetaDataAlias
            ' of "SetA" + CRLF + "..." reports "SetA" as the missing set name.
            Case AliasSetsUtil.Result.AliasSetNotFound
                '"Die angegebene ALIAS-Set ({0}) konnte nicht gefunden werden."
                Throw New System.ApplicationException(String.Format(My.Resources.Language.Global_Msg_AliasSetNameNotFoundForMetaData, Split(MetaDataAlias, vbCrLf).First))
            Case Else
        End Select

        Dim aliasSetChild As AliasSetsUtil.AliasSet = Nothing
        ' Same lookup for the ParentChild alias text into aliasSetChild. Its messages differ from
        ' the MetaData ones so the user can tell which of the two lists failed.
        Select Case AliasSetsUtil.GetAliasSet(context, UseAliasSets, ParentChildAlias, aliasSetChild)
            Case AliasSetsUtil.Result.NoAliasSet
                Throw New System.ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)
            Case AliasSetsUtil.Result.NoAlias
                Throw New System.ApplicationException(My.Resources.Language.Global_Msg_AliasSetNotFoundForParentChild)
            Case AliasSetsUtil.Result.AliasSetNotFound
                '"Die angegebene ALIAS-Set ({0}) konnte nicht gefunden werden."
                Throw New System.ApplicationException(String.Format(My.Resources.Language.Global_Msg_AliasSetNameNotFoundForParentChild, Split(ParentChildAlias, vbCrLf).First))
            Case Else
        End Select

        ' welche Root-Node nehmen
        Dim sRootNode As String = Util.GetRootNode(aliasSet)

        ' Everything from the first query to the file write sits inside this Try. The early Return
        ' for missing data also leaves from here without writing a file.
        Try
            ' Each single quote in the task ID is doubled so the value stays inside the SQL string
            ' literal; for example, ab'c becomes 'ab''c'. The interpolated {"GUID"} simply inserts
            ' the column name GUID.
            Dim dtMetadata As DataTable = db.Read($"SELECT * FROM MetaData WHERE {"GUID"}='{sDpsTaskId.Replace("'", "''")}'", False)

            ' With no MetaData rows, only a warning is logged. The ParentChild table is never
            ' queried and no output file is created or overwritten.
            If dtMetadata.Rows.Count = 0 Then
                context.Log(IRunContext.LogLevel.Warning, My.Resources.Language.Global_Msg_NoData)
                Return
            End If

            ' All ParentChild rows for the task are loaded once here and filtered in memory for
            ' each MetaData row below.
            Dim dtParentChild As DataTable = db.Read($"SELECT * FROM ParentChild WHERE {"GUID"}='{sDpsTaskId.Replace("'", "''")}'", False)
            Dim doc As XmlDocument = New XmlDocument()
            ' The root DpsNode is named by sRootNode, which comes from the MetaData alias set
            ' only. It is appended as the document element, so every row written later hangs below
            ' it.
            Dim rootDps As DpsNode = New DpsNode("", sRootNode, "", doc)
            doc.AppendChild(rootDps)

            If DebugOutput Then
                ' InsertBefore puts the comment ahead of the document element, so it appears at
                ' the top of the file next to the XML declaration.
                Dim xComment1 As XmlComment = rootDps.Document.CreateComment($"GUID={sDpsTaskId}")
                doc.InsertBefore(xComment1, rootDps)
            End If

            ' Each MetaData row is followed at once by its own children, so the writes alternate
            ' parent, its children, next parent, and so on, in the order the query returned the
            ' rows.
            For Each dr As DataRow In dtMetadata.Rows
                Dim sDpsGuidMetadata As String = dr("DPSGUID").ToString

                ' A MetaData row gets a key list holding only its own DPSGUID. Child rows below
                ' get two keys, parent and child, which WriteRow receives alongside the alias set.
                Util.WriteRow(dr, "MetaData", New List(Of String) From {sDpsGuidMetadata}, aliasSet, rootDps, DebugOutput)

                ' The parent GUID is compared as a string, exactly and case-sensitively, with the
                ' current DPSGUID. A ParentChild row whose DPSGUIDParent matches no MetaData row
                ' is never written. The whole child table is rescanned for every parent row.
                For Each drChild As DataRow In From r As DataRow In dtParentChild.Rows Where r("DPSGUIDParent").ToString.Equals(sDpsGuidMetadata)
                    Dim sDpsGuidParentChild As String = drChild("DPSGUIDChild").ToString
                    ' Child rows are mapped with aliasSetChild rather than aliasSet, and their
                    ' keys are the parent DPSGUID followed by DPSGUIDChild.
                    Util.WriteRow(drChild, "ParentChild", New List(Of String) From {sDpsGuidMetadata, sDpsGuidParentChild}, aliasSetChild, rootDps, DebugOutput)
                Next
            Next

            ' Rows ohne leere Collections richtigstellen (richtigstellen der RowCount-Attribute)
            Util.TraverseCheckForEmptyCollections(rootDps)

            ' The writer indents with tabs and writes the XML declaration. These settings affect
            ' only the file layout, not the tree built above.
            Dim setting As XmlWriterSettings = New XmlWriterSettings()
            setting.Indent = True
            setting.IndentChars = vbTab
            setting.OmitXmlDeclaration = False

            ' XmlWriter.Create creates the file, replacing any existing one at that path. The
            ' Using block closes the writer even if Save throws.
            Using xWriter As XmlWriter = XmlWriter.Create(sXmlFile, setting)
                doc.Save(xWriter)
            End Using

        Catch ex As Exception
            ' Every exception in the Try, whether from SQL, XML building or file I/O, becomes an
            ' ApplicationException whose text holds only ex.Message inside the localized error
            ' format.
            Throw New System.ApplicationException(String.Format(My.Resources.Language.Global_Msg_Error, ex.Message))

        End Try


    End Sub

End Class
End Namespace
