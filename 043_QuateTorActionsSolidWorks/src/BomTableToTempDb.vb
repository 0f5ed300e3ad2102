' Reads a bill of materials from the active SOLIDWORKS document into a DataTable and writes it to
' the MetaData and ParentChild tables of a data source, all under one new process GUID. Run checks
' the SOLIDWORKS and data source variables, then calls GetBomTable. GetBomTable either reads an
' existing BOM table or inserts one from a template, and copies its cells. For detailed indented
' numbering it also links rows by temporary parent and child GUIDs and renumbers the position
' column through NumberingHierarchical. Run then checks that the alias columns exist, reads
' main-document custom properties through GetCustomProperties, and lets FillDataTables turn
' everything into rows before inserting them and returning the GUID through the ProcessId
' variable.
#Region " Imports "

Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Data
Imports System.Diagnostics.CodeAnalysis
Imports System.Drawing.Design
Imports System.IO
Imports QuateTor.Interfaces
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

#End Region

''' <summary>
''' Exposed to the host as an action through the Action attribute, with timeouts switched off. The
''' public properties are its settings; most hold variable names or texts that Run resolves through
''' the run context.
''' </summary>
<Action("{8C617B25-AF62-46FE-8938-2D84448C790C}", Name:="BomTableToTempDb",
        Title:="BomTableToTempDb_Title", Description:="BomTableToTempDb_Description",
        Category:="BomTableToTempDb_Category", Position:=10, UseTimeout:=False)>
Public Class BomTableToTempDb
  Implements IAction

#Region " Enums"

  ''' <summary>
  ''' Decides whether GetBomTable may insert a BOM table from the template and what happens to that
  ''' table afterwards. Every value except Never requires an existing template file, which Run
  ''' checks.
  ''' </summary>
  Public Enum CreateBomTableEnum
    ''' <summary>
    ''' Only an existing table is read: the selected one first, otherwise the first BOM feature.
    ''' When none is found the run fails.
    ''' </summary>
    <Description("BomTableToTempDb_CreateBomTable_Enum_Never")>
    Never = 0

    ''' <summary>
    ''' The lookup for an existing table is skipped, so a new table is always inserted and read,
    ''' then deleted again.
    ''' </summary>
    <Description("BomTableToTempDb_CreateBomTable_Enum_Always")>
    Always = 1

    ''' <summary>
    ''' A new table is inserted only when no existing one is found, and it is deleted again after
    ''' its cells are read.
    ''' </summary>
    <Description("BomTableToTempDb_CreateBomTable_Enum_Unavailable")>
    Unavailable = 2

    ''' <summary>
    ''' Like Unavailable, but an inserted table stays in the document and is re-sorted with
    ''' DoNotChangeItemNumber set.
    ''' </summary>
    <Description("BomTableToTempDb_CreateBomTable_Enum_UnavailableAndKeepAndDoNotChangeItemNumber")>
    UnavailableAndKeepAndDoNotChangeItemNumber = 3
  End Enum

  ''' <summary>
  ''' Selects the BOM type and the indented numbering for an inserted table. The numeric values do
  ''' not follow the declaration order, and GetBomTable maps members by name, not by number.
  ''' </summary>
  Public Enum BomTypeEnum
    ''' <summary>
    ''' Maps to swBomType_PartsOnly and leaves the numbering type as swIndentedBOMNotSet.
    ''' </summary>
    <Description("BomTableToTempDb_BomType_Enum_PartsOnly")>
    PartsOnly = 1

    ''' <summary>
    ''' Maps to swBomType_TopLevelOnly, but is switched to PartsOnly when the document, or the
    ''' document a drawing view references, is a part.
    ''' </summary>
    <Description("BomTableToTempDb_BomType_Enum_TopLevelOnly")>
    TopLevelOnly = 2

    ''' <summary>
    ''' All six Indented members insert swBomType_Indented. None, Detailed and Flat pick the
    ''' numbering type, and the DetailedCutList variants also turn on the detailed cut list flag.
    ''' </summary>
    <Description("BomTableToTempDb_BomType_Enum_IndentedNumberingTypeNone")>
    IndentedNumberingTypeNone = 3

    <Description("BomTableToTempDb_BomType_Enum_IndentedNumberingTypeNoneDetailedCutList")>
    IndentedNumberingTypeNoneDetailedCutList = 6

    ''' <summary>
    ''' Only the two Detailed members make GetBomTable build parent-child GUID links from the dotted
    ''' bom positions and renumber the position column, and this applies to existing tables as well.
    ''' </summary>
    <Description("BomTableToTempDb_BomType_Enum_IndentedNumberingTypeDetailed")>
    IndentedNumberingTypeDetailed = 4

    <Description("BomTableToTempDb_BomType_Enum_IndentedNumberingTypeDetailedDetailedCutList")>
    IndentedNumberingTypeDetailedDetailedCutList = 7

    <Description("BomTableToTempDb_BomType_Enum_IndentedNumberingTypeFlat")>
    IndentedNumberingTypeFlat = 5

    <Description("BomTableToTempDb_BomType_Enum_IndentedNumberingTypeFlatDetailedCutList")>
    IndentedNumberingTypeFlatDetailedCutList = 8
  End Enum

  ''' <summary>
  ''' GetBomTable maps each member to the literal 1, 2 or 3 for
  ''' BomFeature.PartConfigurationGrouping. It is set only on a table that was just inserted.
  ''' </summary>
  Public Enum PartConfigurationGroupingEnum
    <Description("BomTableToTempDb_PartConfigurationGrouping_Enum_ConfigurationOfSamePartAsSeparateItem")>
    ConfigurationOfSamePartAsSeparateItem = 1

    <Description("BomTableToTempDb_PartConfigurationGrouping_Enum_AllConfigurationOfSamePartAsOneItem")>
    AllConfigurationOfSamePartAsOneItem = 2

    <Description("BomTableToTempDb_PartConfigurationGrouping_Enum_ConfigurationWithSameNameAsOneItem")>
    ConfigurationWithSameNameAsOneItem = 3
  End Enum

#End Region

#Region " Input Properties "

  ''' <summary>
  ''' Name of the run variable that must hold the running SldWorks instance. Run fails when the name
  ''' is empty, when the variable is missing, or when its value cannot be taken as SldWorks.
  ''' </summary>
  <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
  <DisplayName("Global_SolidWorks_DisplayName")>
  <Description("Global_SolidWorks_Description")>
  <DefaultValue("SOLIDWORKS")>
  <PropertyOrder(1)>
  <Variable(True)>
  <Required>
  Public Property SolidWorks As String = "SOLIDWORKS"

  ''' <summary>
  ''' Passed unchanged to AliasSetsUtil.GetAliasSet for all three alias texts below.
  ''' </summary>
  <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
  <DisplayName("Global_UseAliasSets_DisplayName")>
  <Description("Global_UseAliasSets_Description")>
  <PropertyOrder(2)>
  Public Property UseAliasSets As Boolean = False

  ''' <summary>
  ''' Alias text whose resulting names become both the columns of the main-document table and the
  ''' custom property names looked up for them. When its alias set is not found, the text's first
  ''' line is quoted in the error.
  ''' </summary>
  <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
  <DisplayName("BomTableToTempDb_MainAssemblyProperties_DisplayName")>
  <Description("BomTableToTempDb_MainAssemblyProperties_Description")>
  <Editor(GetType(MultilineStringEditor), GetType(UITypeEditor))>
  <PropertyOrder(3)>
  <Variable(False)>
  Public Property MainAssemblyProperties As String = ""

  ''' <summary>
  ''' Alias text listing BOM columns that fill MetaData Attribute01 onward, in that order. Every
  ''' listed column must exist in the BOM table. When the list comes back empty, FillDataTables uses
  ''' up to the first 50 BOM columns instead.
  ''' </summary>
  <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
  <DisplayName("BomTableToTempDb_MetaDataAlias_DisplayName")>
  <Description("BomTableToTempDb_MetaDataAlias_Description")>
  <Editor(GetType(MultilineStringEditor), GetType(UITypeEditor))>
  <PropertyOrder(4)>
  <Variable(False)>
  Public Property MetaDataAlias As String = ""

  ''' <summary>
  ''' Alias text listing BOM columns that fill the ParentChild Attribute columns in order. Each
  ''' listed column must exist in the BOM table.
  ''' </summary>
  <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
  <DisplayName("BomTableToTempDb_ParentChildAlias_DisplayName")>
  <Description("BomTableToTempDb_ParentChildAlias_Description")>
  <Editor(GetType(MultilineStringEditor), GetType(UITypeEditor))>
  <PropertyOrder(5)>
  <Variable(False)>
  Public Property ParentChildAlias As String = ""

