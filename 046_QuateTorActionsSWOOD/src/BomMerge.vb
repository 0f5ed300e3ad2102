' Merges the parts lists of two tasks into a third task id by reading each task's MetaData and
' ParentChild rows from the configured SQL datasource. GetAliasNames builds a combined column
' layout from two alias sets, and Run uses it to copy every task-1 row into that layout. Run then
' matches each top-level task-2 row to the copied rows on the key aliases and fills in attributes
' that are still empty. Task-2 child structures can be grafted under matched rows, with
' TraverseParentChildAndCopy copying whole subtrees. The merged MetaData table is inserted before
' the merged ParentChild table.
Imports QuateTor.Interfaces
Imports SOLROTIA.BusinessObjects
Imports System.ComponentModel
Imports System.Data
Imports SOLROTIA.FrameWork
Imports SOLROTIA.FrameWork.Common
Imports SOLROTIA.Helpers

<ActionAttribute("{2478DFFF-9B3D-41E1-8263-91612EE3E139}", Name:="BomMerge", Title:="BomMerge_Title", Description:="BomMerge_Description", Position:=7, Category:="Global_Category_Swood", AllowSubAction:=False, UseTimeout:=False)>
Public Class BomMerge
  Implements IAction


#Region "Constants"
  Private Const CMetaDataAlias1List As String = "SWX MetaData"
  Private Const CMetaDataAlias2List As String = "SWOOD MetaData"
  ''' <summary>
  ''' Default key list, split on commas and trimmed in Run; an entry marks an alias as a match key
  ''' when its name is equal ignoring case.
  ''' </summary>
  Private Const CIndex As String = "Dateiname, Konfigurationsname, Zuschnittselement"
#End Region


  ''' <summary>
  ''' Describes one alias name in the merged layout. Parameter is its AttributeNN column in the
  ''' merged rows, and Parameter1 and Parameter2 are its 1-based positions in alias sets 1 and 2,
  ''' where 0 means the name is missing from that set. Index marks it as a key used to match task-2
  ''' rows.
  ''' </summary>
  Private Class AliasElement
    Public Property Name As String = ""
    Public Property Index As Boolean = False
    Public Property Parameter As Integer = 0
    Public Property Parameter1 As Integer = 0
    Public Property Parameter2 As Integer = 0
  End Class


