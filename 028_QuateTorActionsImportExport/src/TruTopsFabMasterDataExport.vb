' Exports the master data of one task from two database tables into a PPSImport XML file. Run
' resolves the task id, datasource and target path, loads two alias sets, and reads the MetaData
' and ParentChild rows whose GUID equals the task id. It then picks as main assembly the only
' parent that never appears as a child. TraverseParentChild walks the links depth-first from that
' node, and CreatePart adds one part per visited node, with a single working step that lists its
' direct children as resources; GetDataRow looks up the matching rows. The finished document
' replaces any file at the target path.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports QuateTor.Interfaces
Imports System.Drawing.Design
Imports QuateTor.Actions.Import_Export.TruTopsFab

<ActionAttribute("{71C0B4A8-60B3-48D3-B480-F93DF0B55CE6}", Name:="TruTopsFabMasterDataExport", Title:="TruTopsFabMasterDataExport_Title", Description:="TruTopsFabMasterDataExport_Description", Category:="Global_Category_XmlExport", Position:=7, AllowSubAction:=False, UseTimeout:=True)> _
Public Class TruTopsFabMasterDataExport
    Implements IAction

    ''' <summary>
    ''' Default text for MetaDataAlias, one column name per line separated by CRLF. Run passes the
    ''' whole text to AliasSetsUtil.GetAliasSet, and one of its error messages shows only the first
    ''' line.
    ''' </summary>
    Private Const CMetaDataAliasList As String = _
        "PartNo" & vbCrLf & _
        "Key" & vbCrLf & _
        "PartNoExt" & vbCrLf & _
        "Description" & vbCrLf & _
        "Note" & vbCrLf & _
        "Note2" & vbCrLf & _
        "DrawingNo" & vbCrLf & _
        "Status" & vbCrLf & _
        "CADFilename" & vbCrLf & _
        "IsAutoRemoveable" & vbCrLf & _
        "ItemGroup" & vbCrLf & _
        "Category" & vbCrLf & _
        "BasicMaterial" & vbCrLf & _
        "BasicMaterialAbbreviation" & vbCrLf & _
        "SpecificWeight" & vbCrLf & _
        "UnitOfSpecificWeight" & vbCrLf & _
        "Material" & vbCrLf & _
        "MaterialDescription" & vbCrLf & _
        "MaterialThickness" & vbCrLf & _
        "UnitOfMaterialThickness" & vbCrLf & _
        "CorrectionFactorSpecificWeight" & vbCrLf & _
        "MaterialSurface" & vbCrLf & _
        "MaterialFilm" & vbCrLf & _
        "MaterialCoating" & vbCrLf & _
        "Width" & vbCrLf & _
        "UnitOfDimension" & vbCrLf & _
        "WeightPerUnit" & vbCrLf & _
        "StockUnit" & vbCrLf & _
        "MinimumUnclaimedQuantity" & vbCrLf & _
        "MaximumUnclaimedQuantity" & vbCrLf & _
        "MaxStorageLifetime" & vbCrLf & _
        "QuantificationViaWeighing" & vbCrLf & _
        "StackingType" & vbCrLf & _
        "Area" & vbCrLf & _
        "CustomerNo" & vbCrLf & _
        "CustomerName" & vbCrLf & _
        "ProcurementType" & vbCrLf & _
        "RepetitivePart" & vbCrLf & _
        "RecoveryTime" & vbCrLf & _
        "MinimumOrderQuantity" & vbCrLf & _
        "IncomingGoodsInspection" & vbCrLf & _
        "InspectionInstruction" & vbCrLf & _
        "ObligatorBatch" & vbCrLf & _
        "AutomaticPurchaseOrderProposal" & vbCrLf & _
        "SupplierNo" & vbCrLf & _
        "SupplierName" & vbCrLf & _
        "SsdAcceleration" & vbCrLf & _
        "FavoriteBendToolList" & vbCrLf & _
        "BendAllowanceType" & vbCrLf & _
        "KFactor" & vbCrLf & _
        "OperationNo" & vbCrLf & _
        "Activity" & vbCrLf & _
        "WorkPlace" & vbCrLf & _
        "TargetProcessingTime" & vbCrLf & _
        "Barcode" & vbCrLf & _
        "TargetSetupTime" & vbCrLf & _
        "TargetMeasureTime" & vbCrLf & _
        "TargetRestTime" & vbCrLf & _
        "TargetLeadTime" & vbCrLf & _
        "ActivityDescription" & vbCrLf & _
        "RequestNumber" & vbCrLf & _
        "DueDate" & vbCrLf & _
        "ActivityCheckUp" & vbCrLf & _
        "CheckUpInstruction" & vbCrLf & _
        "IsQuantityDependent" & vbCrLf & _
        "UseFixedCosts" & vbCrLf & _
        "FixedCosts" & vbCrLf & _
        "ActivityFactor" & vbCrLf & _
        "MonitoringFlag" & vbCrLf & _
        "FeedbackFlag" & vbCrLf & _
        "ErpID"

    ''' <summary>
    ''' Default for ParentChildAlias; its five lines match the five properties of
    ''' PPSImportPartWorkingStepResource, the element filled from each link row.
    ''' </summary>
    Private Const CParentChildAliasList As String = _
        "ArticleNo" & vbCrLf & _
        "Material" & vbCrLf & _
        "Quantity" & vbCrLf & _
        "UnitOfQuantity" & vbCrLf & _
        "PositionNo"

#Region "Properties"

    ''' <summary>
    ''' Resolved through the run context's variables in Run; an empty result stops the action before
    ''' any database access.
    ''' </summary>
    <CategoryOrderAttribute("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.MainOutput)> _
    <DisplayName("Global_DpsTaskId_DisplayName")> _
    <Description("Global_DpsTaskId_Description")> _
    <PropertyOrderAttribute(1)> _
    <VariableAttribute(False)> _
    <Required()> _
    Public Property DpsTaskId() As String = ""

    ''' <summary>
    ''' Passed unchanged to AliasSetsUtil.GetAliasSet for both alias texts.
    ''' </summary>
    <CategoryOrderAttribute("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.MainOutput)> _
    <DisplayName("Global_UseAliasSets_DisplayName")> _
    <Description("Global_UseAliasSets_Description")> _
    <PropertyOrderAttribute(2)> _
    Public Property UseAliasSets() As Boolean = False

    <CategoryOrderAttribute("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.MainOutput)> _
    <DisplayName("Global_MetaDataAlias_DisplayName")> _
    <Description("Global_MetaDataAlias_Description")> _
    <Editor(GetType(MultilineStringEditor), GetType(UITypeEditor))> _
    <PropertyOrderAttribute(3)> _
    <Variable(False)> _
    Public Property MetaDataAlias() As String = CMetaDataAliasList

    <CategoryOrderAttribute("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.MainOutput)> _
    <DisplayName("Global_ParentChildAlias_DisplayName")> _
    <Description("Global_ParentChildAlias_Description")> _
    <Editor(GetType(MultilineStringEditor), GetType(UITypeEditor))> _
    <PropertyOrderAttribute(4)> _
    <Variable(False)> _
    Public Property ParentChildAlias() As String = CParentChildAliasList

    ''' <summary>
    ''' When False, TraverseParentChild does not recurse, so only the main assembly becomes a part,
    ''' though its direct children still appear as resources of its working step.
    ''' </summary>
    <CategoryOrderAttribute("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.MainOutput)> _
    <DisplayName("TruTopsFabMasterDataExport_CreateChildNodesInAssemblyXML_DisplayName")> _
    <Description("TruTopsFabMasterDataExport_CreateChildNodesInAssemblyXML_Description")> _
    <PropertyOrderAttribute(5)> _
    Public Property CreateChildNodesInAssemblyXML() As Boolean = True

    ''' <summary>
    ''' Names a variable whose value must be a Dictionary(Of String, Object) that
    ''' SqlUtil.CheckDatasource accepts; a value of another type fails the cast in Run, before the
    ''' Try block.
    ''' </summary>
    <CategoryOrderAttribute("Global_Category_Datasource", CategoryOrderAttribute.CategoryPosition.Setup)> _
    <DisplayName("Global_Datasource_DisplayName")> _
    <Description("Global_Datasource_Description")> _
    <DefaultValue("Global_Datasource_DefaultValue")> _
    <PropertyOrderAttribute(1)> _
    <VariableAttribute(True)> _
    <Required()> _
    Public Property Datasource() As String = My.Resources.Language.Global_Datasource_DefaultValue

    ''' <summary>
    ''' Resolved in Run; a file already at the resolved path is deleted and replaced, except when no
    ''' metadata rows are found.
    ''' </summary>
    <CategoryOrderAttribute("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Input)> _
    <DisplayName("Global_XmlFile_DisplayName")> _
    <Description("Global_XmlFile_Description")> _
    <Required()> _
    <Variable(False)> _
    <PropertyOrderAttribute(1)> _
    Public Property XmlFile() As String = ""

#End Region

    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run

        ' The input checks run outside the Try block, so their messages reach the caller
        ' unwrapped, unlike every failure after them.
        Dim taskId As String = context.Variable.Resolve(DpsTaskId)
        If String.IsNullOrEmpty(taskId) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDpsTaskId)
        End If
        Dim datasourceItem As Dictionary(Of String, Object) = Nothing
        datasourceItem = CType(context.Variable.Get(Datasource), Dictionary(Of String, Object))
        If datasourceItem Is Nothing OrElse Not SqlUtil.CheckDatasource(datasourceItem) Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Datasource))
        End If
        Dim xmlFilePath As String = context.Variable.Resolve(XmlFile)
        If String.IsNullOrEmpty(xmlFilePath) Then
            Throw New ApplicationException(My.Resources.Language.TruTopsFabMasterDataExport_Msg_NoXmlFile)
        End If

        Try
            Dim dtParentChild As DataTable
            Dim sql As String
            Dim sqlHelper As New SqlUtil(datasourceItem)
            Dim aliasMetaData As AliasSetsUtil.AliasSet = Nothing
            ' Each of the three failure results throws its own message; any other result lets the
            ' export continue.
            Select Case AliasSetsUtil.GetAliasSet(context, UseAliasSets, MetaDataAlias, aliasMetaData)
                Case AliasSetsUtil.Result.NoAliasSet
                    Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)
                Case AliasSetsUtil.Result.NoAlias
                    Throw New ApplicationException(My.Resources.Language.Global_Msg_AliasSetNotFoundForMetaData)
                Case AliasSetsUtil.Result.AliasSetNotFound
                    ' Split(...)(0) puts only the first line of MetaDataAlias into the message.
                    Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_AliasSetNameNotFoundForMetaData, Split(MetaDataAlias, vbCrLf)(0)))
            End Select
            Dim aliasParentChild As AliasSetsUtil.AliasSet = Nothing
            ' Same checks for the link columns, with messages that name ParentChild instead of
            ' MetaData.
            Select Case AliasSetsUtil.GetAliasSet(context, UseAliasSets, ParentChildAlias, aliasParentChild)
                Case AliasSetsUtil.Result.NoAliasSet
                    Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)
                Case AliasSetsUtil.Result.NoAlias
                    Throw New ApplicationException(My.Resources.Language.Global_Msg_AliasSetNotFoundForParentChild)
                Case AliasSetsUtil.Result.AliasSetNotFound
                    Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_AliasSetNameNotFoundForParentChild, Split(ParentChildAlias, vbCrLf)(0)))
            End Select

            ' read all metadata
            sql = String.Format("SELECT * FROM MetaData WHERE {0}='{1}'", "GUID", taskId.Replace("'", "''"))
            ' Both tables are filtered by a GUID column equal to the task id. Doubling apostrophes
            ' keeps an id such as ab'c inside the SQL literal, as 'ab''c'.
            Dim dtMetaData As DataTable = sqlHelper.Read(sql, False)
            ' read all parent child
            sql = String.Format("SELECT * FROM ParentChild WHERE {0}='{1}'", "GUID", taskId.Replace("'", "''"))
            dtParentChild = sqlHelper.Read(sql, False)

            ' With no metadata the action only logs a warning and returns, writing nothing and
            ' leaving any existing output file in place; an empty ParentChild table alone is not
            ' an error.
            If dtMetaData.Rows.Count = 0 Then
                context.Log(IRunContext.LogLevel.Warning, My.Resources.Language.Global_Msg_NoData)
                Exit Sub
            End If

            ' get the main assembly
            Dim dpsGuid As String = String.Empty
            If dtParentChild.Rows.Count = 0 Then
                ' Without links, the first metadata row is taken as the only part, and its working
                ' step gets no resources.
                dpsGuid = dtMetaData.Rows(0)("DPSGUID")
            Else
                ' to collect the main assembly = parent of parent childs, which is not in DPSGUIDChild
                Dim lstDpsGuidParent As List(Of Object) = (From row As DataRow In (From r In dtParentChild.Rows.Cast(Of Object) Select CType(r, DataRow)) _
                                       Where ((From ri In dtParentChild.Rows.Cast(Of Object) Select CType(ri, DataRow)).Select(Function(r) r("DPSGUIDChild")).Contains(row.Item("DPSGUIDParent")) = False) _
                                       ).Select(Function(r) r.Item("DPSGUIDParent")).Distinct.ToList
                ' lstDpsGuidParent holds each distinct DPSGUIDParent that never occurs as a
                ' DPSGUIDChild. Links A→B and B→C give [A], so A is the root. A→C plus B→C give
                ' [A, B] and fail as more than one main assembly. A→B plus B→A give [] and fail as
                ' no main assembly.
                Select Case lstDpsGuidParent.Count
                    Case 0
                        Throw New ApplicationException(My.Resources.Language.TruTopsFabMasterDataExport_Msg_NoMainAssembly)
                    Case Is > 1
                        Throw New ApplicationException(My.Resources.Language.TruTopsFabMasterDataExport_Msg_MoreThanOneMainAssembly)
                    Case Else
                        dpsGuid = lstDpsGuidParent.First
                End Select
            End If

            ' The whole document is built in memory before the target file is touched.
            Dim xml As New PPSImport
            TraverseParentChild(dpsGuid, dtMetaData, dtParentChild, aliasMetaData, aliasParentChild, xml)

            ' The old file is deleted before Save, so a Save that throws leaves no file at the
            ' path.
            If IO.File.Exists(xmlFilePath) Then
                IO.File.Delete(xmlFilePath)
            End If
            xml.Save(xmlFilePath)

        Catch ex As Exception
            ' Every failure inside the Try, including the ApplicationExceptions thrown above, is
            ' rethrown with only its message inserted into Global_Msg_Error; the original
            ' exception is not attached as InnerException.
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_Error, ex.Message))
        End Try

    End Sub

    ''' <summary>
    ''' Writes the part for guid and then recurses into each child in link-row order, so an
    ''' assembly always comes before its children in Parts. path holds the nodes above guid; a
    ''' node that is already on it closes a loop in the links, and the run fails as for a loop
    ''' without a main assembly. A child linked under two parents is written once for each parent.
    ''' </summary>
    Private Sub TraverseParentChild(ByVal guid As String, _
                                    ByVal dtMetaData As DataTable, _
                                    ByVal dtParentChild As DataTable, _
                                    ByVal aliasMetaData As AliasSetsUtil.AliasSet, _
                                    ByVal aliasParentChild As AliasSetsUtil.AliasSet, _
                                    ByVal xml As PPSImport, _
                                    Optional ByVal path As List(Of String) = Nothing)

        ' Only the first call omits path; each recursive call passes a list of its own.
        If path Is Nothing Then path = New List(Of String)
        If path.Contains(guid) Then Throw New ApplicationException(My.Resources.Language.TruTopsFabMasterDataExport_Msg_NoMainAssembly)

        Dim dtv As DataView
        dtv = New DataView(dtParentChild)
        dtv.RowFilter = String.Format("{0}='{1}'", "DPSGUIDParent", guid)

        ' lst holds the link rows whose parent is guid; it feeds both the resources of this part
        ' and the recursion below.
        Dim lst As List(Of DataRow) = (From r In dtv.Cast(Of Object) Select CType(r, DataRowView)).Select(Function(r) r.Row).ToList

        ' create for the actual parent
        CreatePart(guid, dtMetaData, dtParentChild, lst, aliasMetaData, aliasParentChild, xml)

        If CreateChildNodesInAssemblyXML Then
            For Each r As DataRow In lst
                ' path.Concat({guid}).ToList builds a new list for each child, so path holds only
                ' ancestors and a node reached through two separate branches is not taken for a
                ' loop. For example, links A→B, A→C, B→D and C→D visit D twice, with paths [A, B]
                ' and [A, C].
                TraverseParentChild(r("DPSGUIDChild"), dtMetaData, dtParentChild, aliasMetaData, aliasParentChild, xml, path.Concat({guid}).ToList)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Adds one part for guid. The part and its single working step are filled from the node's
    ''' metadata row and its own link row, and each row in lstParentChilds adds a resource filled
    ''' from that child's metadata row and link row. dtParentChild serves only to find the node's
    ''' own link row.
    ''' </summary>
    Private Sub CreatePart(ByVal guid As String, _
                           ByVal dtMetaData As DataTable, _
                           ByVal dtParentChild As DataTable, _
                           ByVal lstParentChilds As List(Of DataRow), _
                           ByVal aliasMetaData As AliasSetsUtil.AliasSet, _
                           ByVal aliasParentChild As AliasSetsUtil.AliasSet, _
                           ByVal xml As PPSImport)

        Dim drMetaData As DataRow = GetDataRow(guid, "DPSGUID", dtMetaData)
        ' GetDataRow returns the first link that names guid as child. A node linked under several
        ' parents therefore always takes its link values from that first link, whichever parent
        ' led here; the main assembly has no such link, and Nothing is passed on.
        Dim drParentChild As DataRow = GetDataRow(guid, "DPSGUIDChild", dtParentChild)

        Dim newPart As New PPSImportPart
        FillElementFromDataRow(newPart, drMetaData, aliasMetaData, drParentChild, aliasParentChild, False)

        Dim pws As New PPSImportPartWorkingStep
        FillElementFromDataRow(pws, drMetaData, aliasMetaData, drParentChild, aliasParentChild, False)

        ' The loop reuses drParentChild and drMetaData as its own variables; both are already
        ' consumed above, so overwriting them changes nothing. A child without a metadata row
        ' yields Nothing for drMetaData.
        For Each drParentChild In lstParentChilds
            drMetaData = GetDataRow(drParentChild("DPSGUIDChild"), "DPSGUID", dtMetaData)
            Dim res As New PPSImportPartWorkingStepResource
            FillElementFromDataRow(res, drMetaData, aliasMetaData, drParentChild, aliasParentChild, False)
            pws.Resources.Add(res)
        Next

        ' The working step is attached only after all its resources are collected, and the part is
        ' appended after that, so Parts lists nodes in visiting order.
        newPart.WorkingPlan.Add(pws)

        xml.Parts.Add(newPart)

    End Sub

    ''' <summary>
    ''' Returns the first row of dt, in view order, whose field equals guid under a DataView text
    ''' filter, or Nothing when none matches.
    ''' </summary>
    Private Function GetDataRow(ByVal guid As String, ByVal field As String, ByVal dt As DataTable) As DataRow

        Dim res As DataRow = Nothing

        Dim dv As New DataView(dt)
        dv.RowFilter = String.Format("{0}='{1}'", field, guid)
        If dv.Count > 0 Then
            res = dv(0).Row
        End If
        dv = Nothing

        Return res

    End Function

End Class