#Region " Category: CreateBomTable "

  ''' <summary>
  ''' How the BOM table is obtained and whether an inserted table is kept; see CreateBomTableEnum.
  ''' </summary>
  <CategoryOrder("BomTableToTempDb_Category_CreateBomTable", CategoryOrderAttribute.CategoryPosition.Second)>
  <DisplayName("BomTableToTempDb_CreateBomTable_DisplayName")>
  <Description("BomTableToTempDb_CreateBomTable_Description")>
  <PropertyOrder(1)>
  Public Property CreateBomTable As CreateBomTableEnum = CreateBomTableEnum.Never

  ''' <summary>
  ''' Shapes only a table that is inserted. Its Detailed members, however, also trigger the
  ''' parent-child and position handling after any table is read.
  ''' </summary>
  <CategoryOrder("BomTableToTempDb_Category_CreateBomTable", CategoryOrderAttribute.CategoryPosition.Second)>
  <DisplayName("BomTableToTempDb_BomType_DisplayName")>
  <Description("BomTableToTempDb_BomType_Description")>
  <PropertyOrder(2)>
  Public Property BomType As BomTypeEnum = BomTypeEnum.IndentedNumberingTypeNone

  ''' <summary>
  ''' Applied only to a table that GetBomTable inserts.
  ''' </summary>
  <CategoryOrder("BomTableToTempDb_Category_CreateBomTable", CategoryOrderAttribute.CategoryPosition.Second)>
  <DisplayName("BomTableToTempDb_PartConfigurationGrouping_DisplayName")>
  <Description("BomTableToTempDb_PartConfigurationGrouping_Description")>
  <PropertyOrder(3)>
  Public Property PartConfigurationGrouping As PartConfigurationGroupingEnum =
      PartConfigurationGroupingEnum.ConfigurationOfSamePartAsSeparateItem

  ''' <summary>
  ''' Template path, resolved as a variable and completed through PathCompletion. It must exist
  ''' unless CreateBomTable is Never. In a drawing only the .sldbomtbt extension inserts a table,
  ''' and a weld table template is rejected.
  ''' </summary>
  <CategoryOrder("BomTableToTempDb_Category_CreateBomTable", CategoryOrderAttribute.CategoryPosition.Second)>
  <DisplayName("BomTableToTempDb_BomTableTemplate_DisplayName")>
  <Description("BomTableToTempDb_BomTableTemplate_Description")>
  <PropertyOrder(4)>
  <Variable(False)>
  Public Property BomTableTemplate As String = ""

#End Region

#End Region

#Region " Extended Options "

  ''' <summary>
  ''' Name of the BOM column, compared case-insensitively, whose empty cells are filled with a
  ''' document file name. Rows whose value here contains the \SWOODDesign\ segment are numbered last
  ''' by NumberingHierarchical.
  ''' </summary>
  <CategoryOrder("Global_Category_ExtendedOptions", CategoryOrderAttribute.CategoryPosition.Third)>
  <DisplayName("BomTableToTempDb_ColumnFilename_DisplayName")>
  <Description("BomTableToTempDb_ColumnFilename_Description")>
  <PropertyOrder(1)>
  <Variable(False)>
  Public Property ColumnFilename As String = String.Empty

  ''' <summary>
  ''' Name of the BOM column that NumberingHierarchical fills with dotted positions. When it is set,
  ''' the Position custom property of the document behind an inserted table also becomes the root
  ''' prefix.
  ''' </summary>
  <CategoryOrder("Global_Category_ExtendedOptions", CategoryOrderAttribute.CategoryPosition.Third)>
  <DisplayName("BomTableToTempDb_ColumnPosition_DisplayName")>
  <Description("BomTableToTempDb_ColumnPosition_Description")>
  <PropertyOrder(2)>
  <Variable(False)>
  Public Property ColumnPosition As String = String.Empty

#End Region

#Region " Datasource Properties "

  ''' <summary>
  ''' Name of the run variable holding the data source dictionary, which SqlUtil checks and then
  ''' uses for reading and inserting.
  ''' </summary>
  <CategoryOrder("Global_Category_Datasource", CategoryOrderAttribute.CategoryPosition.Fourth)>
  <DisplayName("Global_Datasource_DisplayName")>
  <Description("Global_Datasource_Description")>
  <DefaultValue("Global_Datasource_DefaultValue")>
  <PropertyOrder(1)>
  <Variable(True)>
  <Required>
  Public Property Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue

#End Region

#Region " Output Properties "

  ''' <summary>
  ''' Name of the run variable that receives the process GUID shared by every row written in this
  ''' run.
  ''' </summary>
  <CategoryOrder("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Fifth)>
  <DisplayName("BomTableToTempDb_ProcessID_DisplayName")>
  <Description("BomTableToTempDb_ProcessID_Description")>
  <DefaultValue("")>
  <PropertyOrder(1)>
  <Variable(True)>
  Public Property ProcessId As String = ""

#End Region

#Region " Methods "

  ''' <summary>
  ''' Inputs are checked in a fixed order: SOLIDWORKS variable, data source, template, active
  ''' document. The BOM is read before the alias sets are resolved, so an alias or column error can
  ''' still follow a table insertion or deletion in the document, but it always comes before any
  ''' database insert.
  ''' </summary>
  Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
    If String.IsNullOrEmpty(SolidWorks) Then
      Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariableForSolidWorks)
    End If
    ' Checked apart from the cast below, so that a missing variable and a value of the wrong type
    ' give different messages.
    If context.Variable.Get(SolidWorks) Is Nothing Then
      Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningSolidWorksInVariable, SolidWorks))
    End If
    Dim swApp As SldWorks
    Try
      ' Any failure while assigning the value to SldWorks is reported as the variable not holding
      ' SOLIDWORKS.
      swApp = context.Variable.Get(SolidWorks)
    Catch ex As Exception
      Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, SolidWorks))
    End Try

    If String.IsNullOrEmpty(Datasource) Then
      Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariableForDatasource)
    End If
    Dim dics As Dictionary(Of String, Object)
    ' The throw inside the Try is caught by the same handler and rethrown with the identical
    ' message. As a result, a missing variable, a wrong type and a failed SqlUtil.CheckDatasource
    ' all look alike to the caller.
    Try
      dics = context.Variable.Get(Datasource)
      If dics Is Nothing OrElse Not SqlUtil.CheckDatasource(dics) Then
        Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Datasource))
      End If
    Catch ex As Exception
      Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Datasource))
    End Try

    ' The template is resolved even for Never, but it is only checked and completed for the modes
    ' that may insert a table.
    Dim bomTemplateFile As String = context.Variable.Resolve(BomTableTemplate)
    Select Case CreateBomTable
      Case CreateBomTableEnum.Always, CreateBomTableEnum.Unavailable, CreateBomTableEnum.UnavailableAndKeepAndDoNotChangeItemNumber
        If String.IsNullOrEmpty(bomTemplateFile) Then
          Throw New ApplicationException(My.Resources.Language.BomTableToTempDb_Msg_BomTableTemplateIsEmpty)
        End If
        ' PathCompletion runs before File.Exists, so the existence check and the later insertion
        ' both use the completed path.
        bomTemplateFile = context.PathCompletion(bomTemplateFile)
        If Not File.Exists(bomTemplateFile) Then
          Throw New ApplicationException(String.Format(My.Resources.Language.BomTableToTempDb_Msg_BomTableTemplateUnavailible, bomTemplateFile))
        End If
    End Select

    ' The active document may be a drawing, an assembly or a part; GetBomTable branches on its
    ' type.
    Dim swModel As ModelDoc2 = swApp.ActiveDoc
    If swModel Is Nothing Then
      Throw New ApplicationException(My.Resources.Language.BomTableToTempDb_Msg_NoOpenDrawingFoundError)
    End If

    ' An empty resolved name switches off file name filling or position numbering in GetBomTable.
    Dim bomCol As String = context.Variable.Resolve(ColumnFilename)
    Dim bomColPos As String = context.Variable.Resolve(ColumnPosition)

    Dim bomAdded As Boolean = False
    Dim dtBom As DataTable = Nothing
    ' The previous CommandInProgress value is saved and restored in Finally. The flag is therefore
    ' forced on only while GetBomTable reads or changes the document, even when it throws.
    Dim inProgress As Boolean = swApp.CommandInProgress
    Try
      swApp.CommandInProgress = True
      dtBom = GetBomTable(swApp, swModel, CreateBomTable, bomTemplateFile, bomCol, bomColPos, bomAdded)
    Catch ex As Exception
      Throw ex
    Finally
      swApp.CommandInProgress = inProgress
    End Try
    Dim metaData As List(Of String) = Nothing
    ' All three alias texts are resolved the same way, and only the three failure results stop the
    ' run. For AliasSetNotFound, the first line of the alias text is quoted in the message.
    Select Case AliasSetsUtil.GetAliasSet(context, UseAliasSets, MetaDataAlias, metaData)
      Case AliasSetsUtil.Result.NoAliasSet
        Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)

      Case AliasSetsUtil.Result.NoAlias
        Throw New ApplicationException(My.Resources.Language.BomTableToTempDb_Msg_AliasSetNotFoundForMetaData)

      Case AliasSetsUtil.Result.AliasSetNotFound
        Throw New ApplicationException(String.Format(
                                       My.Resources.Language.BomTableToTempDb_Msg_AliasSetNameNotFoundForMetaData,
                                       Split(MetaDataAlias, vbCrLf).First))
    End Select

    Dim parentChild As List(Of String) = Nothing
    Select Case AliasSetsUtil.GetAliasSet(context, UseAliasSets, ParentChildAlias, parentChild)
      Case AliasSetsUtil.Result.NoAliasSet
        Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)

      Case AliasSetsUtil.Result.NoAlias
        Throw New ApplicationException(My.Resources.Language.BomTableToTempDb_Msg_AliasSetNotFoundForParentChild)

      Case AliasSetsUtil.Result.AliasSetNotFound
        Throw New ApplicationException(String.Format(
                                       My.Resources.Language.BomTableToTempDb_Msg_AliasSetNameNotFoundForParentChild,
                                       Split(ParentChildAlias, vbCrLf).First))
    End Select

    Dim mainAssemblyAlias As List(Of String) = Nothing
    Select Case AliasSetsUtil.GetAliasSet(context, UseAliasSets, MainAssemblyProperties, mainAssemblyAlias)
      Case AliasSetsUtil.Result.NoAliasSet
        Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)

      Case AliasSetsUtil.Result.NoAlias
        Throw New ApplicationException(My.Resources.Language.BomTableToTempDb_Msg_AliasSetNotFoundForMainAssemblyProperties)

      Case AliasSetsUtil.Result.AliasSetNotFound
        Throw New ApplicationException(String.Format(
                                       My.Resources.Language.BomTableToTempDb_Msg_AliasSetNameNotFoundForMainAssemblyProperties,
                                       Split(MainAssemblyProperties, vbCrLf).First))
    End Select

    ' Without main-document aliases this table has no columns and no rows, and FillDataTables then
    ' writes the header row without attributes.
    Dim mainAssembly As New DataTable
    If mainAssemblyAlias.Count > 0 Then
      For Each alias1 As String In mainAssemblyAlias
        ' Blank alias lines are skipped and names are trimmed before they become column names. A
        ' duplicate name makes Columns.Add throw.
        If Not String.IsNullOrEmpty(alias1.Trim) Then
          mainAssembly.Columns.Add(alias1.Trim, GetType(System.String))
        End If
      Next
      ' Adds exactly one row, which FillDataTables spreads over the header row's attributes.
      GetCustomProperties(swModel, mainAssembly)
    End If

    ' Runs before any database access, so a missing column stops the run without inserts. The
    ' message differs depending on whether the table was just inserted or already existed.
    For Each Column As String In metaData
      If Not dtBom.Columns.Contains(Column) Then
        If bomAdded Then
          Throw New ApplicationException(String.Format(
                                         My.Resources.Language.BomTableToTempDb_Msg_ColumnNotExistsInAddedBom,
                                         Column, My.Resources.Language.BomTableToTempDb_MetaDataAlias_DisplayName))
        Else
          Throw New ApplicationException(String.Format(
                                         My.Resources.Language.BomTableToTempDb_Msg_ColumnNotExistsInExistingBom,
                                         Column, My.Resources.Language.BomTableToTempDb_MetaDataAlias_DisplayName))
        End If
      End If
    Next
    ' Same check for the parent-child columns, with the parent-child display name in the message.
    For Each Column As String In parentChild
      If Not dtBom.Columns.Contains(Column) Then
        If bomAdded Then
          Throw New ApplicationException(String.Format(
                                         My.Resources.Language.BomTableToTempDb_Msg_ColumnNotExistsInAddedBom,
                                         Column, My.Resources.Language.BomTableToTempDb_ParentChildAlias_DisplayName))
        Else
          Throw New ApplicationException(String.Format(
                                         My.Resources.Language.BomTableToTempDb_Msg_ColumnNotExistsInExistingBom,
                                         Column, My.Resources.Language.BomTableToTempDb_ParentChildAlias_DisplayName))
        End If
      End If
    Next

    Dim dbUtil As New SqlUtil(dics)
    ' WHERE 1=0 returns no rows, only the column layout, so the new rows are built with the
    ' database's own column names and types.
    Dim dtMetaData As DataTable = dbUtil.Read("SELECT * FROM MetaData WHERE 1=0", False)
    Dim dtParentChild As DataTable = dbUtil.Read("SELECT * FROM ParentChild WHERE 1=0", False)

    ' FillDataTables may append default column names to metaData when it is empty.
    Dim processGuid As Guid = FillDataTables(dtMetaData, dtParentChild, dtBom, mainAssembly, metaData, parentChild)
    dbUtil.Insert(dtMetaData)
    dbUtil.Insert(dtParentChild)
    ' The GUID is published only after both inserts have returned.
    context.Variable.[Set](ProcessId, processGuid.ToString)
  End Sub

  ''' <summary>
  ''' Reads one value per column of mainAssembly from the document's custom properties and adds a
  ''' single row. For each name the resolved value is used when it is non-empty, otherwise the raw
  ''' expression text. Names found at neither level stay DBNull.
  ''' </summary>
  Private Sub GetCustomProperties(swModel As ModelDoc2, mainAssembly As DataTable)
    Dim mainRow As DataRow = mainAssembly.NewRow
    Dim cpm As CustomPropertyManager = swModel.Extension.CustomPropertyManager("")
    Dim propertyList As String() = TryCast(cpm.GetNames(), String())

    Dim cpmConf As CustomPropertyManager = Nothing
    Dim propertyConfList As String() = Nothing

    ' Drawings have no active configuration, so for them only the document-level manager is read.
    If swModel.GetType <> swDocumentTypes_e.swDocDRAWING Then
      cpmConf = swModel.Extension.CustomPropertyManager(CType(swModel.GetActiveConfiguration, Configuration).Name)
      propertyConfList = TryCast(cpmConf.GetNames(), String())
    End If

    For Each col As DataColumn In mainAssembly.Columns
      ' Name lookups are case-insensitive, and the configuration list wins. A property defined at
      ' both levels is taken from the configuration even when its value there is empty.
      If Not propertyConfList Is Nothing AndAlso propertyConfList.Contains(col.ColumnName, StringComparer.OrdinalIgnoreCase) Then
        Dim propertyExpValue As String = String.Empty
        Dim propertyExpResValue As String = String.Empty
        If cpmConf.Get4(col.ColumnName, False, propertyExpValue, propertyExpResValue) Then
          If Not String.IsNullOrEmpty(propertyExpResValue) Then
            mainRow(col.ColumnName) = propertyExpResValue
          Else
            mainRow(col.ColumnName) = propertyExpValue
          End If
        End If
      ElseIf Not propertyList Is Nothing AndAlso propertyList.Contains(col.ColumnName, StringComparer.OrdinalIgnoreCase) Then
        Dim propertyExpValue As String = String.Empty
        Dim propertyExpResValue As String = String.Empty
        If cpm.Get4(col.ColumnName, False, propertyExpValue, propertyExpResValue) Then
          If Not String.IsNullOrEmpty(propertyExpResValue) Then
            mainRow(col.ColumnName) = propertyExpResValue
          Else
            mainRow(col.ColumnName) = propertyExpValue
          End If
        End If
      End If
    Next
    mainAssembly.Rows.Add(mainRow)
  End Sub

  ''' <summary>
  ''' Finds or inserts a BOM table and copies the first table annotation's cells into a DataTable
  ''' with one column per kept table column. It then deletes or re-sorts an inserted table. For the
  ''' Detailed BOM types it also adds the Tmp_DPSGUIDParent and Tmp_DPSGUIDChild link columns and
  ''' renumbers positions. bomAdded is reset on entry and set to True only when this call inserted a
  ''' table.
  ''' </summary>
  Private Function GetBomTable(swApp As SldWorks, swModel As ModelDoc2, createBomTableTable As CreateBomTableEnum,
                               bomTableTemplateFile As String, colFilename As String,
                               colPosition As String, ByRef bomAdded As Boolean) As DataTable
    Dim swSelMgr As SelectionMgr = swModel.SelectionManager
    Dim swTableAnnotations As New List(Of TableAnnotation)
    Dim swBomTableAnnotation As BomTableAnnotation = Nothing
    Dim dtTable As New DataTable

    ' Column titles equal to these names, case-insensitive and after markup is stripped, are not
    ' copied. The empty entry drops untitled columns, and the others drop GUID columns already
    ' present in the table.
    Dim lstIgnore As List(Of String) = New String() {"", "guid", "dpsguid", "dpsguidparent", "dpsguidchild"}.ToList()

    bomAdded = False

    'Add selected BomTable to tableList
    Select Case createBomTableTable
      ' Always skips this lookup entirely, so the table list stays empty and a new table is
      ' inserted below.
      Case CreateBomTableEnum.Never, CreateBomTableEnum.Unavailable,
             CreateBomTableEnum.UnavailableAndKeepAndDoNotChangeItemNumber

        Try
          ' Only the first selected object is considered, and only when it is an annotation table.
          ' Any API error here is swallowed so the feature scan below still runs.
          If swSelMgr.GetSelectedObjectType3(1, -1) = swSelectType_e.swSelANNOTATIONTABLES Then
            Dim selectedTable As TableAnnotation = TryCast(swSelMgr.GetSelectedObject6(1, -1), TableAnnotation)
            If selectedTable IsNot Nothing Then
              swTableAnnotations.Add(selectedTable)
            End If
          End If
        Catch ex As Exception
          'Ignore error
        End Try
        If swTableAnnotations.Count = 0 Then
          ' Fallback: the first BomFeat feature that returns table annotations supplies them, and
          ' the scan stops there, so later BOM features are ignored.
          Dim objFeatures = swModel.FeatureManager.GetFeatures(False)
          For Each feat As Feature In objFeatures
            If feat.GetTypeName2 = "BomFeat" Then
              Dim tables As Object = feat.GetSpecificFeature2.GetTableAnnotations()
              If tables IsNot Nothing Then
                swTableAnnotations.AddRange(CType(tables, IEnumerable).Cast(Of Object).Cast(Of TableAnnotation))
                Exit For
              End If
            End If
          Next
        End If
        ' In the Unavailable modes an empty list just leads to insertion below; only Never fails
        ' here.
        If createBomTableTable = CreateBomTableEnum.Never AndAlso swTableAnnotations.Count = 0 Then
          Throw New ApplicationException(My.Resources.Language.BomTableToTempDb_Msg_NoBomTableFoundError)
        End If
    End Select

    'Create BomTable
    Dim addedBomCustomPosition As String = String.Empty
    ' Insertion happens only when nothing was found, so in the Unavailable modes an existing table
    ' always takes precedence over the template.
    If swTableAnnotations.Count = 0 Then
      Select Case swModel.GetType
        Case swDocumentTypes_e.swDocDRAWING
          'Activate first sheet
          Dim swDraw As DrawingDoc = swModel
          ' The first sheet is activated so that its views are walked and the table is placed
          ' there.
          Dim swSheet As Sheet = swDraw.Sheet(swDraw.GetSheetNames(0))

          If Not (swDraw.GetCurrentSheet.GetName.Equals(swSheet.GetName)) Then
            swDraw.ActivateSheet(swSheet.GetName)
          End If

          ' Views named like the sheet are skipped, which excludes the sheet entry that
          ' GetFirstView yields first. The loop stops at the first model view whose insertion
          ' returns table annotations.
          Dim swView As View = swDraw.GetFirstView
          While Not swView Is Nothing
            If Not swSheet.GetName.Equals(swView.Name) Then

              Dim referencedConfiguration As String = swView.ReferencedConfiguration
              Dim viewBomType As BomTypeEnum = BomType
              Dim referencedDocument As ModelDoc2 = swView.ReferencedDocument
              ' A top-level-only BOM is switched to parts-only for a view that shows a part.
              If referencedDocument IsNot Nothing AndAlso referencedDocument.GetType = swDocumentTypes_e.swDocPART AndAlso viewBomType = BomTypeEnum.TopLevelOnly Then
                viewBomType = BomTypeEnum.PartsOnly 'Instead of top level only, swTopLevelOnly
              End If

              Dim topLevelBomType As swBomType_e
              Select Case viewBomType
                Case BomTypeEnum.PartsOnly
                  topLevelBomType = swBomType_e.swBomType_PartsOnly
                Case BomTypeEnum.TopLevelOnly
                  topLevelBomType = swBomType_e.swBomType_TopLevelOnly
                Case BomTypeEnum.IndentedNumberingTypeNone, BomTypeEnum.IndentedNumberingTypeNoneDetailedCutList,
                     BomTypeEnum.IndentedNumberingTypeDetailed, BomTypeEnum.IndentedNumberingTypeDetailedDetailedCutList,
                     BomTypeEnum.IndentedNumberingTypeFlat, BomTypeEnum.IndentedNumberingTypeFlatDetailedCutList
                  topLevelBomType = swBomType_e.swBomType_Indented
              End Select
              ' Numbering is derived from BomType rather than viewBomType. Both give
              ' swIndentedBOMNotSet for the two non-indented choices, so the substitution above
              ' does not change the numbering.
              Dim indentedNumberingType As swNumberingType_e = swNumberingType_e.swIndentedBOMNotSet
              Dim swBomCutList As Boolean = False
              Select Case BomType
                Case BomTypeEnum.IndentedNumberingTypeNone
                  indentedNumberingType = swNumberingType_e.swNumberingType_None
                Case BomTypeEnum.IndentedNumberingTypeNoneDetailedCutList
                  indentedNumberingType = swNumberingType_e.swNumberingType_None
                  swBomCutList = True
                Case BomTypeEnum.IndentedNumberingTypeDetailed
                  indentedNumberingType = swNumberingType_e.swNumberingType_Detailed
                Case BomTypeEnum.IndentedNumberingTypeDetailedDetailedCutList
                  indentedNumberingType = swNumberingType_e.swNumberingType_Detailed
                  swBomCutList = True
                Case BomTypeEnum.IndentedNumberingTypeFlat
                  indentedNumberingType = swNumberingType_e.swNumberingType_Flat
                Case BomTypeEnum.IndentedNumberingTypeFlatDetailedCutList
                  indentedNumberingType = swNumberingType_e.swNumberingType_Flat
                  swBomCutList = True
              End Select

              Dim tables As Object
              ' Select Case 0 picks the branch whose case-insensitive String.Compare returns 0,
              ' that is, the one matching the template extension. Any other extension leaves
              ' tables as Nothing, so the loop moves on and, with no table inserted, ends in the
              ' no-view error.
              Select Case 0
                Case String.Compare(Path.GetExtension(bomTableTemplateFile), ".sldbomtbt", True)
                  ' Inserted at position 0,0 of the view for its referenced configuration, using
                  ' the numbering type and cut list flag chosen above.
                  swBomTableAnnotation = swView.InsertBomTable4(False, 0, 0,
                                                             1, topLevelBomType, referencedConfiguration,
                                                             bomTableTemplateFile, True, indentedNumberingType, swBomCutList)
                  Select Case PartConfigurationGrouping
                    Case PartConfigurationGroupingEnum.ConfigurationOfSamePartAsSeparateItem
                      swBomTableAnnotation.BomFeature.PartConfigurationGrouping = 1

                    Case PartConfigurationGroupingEnum.AllConfigurationOfSamePartAsOneItem
                      swBomTableAnnotation.BomFeature.PartConfigurationGrouping = 2

                    Case PartConfigurationGroupingEnum.ConfigurationWithSameNameAsOneItem
                      swBomTableAnnotation.BomFeature.PartConfigurationGrouping = 3
                  End Select
                  tables = swBomTableAnnotation.BomFeature.GetTableAnnotations()

                Case String.Compare(Path.GetExtension(bomTableTemplateFile), ".sldwldtbt", True)
                  Throw New ApplicationException("Weld tables are not supported.")
              End Select
              If tables IsNot Nothing Then
                swTableAnnotations.AddRange(CType(tables, IEnumerable).Cast(Of Object).Cast(Of TableAnnotation))

                ' The Position custom property of the view's document, looked up in the
                ' configuration first, becomes the root prefix passed to NumberingHierarchical.
                If Not String.IsNullOrEmpty(colPosition) AndAlso Not referencedDocument Is Nothing Then
                  addedBomCustomPosition = GetCustomProperty(referencedDocument, referencedConfiguration, "Position")
                End If
                Exit While
              End If
            End If
            swView = swView.GetNextView
          End While

          ' Reached when no view produced a table, for example a sheet without model views or a
          ' template with another extension.
          If swBomTableAnnotation Is Nothing Then
            Throw New ApplicationException(My.Resources.Language.BomTableToTempDb_Msg_NoViewInDrawing)
          End If
        Case Else
          ' For a part or assembly the table is inserted through the document extension for the
          ' active configuration, using the same type mapping as the drawing branch.
          Dim activeConfiguration As String = swModel.ConfigurationManager.ActiveConfiguration.Name
          Dim docBomType As BomTypeEnum = BomType
          If swModel.GetType = swDocumentTypes_e.swDocPART AndAlso docBomType = BomTypeEnum.TopLevelOnly Then
            docBomType = BomTypeEnum.PartsOnly
          End If

          Dim topLevelBomType As swBomType_e
          Select Case docBomType
            Case BomTypeEnum.PartsOnly
              topLevelBomType = swBomType_e.swBomType_PartsOnly
            Case BomTypeEnum.TopLevelOnly
              topLevelBomType = swBomType_e.swBomType_TopLevelOnly
            Case BomTypeEnum.IndentedNumberingTypeNone, BomTypeEnum.IndentedNumberingTypeDetailed,
              BomTypeEnum.IndentedNumberingTypeFlat, BomTypeEnum.IndentedNumberingTypeNoneDetailedCutList,
              BomTypeEnum.IndentedNumberingTypeDetailedDetailedCutList, BomTypeEnum.IndentedNumberingTypeFlatDetailedCutList
              topLevelBomType = swBomType_e.swBomType_Indented
          End Select
          Dim indentedNumberingType As swNumberingType_e = swNumberingType_e.swIndentedBOMNotSet
          Dim swBomCutList As Boolean = False
          Select Case BomType
            Case BomTypeEnum.IndentedNumberingTypeNone
              indentedNumberingType = swNumberingType_e.swNumberingType_None

            Case BomTypeEnum.IndentedNumberingTypeNoneDetailedCutList
              indentedNumberingType = swNumberingType_e.swNumberingType_None
              swBomCutList = True
            Case BomTypeEnum.IndentedNumberingTypeDetailed
              indentedNumberingType = swNumberingType_e.swNumberingType_Detailed
            Case BomTypeEnum.IndentedNumberingTypeDetailedDetailedCutList
              indentedNumberingType = swNumberingType_e.swNumberingType_Detailed
              swBomCutList = True
            Case BomTypeEnum.IndentedNumberingTypeFlat
              indentedNumberingType = swNumberingType_e.swNumberingType_Flat
            Case BomTypeEnum.IndentedNumberingTypeFlatDetailedCutList
              indentedNumberingType = swNumberingType_e.swNumberingType_Flat
              swBomCutList = True
          End Select

          swBomTableAnnotation = swModel.Extension.InsertBomTable3(bomTableTemplateFile, 0, 0, topLevelBomType,
                                                                   activeConfiguration, True, indentedNumberingType,
                                                                   swBomCutList)
          Select Case PartConfigurationGrouping
            Case PartConfigurationGroupingEnum.ConfigurationOfSamePartAsSeparateItem
              swBomTableAnnotation.BomFeature.PartConfigurationGrouping = 1

            Case PartConfigurationGroupingEnum.AllConfigurationOfSamePartAsOneItem
              swBomTableAnnotation.BomFeature.PartConfigurationGrouping = 2

            Case PartConfigurationGroupingEnum.ConfigurationWithSameNameAsOneItem
              swBomTableAnnotation.BomFeature.PartConfigurationGrouping = 3
          End Select
          Dim tables As Object = swBomTableAnnotation.BomFeature.GetTableAnnotations()
          If tables IsNot Nothing Then
            swTableAnnotations.AddRange(CType(tables, IEnumerable).Cast(Of Object).Cast(Of TableAnnotation))
          End If

          If Not String.IsNullOrEmpty(colPosition) Then
            ' Here the document itself supplies the Position property.
            addedBomCustomPosition = GetCustomProperty(swModel, activeConfiguration, "Position")
          End If
      End Select
    End If

    'Found BomTable
    If swTableAnnotations.Count = 0 Then
      ' Guards every path; an inserted table that returned no annotations also ends here.
      Throw New ApplicationException(My.Resources.Language.BomTableToTempDb_Msg_NoBomTableFoundError)
    End If

    'Get DataTable
    Dim colnrFilename As Integer = -1
    Dim colnrBomPos As Integer = -1
    Dim colnrPosition As Integer = -1
    ' Only the first table annotation is read, even when the feature returned several.
    Dim swTableAnnotation As TableAnnotation = swTableAnnotations.First
    Dim keptCols As New List(Of Integer)
    For c As Integer = 0 To CType(swTableAnnotation, ITableAnnotation).ColumnCount - 1
      ' Only the text after the last '>' of a title is kept, so '<x>Qty' gives 'Qty'. A title
      ' without '>' stays whole, because InStrRev then returns 0.
      Dim colName As String = Right(swTableAnnotation.GetColumnTitle(c),
                                    swTableAnnotation.GetColumnTitle(c).Length -
                                    InStrRev(swTableAnnotation.GetColumnTitle(c), ">"))
      If Not lstIgnore.Contains(colName, StringComparer.OrdinalIgnoreCase) Then
        Dim dc As New DataColumn(colName)
        dtTable.Columns.Add(dc)
        ' keptCols maps each DataTable column index to its table column index, since ignored
        ' columns leave gaps.
        keptCols.Add(c)
        ' The last kept column of type 202 becomes the bom position column that the parent and
        ' child links are derived from.
        If swTableAnnotation.GetColumnType(c) = 202 Then
          colnrBomPos = dtTable.Columns.Count - 1
        End If
        ' Matching is by the stripped name; with duplicate names the last match wins, as it does
        ' for the position column.
        If Not String.IsNullOrEmpty(colFilename) AndAlso colName.Equals(colFilename, StringComparison.OrdinalIgnoreCase) Then
          colnrFilename = dtTable.Columns.Count - 1
        End If
        If Not String.IsNullOrEmpty(colPosition) AndAlso colName.Equals(colPosition, StringComparison.OrdinalIgnoreCase) Then
          colnrPosition = dtTable.Columns.Count - 1
        End If
      End If
    Next
    ' Row 0 is skipped as the header row, so a table with only a header yields an empty DataTable.
    For r As Integer = 1 To swTableAnnotation.RowCount - 1
      Dim dtr As DataRow = dtTable.NewRow
      For c As Integer = 0 To keptCols.Count - 1
        dtr(c) = swTableAnnotation.Text(r, keptCols(c))
      Next

      ' An empty file name cell is filled: a part document uses its own file name, and otherwise
      ' GetDocName asks for the component in that table row.
      If colnrFilename >= 0 AndAlso String.IsNullOrEmpty(dtr(colnrFilename).ToString) Then
        If swModel.GetType = swDocumentTypes_e.swDocPART Then
          dtr(colnrFilename) = Path.GetFileNameWithoutExtension(swModel.GetPathName)
        Else
          dtr(colnrFilename) = GetDocName(r, swTableAnnotation)
        End If
      End If
      dtTable.Rows.Add(dtr)
    Next

    ' bomAdded is set only here, after the cells were copied, so deleting the table below loses no
    ' data.
    If Not swBomTableAnnotation Is Nothing Then
      bomAdded = True
      Select Case createBomTableTable
        ' This mode keeps the table and re-sorts it with DoNotChangeItemNumber. Always and
        ' Unavailable delete the inserted table again, including absorbed features.
        Case CreateBomTableEnum.UnavailableAndKeepAndDoNotChangeItemNumber
          Dim sortData As BomTableSortData = swBomTableAnnotation.GetBomTableSortData()
          sortData.DoNotChangeItemNumber = True
          swBomTableAnnotation.Sort(sortData)
        Case Else
          swModel.ClearSelection2(True)
          CType(swBomTableAnnotation.BomFeature.GetFeature, Feature).Select2(False, -1)
          swModel.Extension.DeleteSelection2(swDeleteSelectionOptions_e.swDelete_Absorbed)
      End Select
    End If
    ' Parent links are built only for detailed indented numbering, and only when a column of type
    ' 202 was found. Otherwise the table is returned without Tmp_ columns, and FillDataTables
    ' attaches every row to the main document.
    If BomType = BomTypeEnum.IndentedNumberingTypeDetailed OrElse BomType = BomTypeEnum.IndentedNumberingTypeDetailedDetailedCutList Then
      If colnrBomPos > -1 Then
        dtTable.Columns.Add("Tmp_DPSGUIDParent", GetType(System.String))
        dtTable.Columns.Add("Tmp_DPSGUIDChild", GetType(System.String))
        Dim colNameBomPos As String = dtTable.Columns(colnrBomPos).ColumnName
        Dim viewTable As New DataView(dtTable)
        ' A row's parent is the row whose bom position equals everything before its last dot. For
        ' example, row 2.3.1 looks up 2.3 and copies that row's child GUID, creating it first if
        ' 2.3 has none yet. Row 2 has no dot and gets an empty parent.
        For Each row As DataRow In dtTable.Rows
          If String.IsNullOrEmpty(row("Tmp_DPSGUIDChild").ToString) Then
            row("Tmp_DPSGUIDChild") = Guid.NewGuid.ToString()
          End If
          Dim bompos As String = row(colnrBomPos).ToString()
          Dim posOwner As Integer = InStrRev(bompos, ".")
          If posOwner = 0 Then
            row("Tmp_DPSGUIDParent") = ""
          Else
            Dim Ownerbompos As String = Left(bompos, posOwner - 1)
            viewTable.RowFilter = String.Format("[{0}]='{1}'", colNameBomPos, Ownerbompos)
            ' When several rows share a position, the first one in view order becomes the parent.
            ' No match leaves the row at the top level.
            If viewTable.Count > 0 Then
              If String.IsNullOrEmpty(viewTable.Item(0)("Tmp_DPSGUIDChild").ToString) Then
                ' The DataView works on dtTable itself, so a GUID written here is kept when the
                ' loop reaches that parent row later.
                viewTable.Item(0)("Tmp_DPSGUIDChild") = Guid.NewGuid.ToString()
              End If
              row("Tmp_DPSGUIDParent") = viewTable.Item(0)("Tmp_DPSGUIDChild")
            Else
              row("Tmp_DPSGUIDParent") = ""
            End If
          End If
        Next
        ' Numbering starts at the rows with an empty Tmp_DPSGUIDParent and uses the Position
        ' property read earlier as the root prefix.
        If colnrPosition > -1 AndAlso colnrBomPos > -1 Then
          NumberingHierarchical(dtTable, colnrFilename, colnrPosition, colnrBomPos, "", Nothing, addedBomCustomPosition)
        End If

        Return dtTable
      End If
    End If

    Return dtTable
  End Function

  ''' <summary>
  ''' Returns a custom property's resolved value, looking first in the given configuration and then
  ''' at document level. A configuration entry with an empty resolved value falls through to the
  ''' document level, where the resolved value is returned even if empty. A property found at
  ''' neither level gives an empty string.
  ''' </summary>
  Private Function GetCustomProperty(ByVal swModel As ModelDoc2, conf As String, propertyName As String) As String
    If Not String.IsNullOrEmpty(conf) Then
      Dim cpmConf As CustomPropertyManager = swModel.Extension.CustomPropertyManager(conf)
      Dim propertyConfList As String() = TryCast(cpmConf.GetNames(), String())
      If Not propertyConfList Is Nothing AndAlso propertyConfList.Contains(propertyName, StringComparer.OrdinalIgnoreCase) Then
        Dim propertyExpValue As String = String.Empty
        Dim propertyExpResValue As String = String.Empty
        If cpmConf.Get4(propertyName, False, propertyExpValue, propertyExpResValue) Then
          If Not String.IsNullOrEmpty(propertyExpResValue) Then
            Return propertyExpResValue
          End If
        End If
      End If
    End If

    Dim cpm As CustomPropertyManager = swModel.Extension.CustomPropertyManager("")
    Dim propertyList As String() = TryCast(cpm.GetNames(), String())
    If Not propertyList Is Nothing AndAlso propertyList.Contains(propertyName, StringComparer.OrdinalIgnoreCase) Then
      Dim propertyExpValue As String = String.Empty
      Dim propertyExpResValue As String = String.Empty
      If cpm.Get4(propertyName, False, propertyExpValue, propertyExpResValue) Then
        Return propertyExpResValue
      End If
    End If

    Return String.Empty
  End Function

  ''' <summary>
  ''' Fills the position column one level at a time. It starts with the rows whose Tmp_DPSGUIDParent
  ''' equals dpsguid and then recurses into each row's children through its Tmp_DPSGUIDChild. Given
  ''' positions are kept where possible and moved under the parent's position. Empty ones take the
  ''' last number of their bom position, and whatever is still empty gets numbers above the highest
  ''' one used.
  ''' </summary>
  <SuppressMessage("Design", "CA1822:Methoden als statisch kennzeichnen", Justification:="<Ausstehend>")>
  Private Sub NumberingHierarchical(dtBom As DataTable, colnrFilename As Integer, colnrPosition As Integer,
                                    colnrBomPos As Integer, Optional dpsguid As String = "",
                                    Optional rowParent As DataRow = Nothing, Optional mainDocPos As String = "")
    Dim viewData As New DataView(dtBom)
    ' Rows are matched by string equality on the link column. The root call passes an empty
    ' string, which matches the rows that GetBomTable gave an empty parent.
    viewData.RowFilter = $"Tmp_DPSGUIDParent = '{dpsguid}'"

    If viewData.Count > 0 Then
      Dim lastPosition As String = String.Empty
      Dim parentPosition As String = String.Empty
      ' The parent's position becomes the prefix for this level; at the root it stays empty until
      ' it is derived below.
      If rowParent IsNot Nothing Then
        parentPosition = rowParent(colnrPosition).ToString
      End If

      'Get positions and corrections
      Dim lstCorrections As New List(Of Integer)
      ' Pass 1 keeps given positions. Under parent 5, a child with position 3.4 becomes 5.4, and a
      ' second child whose last number is also 4 is cleared and renumbered later. The prefix of
      ' the first kept position is remembered as lastPosition.
      For Each row As DataRowView In viewData
        If Not String.IsNullOrEmpty(row(colnrPosition).ToString) Then
          Dim lPos As String = GetLastNumber(row(colnrPosition).ToString)
          If Not String.IsNullOrEmpty(parentPosition) AndAlso Not row(colnrPosition).ToString.StartsWith(parentPosition) Then
            row(colnrPosition) = GetJoinPosition(parentPosition, lPos)
          End If
          ' Val turns the last segment into a number, so 04 and 4 count as the same number.
          If lstCorrections.Contains(Val(lPos)) Then
            row(colnrPosition) = ""
          Else
            If String.IsNullOrEmpty(lastPosition) Then
              lastPosition = GetNumberBeforeLastNumber(row(colnrPosition).ToString)
            End If
            lstCorrections.Add(Val(lPos))
          End If
        End If
      Next

      ' At the root, or under a parent without a position, the prefix comes from the first kept
      ' position. At the root with no kept position, mainDocPos is used.
      If String.IsNullOrEmpty(parentPosition) Then
        If String.IsNullOrEmpty(lastPosition) AndAlso rowParent Is Nothing Then
          lastPosition = mainDocPos
        End If
        If Not String.IsNullOrEmpty(lastPosition) Then
          parentPosition = lastPosition
        End If
      End If
      'Fill new rows
      For Each row As DataRowView In viewData
        ' Pass 2 reuses the last number of the bom position. For example, an empty position with
        ' bom position 2.3.7 under prefix 5 becomes 5.7, unless 7 is already taken. Rows whose
        ' file name contains \SWOODDesign\ are left for later.
        If String.IsNullOrEmpty(row(colnrPosition).ToString) Then
          If colnrFilename = -1 OrElse Not row(colnrFilename).ToString.ToLower.Contains("\SWOODDesign\".ToLower) Then
            Dim lPos As String = GetLastNumber(row(colnrBomPos).ToString)
            If Not lstCorrections.Contains(Val(lPos)) Then
              lstCorrections.Add(Val(lPos))

              row(colnrPosition) = GetJoinPosition(parentPosition, lPos)
            End If
          End If
        End If
      Next
      'Fill unknowns
      Dim lastDetected As Integer = If(lstCorrections.Count > 0, lstCorrections.Max, 0)
      ' Pass 3 continues above the highest number used: with 1, 2 and 7 taken, the next rows get
      ' 8, 9 and so on. It needs the file name column and again skips \SWOODDesign\ rows, so those
      ' are numbered after all the others.
      For Each row As DataRowView In viewData
        If String.IsNullOrEmpty(row(colnrPosition).ToString) AndAlso colnrFilename > -1 Then
          If Not row(colnrFilename).ToString.ToLower.Contains("\SWOODDesign\".ToLower) Then
            lastDetected += 1
            row(colnrPosition) = GetJoinPosition(parentPosition, lastDetected.ToString)
          End If
        End If
      Next
      ' Pass 4 numbers everything still empty. This includes the \SWOODDesign\ rows and, without a
      ' file name column, every row left over from pass 2.
      For Each row As DataRowView In viewData
        If String.IsNullOrEmpty(row(colnrPosition).ToString) Then
          lastDetected += 1
          row(colnrPosition) = GetJoinPosition(parentPosition, lastDetected.ToString)
        End If
      Next
    End If

    ' Recursion follows the child GUIDs, so its depth equals the number of dot levels in the bom
    ' positions. The root prefix is passed only to the top call.
    For Each row As DataRowView In viewData
      NumberingHierarchical(dtBom, colnrFilename, colnrPosition, colnrBomPos, row("Tmp_DPSGUIDChild").ToString, row.Row)
    Next
  End Sub

  ''' <summary>
  ''' Returns the text after the last dot, so 1.2.3 gives 3, or the whole text when there is no dot.
  ''' </summary>
  <SuppressMessage("Design", "CA1822:Methoden als statisch kennzeichnen", Justification:="<Ausstehend>")>
  Private Function GetLastNumber(position As String) As String
    If Not position.Contains(".") Then
      Return position
    Else
      Return position.Substring(position.LastIndexOf(".") + 1)
    End If
  End Function

  ''' <summary>
  ''' Returns everything before the last dot, so 1.2.3 gives 1.2, or an empty string for a position
  ''' without a dot.
  ''' </summary>
  <SuppressMessage("Design", "CA1822:Methoden als statisch kennzeichnen", Justification:="<Ausstehend>")>
  Private Function GetNumberBeforeLastNumber(position As String) As String
    If Not position.Contains(".") Then
      Return String.Empty
    Else
      Return position.Substring(0, position.LastIndexOf("."))
    End If
  End Function

  ''' <summary>
  ''' Joins the parent position and nr with a dot, so 1.2 and 4 give 1.2.4. An empty parent gives nr
  ''' alone.
  ''' </summary>
  <SuppressMessage("Design", "CA1822:Methoden als statisch kennzeichnen", Justification:="<Ausstehend>")>
  Private Function GetJoinPosition(parentPosition As String, nr As String) As String
    If String.IsNullOrEmpty(parentPosition) Then
      Return nr
    Else
      Return $"{parentPosition}.{nr}"
    End If
  End Function

  ''' <summary>
  ''' Finds the file name of the component shown in a table row, using the first configuration the
  ''' BOM feature reports. Any failure or missing piece returns an empty string, so the caller's
  ''' cell stays empty.
  ''' </summary>
  Private Function GetDocName(row As Integer, tblAnno As TableAnnotation) As String
    Try
      Dim swBomTableAnnotation As BomTableAnnotation = TryCast(tblAnno, BomTableAnnotation)
      If swBomTableAnnotation IsNot Nothing Then
        Dim conf As Object = swBomTableAnnotation.BomFeature?.GetConfigurations(True, True)
        If conf IsNot Nothing Then
          Dim c As String = conf(0)
          Dim components As Object = swBomTableAnnotation.GetComponents2(row, c)
          If components IsNot Nothing Then
            For Each item As Object In components 'Should be only one component
              Dim swComponent As Component2 = TryCast(item, Component2)
              If swComponent IsNot Nothing Then
                Dim model As ModelDoc2 = TryCast(swComponent.GetModelDoc2, ModelDoc2)
                If model IsNot Nothing Then
                  Return Path.GetFileNameWithoutExtension(model.GetPathName)
                End If
              End If
            Next
          End If
        End If
      End If
    Catch ex As Exception

    End Try

    Return String.Empty
  End Function

  ''' <summary>
  ''' Builds one MetaData header row for the main document plus one MetaData row and one ParentChild
  ''' row for each BOM row, all tagged with a new process GUID that is returned. The header row's
  ''' DPSGUID becomes the parent of every BOM row that has no parent link.
  ''' </summary>
  Private Function FillDataTables(metadata As DataTable, parentchild As DataTable, bom As DataTable,
                                  mainAssembly As DataTable,
                                  lstMetaDataAlias As List(Of String), lstParentChildAlias As List(Of String)) As Guid
    Dim processGuid As Guid = Guid.NewGuid
    ' With no metadata alias, up to the first 50 BOM columns are used, and their names are added
    ' to the caller's list.
    If lstMetaDataAlias.Count = 0 Then
      For Each col As DataColumn In bom.Columns
        lstMetaDataAlias.Add(col.ColumnName)
        If lstMetaDataAlias.Count = 50 Then Exit For
      Next
    End If
    ' The link columns exist only for the Detailed BOM types. Otherwise each row gets a fresh
    ' GUID, and LastParent stays the main document's GUID.
    Dim GuidChild As Boolean = bom.Columns.Contains("Tmp_DPSGUIDParent") AndAlso bom.Columns.Contains("Tmp_DPSGUIDChild")
    Dim DPSGUIDParentAssembly As String = Guid.NewGuid.ToString()

    Dim managedby As DataRow = metadata.NewRow
    If mainAssembly.Rows.Count > 0 Then
      Dim mainRow = mainAssembly.Rows(0)
      For i As Integer = 0 To mainAssembly.Columns.Count - 1
        ' Main-document columns fill Attribute01, Attribute02 and so on in column order, so the
        ' third alias fills Attribute03.
        managedby("Attribute" & (i + 1).ToString("00")) = mainRow(i)
        If i = 50 Then
          Exit For
        End If
      Next
    End If

    managedby("GUID") = processGuid.ToString
    managedby("DPSGUID") = DPSGUIDParentAssembly
    metadata.Rows.Add(managedby)

    Dim LastParent As String = DPSGUIDParentAssembly
    For Each row As DataRow In bom.Rows
      Dim DPSGUID As String = String.Empty
      If GuidChild Then
        DPSGUID = row("Tmp_DPSGUIDChild").ToString
        LastParent = row("Tmp_DPSGUIDParent").ToString
        If String.IsNullOrEmpty(LastParent) Then
          LastParent = DPSGUIDParentAssembly
        End If
      Else
        DPSGUID = Guid.NewGuid.ToString
      End If

      'Metadata
      Dim active As DataRow = metadata.NewRow
      active("GUID") = processGuid.ToString
      active("DPSGUID") = DPSGUID
      For i As Integer = 0 To lstMetaDataAlias.Count - 1
        ' Attribute numbers follow the alias order and cell values are trimmed. Run has already
        ' confirmed that every alias name is a BOM column.
        active("Attribute" & (i + 1).ToString("00")) = row.Item(lstMetaDataAlias(i)).ToString.Trim
      Next

      'Parentchild
      Dim parentList As DataRow = parentchild.NewRow
      parentList("GUID") = processGuid.ToString
      parentList("DPSGUIDParent") = LastParent
      parentList("DPSGUIDChild") = DPSGUID
      For i As Integer = 0 To lstParentChildAlias.Count - 1
        parentList("Attribute" & (i + 1).ToString("00")) = row.Item(lstParentChildAlias(i)).ToString.Trim
      Next
      ' Both rows are added only after both are fully filled, so MetaData and ParentChild receive
      ' the same BOM rows.
      metadata.Rows.Add(active)
      parentchild.Rows.Add(parentList)
    Next

    Return processGuid
  End Function

#End Region

End Class