#Region "Properties"
  ''' <summary>
  ''' Passed straight to AliasSetsUtil.GetAliasSet for both alias sets.
  ''' </summary>
  <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Input)>
  <PropertyOrder(1)>
  <DisplayName("Global_UseAliasSets_DisplayName")>
  <Description("Global_UseAliasSets_Description")>
  Public Property UseAliasSets As Boolean = True


  ''' <summary>
  ''' Resolved through the run variables; its rows and its whole ParentChild structure form the base
  ''' of the merge.
  ''' </summary>
  <Required>
  <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Input)>
  <PropertyOrder(2)>
  <DisplayName("BomMerge_SolrotiaTaskId1_DisplayName")>
  <Description("BomMerge_SolrotiaTaskId1_Description")>
  <Variable(False)>
  Public Property SolrotiaTaskId1 As String = ""


  ''' <summary>
  ''' Multiline text handed to AliasSetsUtil; when the set is not found, only its first line appears
  ''' in the error message.
  ''' </summary>
  <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Input)>
  <PropertyOrder(3)>
  <DisplayName("BomMerge_MetaDataAlias1_DisplayName")>
  <Description("BomMerge_MetaDataAlias1_Description")>
  <Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor))>
  <Variable(False)>
  Public Property MetaDataAlias1 As String = CMetaDataAlias1List


  ''' <summary>
  ''' Resolved through the run variables; only its top-level MetaData rows are matched against the
  ''' base.
  ''' </summary>
  <Required>
  <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Input)>
  <PropertyOrder(4)>
  <DisplayName("BomMerge_SolrotiaTaskId2_DisplayName")>
  <Description("BomMerge_SolrotiaTaskId2_Description")>
  <Variable(False)>
  Public Property SolrotiaTaskId2 As String = ""


  <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Input)>
  <PropertyOrder(5)>
  <DisplayName("BomMerge_MetaDataAlias2_DisplayName")>
  <Description("BomMerge_MetaDataAlias2_Description")>
  <Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor))>
  <Variable(False)>
  Public Property MetaDataAlias2 As String = CMetaDataAlias2List


  ''' <summary>
  ''' When False, Run reads neither task-2 child rows nor task-2 ParentChild, so no task-2 structure
  ''' is grafted.
  ''' </summary>
  <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Input)>
  <PropertyOrder(6)>
  <DisplayName("BomMerge_ParentChild2_DisplayName")>
  <Description("BomMerge_ParentChild2_Description")>
  <Variable(False)>
  Private Property ParentChild2 As Boolean = True


  ''' <summary>
  ''' Comma-separated alias names whose values must all be equal for a task-2 row to match a merged
  ''' row.
  ''' </summary>
  <Required>
  <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Input)>
  <PropertyOrder(7)>
  <DisplayName("BomMerge_Index_DisplayName")>
  <Description("BomMerge_Index_Description")>
  <Variable(False)>
  Public Property Index As String = CIndex


  ''' <summary>
  ''' Resolved target id written into the GUID column of every merged MetaData and ParentChild row.
  ''' </summary>
  <Required>
  <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Input)>
  <PropertyOrder(8)>
  <DisplayName("BomMerge_SolrotiaTaskId_DisplayName")>
  <Description("BomMerge_SolrotiaTaskId_Description")>
  <Variable(False)>
  Public Property SolrotiaTaskId As String = ""


  ''' <summary>
  ''' Name of a run variable whose dictionary value must pass SqlUtil.CheckDatasource before any SQL
  ''' runs.
  ''' </summary>
  <Required>
  <CategoryOrder("Global_Category_Datasource", CategoryOrderAttribute.CategoryPosition.Datasource)>
  <PropertyOrder(1)>
  <DisplayName("Global_Datasource_DisplayName")>
  <Description("Global_Datasource_Description")>
  <DefaultValue("Global_Datasource_DefaultValue")>
  <Variable(True)>
  Public Property Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue

#End Region


  ''' <summary>
  ''' Run the action.
  ''' </summary>
  Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

    ' Only the target id is checked here; empty source ids simply read no rows.
    If String.IsNullOrEmpty(SolrotiaTaskId) Then
      Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDpsTaksId)
    End If

    Dim datasourceValues As Dictionary(Of String, Object) = Nothing
    datasourceValues = context.Variable.Get(Me.Datasource)
    If datasourceValues Is Nothing OrElse Not SqlUtil.CheckDatasource(datasourceValues) Then
      Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Me.Datasource))
    End If

    Dim sql As New SqlUtil(datasourceValues)

    Dim resolvedTaskId1 = context.Variable.Resolve(SolrotiaTaskId1)
    Dim resolvedTaskId2 = context.Variable.Resolve(SolrotiaTaskId2)
    Dim dpstaskidmerged = context.Variable.Resolve(SolrotiaTaskId)

    ' Index entries that are blank after trimming are dropped, so "a, ,b" yields the keys a and b.
    Dim AliasNames As List(Of AliasElement) = GetAliasNames(context, UseAliasSets, MetaDataAlias1, MetaDataAlias2, Split(Index, ",").Where(Function(idx) idx.Trim.Length > 0).Select(Function(idx) idx.Trim).ToList)

    Dim dtMetaData1 As DataTable = sql.Read(String.Format("SELECT * FROM MetaData WHERE {0}='{1}'", "GUID", SqlQuote(resolvedTaskId1)), False)
    Dim dtParentChild1 As DataTable = sql.Read(String.Format("SELECT * FROM ParentChild WHERE {0}='{1}'", "GUID", SqlQuote(resolvedTaskId1)), False)
    ' Keeps only task-2 rows that never appear as a DPSGUIDChild in task 2's ParentChild, that is,
    ' its top-level rows.
    Dim dtMetaData2 As DataTable = sql.Read(String.Format("SELECT * FROM MetaData WHERE {0}='{1}' AND NOT EXISTS (SELECT * FROM ParentChild WHERE ParentChild.{2}=MetaData.{3} AND ParentChild.{4}=MetaData.{5})", "GUID", SqlQuote(resolvedTaskId2), "GUID", "GUID", "DPSGUIDChild", "DPSGUID"), False)
    Dim dtMetaData2Root As DataTable = Nothing
    Dim dtParentChild2 As DataTable = Nothing
    If ParentChild2 Then
      ' The complement of the task-2 query above: the task-2 rows that are children somewhere,
      ' used as the source for grafted subtrees.
      dtMetaData2Root = sql.Read(String.Format("SELECT * FROM MetaData WHERE {0}='{1}' AND EXISTS (SELECT * FROM ParentChild WHERE ParentChild.{2}=MetaData.{3} AND ParentChild.{4}=MetaData.{5})", "GUID", SqlQuote(resolvedTaskId2), "GUID", "GUID", "DPSGUIDChild", "DPSGUID"), False)
      dtParentChild2 = sql.Read(String.Format("SELECT * FROM ParentChild WHERE {0}='{1}'", "GUID", SqlQuote(resolvedTaskId2)), False)
    End If
    ' WHERE 1=0 returns no rows but gives empty tables with the MetaData and ParentChild schemas
    ' for building the insert sets.
    Dim dtMetaDataMerged As DataTable = sql.Read("SELECT * FROM MetaData WHERE 1=0", False)
    Dim dtParentChildMerged = sql.Read("SELECT * FROM ParentChild WHERE 1=0", False)

    ' AliasNames1 holds the names present in set 1, and AliasNames2 the names present in set 2.
    Dim AliasNames1 As List(Of AliasElement) = AliasNames.Where(Function(itm) itm.Parameter1 > 0).ToList
    Dim AliasNames2 As List(Of AliasElement) = AliasNames.Where(Function(itm) itm.Parameter2 > 0).ToList
    ' Null when no alias is named DateitypSWX, in which case the graft condition below relies only
    ' on IsRootRow.
    Dim AliasDateitypSwx As AliasElement = AliasNames.Where(Function(itm) itm.Name.Equals("DateitypSWX", StringComparison.OrdinalIgnoreCase)).FirstOrDefault

    For Each rowMetaData As DataRow In dtMetaData1.Rows
      Dim rowNewMetaData = dtMetaDataMerged.NewRow
      ' Each copied row keeps its DPSGUID, so the copied task-1 ParentChild links below still
      ' point at valid rows.
      rowNewMetaData("GUID") = dpstaskidmerged
      dtMetaDataMerged.Rows.Add(rowNewMetaData)
      rowNewMetaData("DPSGUID") = rowMetaData("DPSGUID")
      For Each AliasMetaData In AliasNames1
        ' Remaps by position. For example, with set 1 [A,B] and set 2 [B,C], C gets Parameter 3,
        ' and the task-1 Attribute02 lands in merged Attribute02.
        rowNewMetaData(String.Format("Attribute{0}", AliasMetaData.Parameter.ToString("00"))) = rowMetaData(String.Format("Attribute{0}", AliasMetaData.Parameter1.ToString("00")))
      Next
    Next


    ' The view is live over the merged table, so rows added by earlier iterations, including
    ' grafted copies, can also match later task-2 rows.
    Dim dvMetaData2 = New DataView(dtMetaDataMerged)
    Dim dvParentChild2 As DataView = Nothing
    If Not dtMetaData2Root Is Nothing AndAlso Not dtParentChild2 Is Nothing Then
      Dim dvMetaData2Root = New DataView(dtMetaData2Root)
      dvParentChild2 = New DataView(dtParentChild2)
    End If
    For Each rowMetaData As DataRow In dtMetaData2.Rows
      Dim Filter = ""
      For Each aliasKey As AliasElement In AliasNames.Where(Function(itm) itm.Index)
        If Not String.IsNullOrEmpty(Filter) Then
          Filter &= " AND "
        End If
        ' Builds one equality per key, with nulls treated as empty. A key missing from set 2
        ' compares against ''. For example, key Parameter 1 with Parameter2 2 gives
        ' ISNULL(Attribute01,'')='<task-2 Attribute02>'.
        Filter &= String.Format("ISNULL(Attribute{0},'')='{1}'", aliasKey.Parameter.ToString("00"), If(aliasKey.Parameter2 > 0, rowMetaData("Attribute" & aliasKey.Parameter2.ToString("00")).ToString, "").Replace("'", "''"))

      Next
      ' With no key aliases the filter stays empty, and the view then shows every merged row.
      dvMetaData2.RowFilter = Filter

      Dim lRowFound As New List(Of DataRow)
      If dvMetaData2.Count > 0 Then
        For Each rowfound As DataRowView In dvMetaData2
          lRowFound.Add(rowfound.Row)
        Next
      End If

      If Not dvParentChild2 Is Nothing AndAlso lRowFound.Count > 0 Then
        ' Selects the direct child links of this top-level task-2 row within task 2.
        dvParentChild2.RowFilter = String.Format("{0}='{1}'", "DPSGUIDParent", rowMetaData("DPSGUID"))
        For Each rowViewParentChild2 As DataRowView In dvParentChild2
          Dim rowParentChild2 As DataRow = rowViewParentChild2.Row
          Dim blnFound = False
          For Each rowadd As DataRow In lRowFound
            ' AndAlso binds tighter than OrElse, so a link is copied when the task-2 row's
            ' DateitypSWX value equals the string "2", or when the matched row is a child in task
            ' 1's structure.
            If Not AliasDateitypSwx Is Nothing AndAlso AliasDateitypSwx.Parameter2 > 0 AndAlso rowMetaData("Attribute" & AliasDateitypSwx.Parameter2.ToString("00")).Equals("2") OrElse
              Not IsRootRow(dtParentChild1, rowadd("DPSGUID")) Then

              Dim rowparentnew = dtParentChildMerged.NewRow
              rowparentnew.ItemArray = rowParentChild2.ItemArray
              rowparentnew("GUID") = dpstaskidmerged
              ' Re-parents the task-2 child link onto the matched merged row, grafting the child
              ' under it.
              rowparentnew("DPSGUIDParent") = rowadd("DPSGUID")
              dtParentChildMerged.Rows.Add(rowparentnew)
              blnFound = True
            End If
          Next
          ' Runs once per link even when several matched rows received a copy, so the child's
          ' subtree is copied only once.
          If blnFound Then
            '--- Add Child
            TraverseParentChildAndCopy(dtMetaDataMerged, dtParentChildMerged, New DataView(dtMetaData2Root), New DataView(dtParentChild2), dpstaskidmerged, rowParentChild2("DPSGUIDChild").ToString)
          End If
        Next
      End If

      '--- Set Eigenschaften
      For Each rowfound As DataRow In lRowFound
        For Each AliasMetaData In AliasNames2
          ' A DBNull field's ToString is "", so nulls count as empty. Values already taken from
          ' task 1 win, and task 2 only fills the gaps.
          If String.IsNullOrEmpty(rowfound(String.Format("Attribute{0}", AliasMetaData.Parameter.ToString("00"))).ToString) Then
            rowfound(String.Format("Attribute{0}", AliasMetaData.Parameter.ToString("00"))) = rowMetaData(String.Format("Attribute{0}", AliasMetaData.Parameter2.ToString("00")))
          End If
        Next
      Next

    Next


    '--- Copy ParentChildDaten
    For Each rowParentChild As DataRow In dtParentChild1.Rows
      ' Task-1 links are copied unchanged apart from GUID; IsRootRow reads the source table, so
      ' the order relative to the graft loop does not matter.
      Dim newrowParentChild As DataRow = dtParentChildMerged.NewRow
      newrowParentChild.ItemArray = rowParentChild.ItemArray
      newrowParentChild("GUID") = dpstaskidmerged
      dtParentChildMerged.Rows.Add(newrowParentChild)
    Next

    '--- Insert DataSets
    sql.Insert(dtMetaDataMerged)
    ' Inserted after MetaData, so the rows the links refer to are written first.
    sql.Insert(dtParentChildMerged)

  End Sub 'Run


  Private Function GetAliasNames(context As IRunContext, blnUseAliasSets As Boolean, alias1 As String, alias2 As String, keys As List(Of String)) As List(Of AliasElement)
    Dim AliasSet1 As AliasSetsUtil.AliasSet = Nothing
    Dim AliasSet2 As AliasSetsUtil.AliasSet = Nothing

    '--- Get Alias
    Dim result As AliasSetsUtil.Result = AliasSetsUtil.GetAliasSet(context, blnUseAliasSets, alias1, AliasSet1)
    ' Each failing lookup result ends the run with a message; any other result continues with the
    ' set the call filled in.
    Select Case result
      Case AliasSetsUtil.Result.NoAliasSet
        Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)
      Case AliasSetsUtil.Result.NoAlias
        Throw New ApplicationException(String.Format(My.Resources.Language.BomMerge_Msg_AliasSetNotFound, "1"))
      Case AliasSetsUtil.Result.AliasSetNotFound
        Throw New ApplicationException(String.Format(My.Resources.Language.BomMerge_Msg_AliasSetNameNotFound, Split(alias1, vbCrLf).First, "1"))
    End Select

    Dim result2 As AliasSetsUtil.Result = AliasSetsUtil.GetAliasSet(context, blnUseAliasSets, alias2, AliasSet2)
    Select Case result2
      Case AliasSetsUtil.Result.NoAliasSet
        Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)
      Case AliasSetsUtil.Result.NoAlias
        Throw New ApplicationException(String.Format(My.Resources.Language.BomMerge_Msg_AliasSetNotFound, "2"))
      Case AliasSetsUtil.Result.AliasSetNotFound
        Throw New ApplicationException(String.Format(My.Resources.Language.BomMerge_Msg_AliasSetNameNotFound, Split(alias2, vbCrLf).First, "2"))
    End Select
    Dim listAlias As New List(Of AliasElement)

    Dim i As Integer = 0
    ' Every set-1 name is added, blank or not, and Parameter equals Parameter1 because the list
    ' starts empty.
    For Each colname As String In AliasSet1.Names
      i += 1
      Dim aliasItem As New AliasElement With {.Name = colname, .Parameter1 = i, .Parameter = listAlias.Count + 1}
      '--- Keys
      aliasItem.Index = keys.Contains(colname, StringComparer.OrdinalIgnoreCase)
      listAlias.Add(aliasItem)
    Next

    i = 0
    For Each colname As String In AliasSet2.Names
      i += 1
      ' Blank set-2 names are skipped, but i was already incremented, so later names keep their
      ' true positions.
      If String.IsNullOrEmpty(colname.Trim) Then Continue For
      ' The name is matched ignoring case; with duplicate names the first element gets Parameter2.
      Dim AliasName = listAlias.Where(Function(item) item.Name.Equals(colname, StringComparison.OrdinalIgnoreCase)).FirstOrDefault
      If AliasName Is Nothing Then
        ' A name only in set 2 gets the next merged column and keeps Parameter1 at 0, so task-1
        ' copying skips it.
        AliasName = New AliasElement With {.Name = colname, .Parameter = listAlias.Count + 1}
        AliasName.Index = keys.Contains(colname, StringComparer.OrdinalIgnoreCase)
        listAlias.Add(AliasName)
      End If
      AliasName.Parameter2 = i
    Next

    Return listAlias
  End Function

  ''' <summary>
  ''' Durchläuft die ParentChild Struktur und kopiert die neuen Metadaten und ParentChild Daten in eine Datentablle
  ''' </summary>
  ''' <param name="dtMetaDataMerged">DataTable MetaData, in die die Daten eingestellt werden sollen</param>
  ''' <param name="dtParentChildMerged">DataTable ParentChild, in die die Daten eingestellt werden sollen</param>
  ''' <param name="dvMetaData2Add">DataView mit den MetaDaten zum Kopieren</param>
  ''' <param name="dvParentChild2Add">DataView mit den ParentChild Daten zum Kopieren</param>
  ''' <param name="solrotiaTaskIdMerged">Die neue Task Id zum Kopieren</param>
  ''' <param name="solrotiaGuidChild">Die SOLROTIA Guid der zu traversierenden ParentChild Daten</param>
  Private Sub TraverseParentChildAndCopy(dtMetaDataMerged As DataTable, dtParentChildMerged As DataTable, dvMetaData2Add As DataView, dvParentChild2Add As DataView, solrotiaTaskIdMerged As String, solrotiaGuidChild As String)

    '--- Metadaten kopieren
    dvMetaData2Add.RowFilter = String.Format("{0}='{1}'", "DPSGUID", solrotiaGuidChild)
    ' Copies the child's task-2 metadata column for column, without alias remapping, and only the
    ' GUID changes.
    For Each RowView As DataRowView In dvMetaData2Add
      Dim newRow = dtMetaDataMerged.NewRow
      newRow.ItemArray = RowView.Row.ItemArray
      newRow("GUID") = solrotiaTaskIdMerged
      dtMetaDataMerged.Rows.Add(newRow)
    Next

    '--- ParentChild Daten
    dvParentChild2Add.RowFilter = String.Format("{0}='{1}'", "DPSGUIDParent", solrotiaGuidChild)
    ' Recurses depth-first through the child's own links, reusing the same two views and resetting
    ' their filters at each level.
    For Each RowView As DataRowView In dvParentChild2Add
      Dim newRow = dtParentChildMerged.NewRow
      newRow.ItemArray = RowView.Row.ItemArray
      newRow("GUID") = solrotiaTaskIdMerged
      dtParentChildMerged.Rows.Add(newRow)
      '--- Traverse through children
      TraverseParentChildAndCopy(dtMetaDataMerged, dtParentChildMerged, dvMetaData2Add, dvParentChild2Add, solrotiaTaskIdMerged, newRow("DPSGUIDChild"))
    Next

  End Sub


  ''' <summary>
  ''' Checks, ob der Datensatz schon Kind eines anderen Datensatzes ist oder auf der Hauptebene steht
  ''' </summary>
  ''' <param name="dtParentChild">ParentChild Tabelle der SOLROTIA Liste</param>
  ''' <param name="dpsguid">Die SOLROTIA Guid des Datensatzes zum Prüfen</param>
  ''' <returns>Boolean Value</returns>
  Private Function IsRootRow(dtParentChild As DataTable, dpsguid As String)

    ' Returns True when no link in the given table names this DPSGUID as a child.
    Dim dv As New DataView(dtParentChild)
    dv.RowFilter = String.Format("{0}='{1}'", "DPSGUIDChild", dpsguid)
    Return dv.Count = 0

  End Function


  ''' <summary>
  ''' Doubles single quotes so the value can sit inside a '...' SQL literal; Nothing becomes an
  ''' empty literal.
  ''' </summary>
  Private Shared Function SqlQuote(value As String) As String
    If value Is Nothing Then Return ""
    Return value.Replace("'", "''")
  End Function


End Class
