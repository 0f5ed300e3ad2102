' Exports bill-of-materials data from the SQL tables MetaData and ParentChild into EPDM XML files,
' as an action the host starts through IAction.Run. Run checks the inputs, loads two alias sets
' and confirms that the requested ids exist. It then calls CreateXML for each matching MetaData
' row. CreateXML walks the ParentChild hierarchy and fills one shared dictionary with a BOM table
' per component. WriteBomXML turns each dictionary entry into a file, mapping XML property and
' column names to table columns through the alias sets, with the GetValueMetaDataTable overloads
' doing the MetaData lookups by DPSGUID.
Imports QuateTor.Interfaces
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.ComponentModel
Imports QuateTor.Actions.Import_Export.EPDM

<ActionAttribute("{ABB3CE5F-73A0-49B1-AFAF-1431835A1464}", Name:="EPDM_XML_Export", Title:="EPDM_XML_EXPORT_TITLE", Description:="EPDM_XML_EXPORT_DESCRIPTION", Category:="Global_Category_XmlExport", Position:=1, AllowSubAction:=False, UseTimeout:=True)>
Public Class PdmpXmlExport
    Implements IAction

    ''' <summary>
    ''' The Description attributes hold resource keys rather than display text, like the keys on the
    ''' properties below.
    ''' </summary>
    Public Enum EnumXml_Format
        <Description("EPDM_XML_TYPE_TABULARY")>
        tabulary = 10
        <Description("EPDM_XML_TYPE_STRUCTURED")>
        structured = 20
    End Enum

    Private Const CMetaDataAliasList As String = ""
    Private Const CParentChildAliasList As String = ""

    ''' <summary>
    ''' Resolved as a variable expression in Run and matched against the GUID column of both tables;
    ''' this or DpsGuid must resolve to a non-blank value.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("Global_DpsTaskId_DisplayName")>
    <Description("Global_DpsTaskId_Description")>
    <PropertyOrder(1)>
    <Variable(False)>
    <Required()>
    Public Property DpsTaskId As String = ""

    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("Global_UseAliasSets_DisplayName")>
    <Description("Global_UseAliasSets_Description")>
    <PropertyOrder(2)>
    Public Property UseAliasSets As Boolean = False

    ''' <summary>
    ''' Handed to AliasSetsUtil.GetAliasSet together with UseAliasSets; when the named set is not
    ''' found, the error message quotes the first line of this text.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("Global_MetaDataAlias_DisplayName")>
    <Description("Global_MetaDataAlias_Description")>
    <Editor(GetType(ComponentModel.Design.MultilineStringEditor), GetType(Drawing.Design.UITypeEditor))>
    <PropertyOrder(3)>
    <Variable(False)>
    Public Property MetaDataAlias As String = ""

    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("Global_ParentChildAlias_DisplayName")>
    <Description("Global_ParentChildAlias_Description")>
    <Editor(GetType(ComponentModel.Design.MultilineStringEditor), GetType(Drawing.Design.UITypeEditor))>
    <PropertyOrder(4)>
    <Variable(False)>
    Public Property ParentChildAlias As String = ""

    ''' <summary>
    ''' Matched against MetaData.DPSGUID; each matching MetaData row becomes a starting component
    ''' for CreateXML.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("EPDM_XMLEXPORT_DPSGUID")>
    <Description("GLOBAL_XMLEXPORT_DPSGUID_DESCRIPTION")>
    <PropertyOrder(2)>
    <Variable(False)>
    Public Property DpsGuid As String = ""

    ''' <summary>
    ''' When True, CreateXML recurses into every child listed in ParentChild, so each descendant
    ''' also gets its own entry and file.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("EPDM_XMLEXPORT_CreateXMLForChildComponents")>
    <Description("EPDM_XMLEXPORT_CreateXMLForChildComponents_DESCIRPTION")>
    <DefaultValue(False)>
    <PropertyOrder(5)>
    Public Property CreateXMLForChildComponents As Boolean = False

    ''' <summary>
    ''' Names a MetaData column, read directly without alias mapping; when non-blank, a component's
    ''' file is written only if that column holds a value converting to 1.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("EPDM_XMLEXPORT_EXPORTMARKER")>
    <Description("EPDM_XMLEXPORT_EXPORTMARKER_DESCIRPTION")>
    <PropertyOrder(6)>
    <Variable(False)>
    Public Property ExportMarker As String = ""

    ''' <summary>
    ''' Holds the name of a variable read with Get rather than Resolve; its value must be a
    ''' Dictionary(Of String, Object) that SqlUtil.CheckDatasource accepts.
    ''' </summary>
    <CategoryOrder("Global_Category_Datasource", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("Global_Datasource_DisplayName")>
    <Description("Global_Datasource_Description")>
    <DefaultValue("Global_Datasource_DefaultValue")>
    <PropertyOrder(1)>
    <Variable(True)>
    <Required()>
    Public Property Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue

    ''' <summary>
    ''' Resolved in Run and created if missing; Run builds the file names inside it.
    ''' </summary>
    <CategoryOrder("Global_Category_FileOutput", CategoryOrderAttribute.CategoryPosition.Third)>
    <DisplayName("EPDM_XML_OUTPUT_FILE")>
    <Description("EPDM_XML_OUTPUT_FILE_DESCRIPTION")>
    <PropertyOrder(1)>
    <Required()>
    <Variable(False)>
    Public Property XmlDirectory As String = ""

    ''' <summary>
    ''' Every failure inside the Try is logged in full and rethrown as an ApplicationException
    ''' carrying only the message; the datasource and directory checks above it throw directly.
    ''' </summary>
    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run
        Dim datasourceValues As Dictionary(Of String, Object) = CType(context.Variable.Get(Me.Datasource), Dictionary(Of String, Object))
        If (datasourceValues Is Nothing) OrElse (Not SqlUtil.CheckDatasource(datasourceValues)) Then Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Me.Datasource))


        Dim xmlDir As String = context.Variable.Resolve(Me.XmlDirectory)
        If String.IsNullOrEmpty(xmlDir) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_XmlDirNotDefinied)

        Try
            Dim sql As New SqlUtil(datasourceValues)

            Dim aliasSetMeta As AliasSetsUtil.AliasSet = Nothing
            ' Only the three failure results listed stop the run; the same handling is repeated
            ' below for the parent-child set with its own messages.
            Select Case AliasSetsUtil.GetAliasSet(context, Me.UseAliasSets, Me.MetaDataAlias, aliasSetMeta)
                Case AliasSetsUtil.Result.NoAliasSet
                    Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)
                Case AliasSetsUtil.Result.NoAlias
                    Throw New ApplicationException(My.Resources.Language.Global_Msg_AliasSetNotFoundForMetaData)
                Case AliasSetsUtil.Result.AliasSetNotFound
                    Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_AliasSetNameNotFoundForMetaData, Split(Me.MetaDataAlias, vbNewLine).First))
            End Select

            Dim aliasSetParentChild As AliasSetsUtil.AliasSet = Nothing
            Select Case AliasSetsUtil.GetAliasSet(context, Me.UseAliasSets, Me.ParentChildAlias, aliasSetParentChild)
                Case AliasSetsUtil.Result.NoAliasSet
                    Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)
                Case AliasSetsUtil.Result.NoAlias
                    Throw New ApplicationException(My.Resources.Language.Global_Msg_AliasSetNotFoundForParentChild)
                Case AliasSetsUtil.Result.AliasSetNotFound
                    Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_AliasSetNameNotFoundForParentChild, Split(Me.ParentChildAlias, vbNewLine).First))
            End Select

            ' Both sets are forced to case-sensitive, which makes the header merge in WriteBomXML
            ' keep names that differ only in case as separate columns.
            aliasSetMeta.CaseSensitive = True
            aliasSetParentChild.CaseSensitive = True

            Dim sDpsTaskId As String = context.Variable.Resolve(Me.DpsTaskId)
            Dim sDpsGuid As String = context.Variable.Resolve(Me.DpsGuid)
            Dim sExportMarker As String = context.Variable.Resolve(Me.ExportMarker)

            Try
                ' Creates xmlDir together with any missing parents. Any failure is replaced by
                ' one generic message and the original exception is dropped.
                If Not System.IO.Directory.Exists(xmlDir) Then System.IO.Directory.CreateDirectory(xmlDir)
            Catch ex As Exception
                Throw New ApplicationException(My.Resources.Language.EPDM_XML_OUTPUT_FOLDER_NOT_EXISTING)
            End Try

            ' At least one id is required; after this check, every branch below has at least one
            ' non-blank value to filter on.
            If sDpsTaskId.Trim() = String.Empty AndAlso sDpsGuid.Trim() = String.Empty Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDpsTaskId_AND_NO_DPSGUID)
            End If

            ' Checking existence first turns an unknown id into a specific error instead of a run
            ' that silently writes no files.
            If sDpsGuid.Trim() <> String.Empty And sDpsTaskId.Trim() <> String.Empty Then
                'Both mentioned
                Dim resultMetaDataTest As DataTable = sql.Read($"SELECT TOP(1) * FROM MetaData WHERE [GUID]='{SqlEscape(sDpsTaskId)}' AND [DPSGUID]='{SqlEscape(sDpsGuid)}'", False)
                If resultMetaDataTest Is Nothing OrElse resultMetaDataTest.Rows.Count = 0 Then
                    Throw New ApplicationException(My.Resources.Language.EPDM_XML_EXPORT_DPSTaksID_WITH_DPSGUID_DIDNT_EXIST)
                End If
            ElseIf sDpsTaskId.Trim() <> String.Empty Then
                'DpsTaskId mentioned
                Dim resultMetaDataTest As DataTable = sql.Read($"SELECT TOP(1) * FROM MetaData WHERE [GUID]='{SqlEscape(sDpsTaskId)}'", False)
                If resultMetaDataTest.Rows.Count = 0 Then
                    Throw New ApplicationException(My.Resources.Language.EPDM_XML_EXPORT_DPSTaksID_DIDNT_EXIST)
                End If
            ElseIf sDpsGuid.Trim() <> String.Empty Then
                Dim resultMetaDataTest As DataTable = sql.Read($"SELECT TOP(1) * FROM MetaData WHERE [DPSGUID]='{SqlEscape(sDpsGuid)}'", False)
                If resultMetaDataTest.Rows.Count = 0 Then
                    Throw New ApplicationException(My.Resources.Language.EPDM_XML_EXPORT_DPSGUID_DIDNT_EXIST)
                End If
            End If

            ' The three branches cover every combination left after the check above, so the query
            ' is always filtered.
            Dim stringWhere As String = String.Empty
            If sDpsGuid.Trim() <> String.Empty And sDpsTaskId.Trim() <> String.Empty Then
                'Both mentioned
                stringWhere = $"WHERE [GUID]='{SqlEscape(sDpsTaskId)}' AND [DPSGUID]='{SqlEscape(sDpsGuid)}'"
            ElseIf sDpsTaskId.Trim() = String.Empty Then
                'DpsGuid mentioned
                stringWhere = $"WHERE [DPSGUID]='{SqlEscape(sDpsGuid)}'"
            ElseIf sDpsGuid.Trim() = String.Empty Then
                'DpsTaskId mentioned
                stringWhere = $"WHERE [GUID]='{SqlEscape(sDpsTaskId)}'"
            End If


            Dim resultMetaData As DataTable = sql.Read($"SELECT * FROM MetaData {stringWhere}", False)


            ' This lookup table is filtered only by task id, or covers the whole MetaData table
            ' when that id is blank, so WriteBomXML can also find MetaData rows for child
            ' components whose DPSGUID differs from DpsGuid.
            Dim stringWhere2 As String = String.Empty
            If sDpsTaskId.Trim() <> String.Empty Then
                'DpsTaskId mentioned
                stringWhere2 = $"WHERE [GUID]='{SqlEscape(sDpsTaskId)}'"
            End If

            Dim resultMetaData2 As DataTable = sql.Read($"SELECT * FROM MetaData {stringWhere2}", False)

            ' Shared across all CreateXML calls and keyed by component DPSGUID, so a component
            ' reached more than once keeps only its first BOM table.
            Dim parentGuidList As New Dictionary(Of String, XMLInfo)

            For Each row As DataRow In resultMetaData.Rows
                Dim parentGuid As String = row("DPSGUID").ToString()
                CreateXML(sql, sDpsTaskId, parentGuid, parentGuidList)
            Next

            ' The index counts every entry, including those WriteBomXML skips because of the
            ' export marker, so numbering can have gaps. With task "T1", DpsGuid "G1" and the
            ' third entry, the file is T1_G1_2.xml; with a blank DpsGuid it is T1__2.xml.
            Dim i As Integer = 0
            For Each pGuid In parentGuidList
                Dim filename As String = System.IO.Path.Combine(xmlDir, sDpsTaskId & "_" & sDpsGuid & "_" & i.ToString() & ".xml")
                WriteBomXML(context, sExportMarker, filename, pGuid.Value.BOMEntries, resultMetaData2, pGuid.Value.DPSGUID, aliasSetMeta, aliasSetParentChild)
                i += 1
            Next

            Return
        Catch ex As Exception
            context.Log(IRunContext.LogLevel.Error, ex.ToString())
            Throw New ApplicationException(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Builds the BOM table for one component. Row 0 describes the component itself and the
    ''' following rows are its direct children from ParentChild. When a task id is given, both
    ''' queries are narrowed to that GUID.
    ''' </summary>
    Private Sub CreateXML(ByVal db As SqlUtil, ByVal sGuid As String, ByVal parentGuid As String, ByRef guidsToProcess As Dictionary(Of String, XMLInfo))
        Dim stringWhere1 As String = $"WHERE DPSGUIDParent='{SqlEscape(parentGuid)}'"
        If sGuid.Trim() <> String.Empty Then
            stringWhere1 += $" AND GUID='{SqlEscape(sGuid)}'"
        End If

        Dim resultParentChildAsParent As DataTable = db.Read($"SELECT * FROM ParentChild {stringWhere1}", False)

        Dim stringWhere2 As String = $"WHERE DPSGUIDChild='{SqlEscape(parentGuid)}'"
        If sGuid.Trim() <> String.Empty Then
            stringWhere2 += $" AND GUID='{SqlEscape(sGuid)}'"
        End If

        Dim resultParentChildAsChild As DataTable = db.Read($"SELECT * FROM ParentChild {stringWhere2}", False)

        ' The copy is taken before the header row is inserted, so the recursion below visits only
        ' real children and never the component itself.
        Dim resultParentChildAsParentClone As DataTable = resultParentChildAsParent.Copy()

        ' Both tables come from SELECT * on ParentChild and share one column layout, so copying
        ' ItemArray works. Only the first link row is used when the component appears under
        ' several parents.
        If resultParentChildAsChild.Rows.Count > 0 Then
            Dim rowParent As DataRow = resultParentChildAsParent.NewRow()
            rowParent.ItemArray = resultParentChildAsChild.Rows(0).ItemArray
            resultParentChildAsParent.Rows.InsertAt(rowParent, 0)
        Else
            ' A component with no parent, such as a root, gets a synthetic header row: itself as
            ' child, no parent, and the task id or, when that is empty, a fresh GUID.
            Dim rowParent As DataRow = resultParentChildAsParent.NewRow()
            rowParent("DPSGUIDChild") = parentGuid
            rowParent("GUID") = IIf(sGuid.Length > 0, sGuid, Guid.NewGuid.ToString())
            rowParent("DPSGUIDParent") = DBNull.Value
            resultParentChildAsParent.Rows.InsertAt(rowParent, 0)
        End If

        ' Children are processed before the component is added below, so descendants enter the
        ' dictionary ahead of their parent.
        If Me.CreateXMLForChildComponents Then
            For Each row As DataRow In resultParentChildAsParentClone.Rows
                Dim childGuid As String = row("DPSGUIDChild").ToString()
                CreateXML(db, sGuid, childGuid, guidsToProcess)
            Next
        End If

        ' This duplicate check ensures a component shared by several parents, or returned by
        ' several MetaData rows, produces one file.
        If Not guidsToProcess.Keys.Contains(parentGuid) Then guidsToProcess.Add(parentGuid, New XMLInfo(parentGuid, resultParentChildAsParent))
    End Sub

    ''' <summary>
    ''' Writes one XML file for the component parentGuid. Transaction and BOM properties come from
    ''' that component's MetaData row. Header columns are the merged alias names, and each BOM entry
    ''' row becomes a bomrow filled from the child's MetaData row or from the entry itself.
    ''' </summary>
    Private Sub WriteBomXML(ByVal context As IRunContext,
                            ByVal sExportMarker As String,
                            ByVal sFilePath As String,
                            ByVal resultBomEntries As DataTable,
                            ByVal resultMetaData As DataTable,
                            ByVal parentGuid As String,
                            ByVal aliasMetaData As AliasSetsUtil.AliasSet,
                            ByVal aliasParentChild As AliasSetsUtil.AliasSet)

        ' A missing row or column, or a value that fails conversion, skips the file without error.
        ' For example, 1 or "1" writes the file; "0" skips it; "yes" raises FormatException and
        ' DBNull raises InvalidCastException, so both skip it.
        If sExportMarker <> String.Empty Then
            Dim MetaDaValue As Object = GetValueMetaDataTable(resultMetaData, parentGuid, sExportMarker)

            If MetaDaValue Is Nothing Then Return
            Try
                If Convert.ToInt16(MetaDaValue) <> 1 Then
                    Return
                End If
            Catch ex As FormatException
                Return
            Catch ex As InvalidCastException
                Return
            End Try

        End If

        ' The object tree is xml, then transactions, then one transaction holding exactly one bom;
        ' every later step fills this single bom.
        Dim EpdmXml As New EPDM.xml
        Dim Transactions As New EPDM.xmlTransactions
        EpdmXml.transactions = Transactions

        Dim transaction As New EPDM.xmlTransactionsTransaction
        Transactions.transaction = transaction

        Dim trBom As New EPDM.xmlTransactionsTransactionBom
        transaction.bom.Add(trBom)

        ' Each public property name is looked up through the MetaData alias set. DBNull clears the
        ' property, Nothing (no alias, row or column) leaves its default, and any other value is
        ' converted to the property type with any Nullable wrapper removed.
        For Each pi As Reflection.PropertyInfo In transaction.GetType().GetProperties()
            Dim columnvalue As Object = GetValueMetaDataTable(resultMetaData, aliasMetaData, parentGuid, pi.Name)
            If IsDBNull(columnvalue) Then
                pi.SetValue(transaction, Nothing)
            ElseIf columnvalue IsNot Nothing Then
                Dim propertyType As Type = GetTypeOfProperty(pi)
                pi.SetValue(transaction, Convert.ChangeType(columnvalue, propertyType))
            End If
        Next

        For Each pi As Reflection.PropertyInfo In trBom.GetType().GetProperties()
            Dim columnvalue As Object = GetValueMetaDataTable(resultMetaData, aliasMetaData, parentGuid, pi.Name)
            Dim propertyType As Type = GetTypeOfProperty(pi)
            If IsDBNull(columnvalue) Then
                pi.SetValue(trBom, Nothing)
            Else
                If columnvalue IsNot Nothing Then
                    pi.SetValue(trBom, Convert.ChangeType(columnvalue, propertyType))
                End If
            End If
        Next

        ' The header lists the MetaData alias names in order, then any parent-child names not
        ' already present; because CaseSensitive was set in Run, the ordinal branch is the one
        ' taken.
        Dim stringListTotal As New List(Of String)

        For Each st As String In aliasMetaData.Names
            stringListTotal.Add(st)
        Next

        For Each st As String In aliasParentChild.Names
            If aliasParentChild.CaseSensitive Then
                If Not stringListTotal.Contains(st) Then
                    stringListTotal.Add(st)
                End If
            Else
                If Not stringListTotal.Contains(st, StringComparer.OrdinalIgnoreCase) Then
                    stringListTotal.Add(st)
                End If
            End If
        Next

        ' col_no is the position at insertion, so columns are numbered 0, 1, 2 and so on. For
        ' example, MetaData names A, B and parent-child names B, C give A:0, B:1, C:2.
        For Each st As String In stringListTotal
            Dim newBomcol As New EPDM.xmlTransactionsTransactionBomBomcol
            newBomcol.name = st
            newBomcol.col_no = trBom.bomheader.Count
            trBom.bomheader.Add(newBomcol)
        Next

        ' Row 0 of resultBomEntries is the component's own header row from CreateXML, so the first
        ' bomrow describes the parent and the rest its children.
        For i As Integer = 0 To resultBomEntries.Rows.Count - 1
            Dim rowBomentries As DataRow = resultBomEntries.Rows(i)

            Dim newrow As New EPDM.xmlTransactionsTransactionBomBomrow
            For Each pi As Reflection.PropertyInfo In newrow.GetType().GetProperties()
                Dim columnvalue As Object = GetValueMetaDataTable(resultMetaData, aliasMetaData, rowBomentries("DPSGUIDChild").ToString(), pi.Name)
                Dim propertyType As Type = GetTypeOfProperty(pi)
                ' Unlike the transaction loop, a missing value resets value-type properties to
                ' their default, for example 0 for Integer, while reference-type properties are
                ' left untouched.
                If columnvalue Is Nothing Then
                    If propertyType.IsValueType Then
                        pi.SetValue(newrow, Activator.CreateInstance(propertyType))
                    End If
                Else
                    If IsDBNull(columnvalue) Then
                        pi.SetValue(newrow, Nothing)
                    Else
                        pi.SetValue(newrow, Convert.ChangeType(columnvalue, propertyType))
                    End If
                End If
            Next

            ' Set after the reflection loop so the position in resultBomEntries overrides any
            ' row_no value taken from MetaData.
            newrow.row_no = i

            Dim guidChild As String = rowBomentries("DPSGUIDChild").ToString()
            For Each pi2 As EPDM.xmlTransactionsTransactionBomBomcol In trBom.bomheader
                Dim newbomcell As New EPDM.xmlTransactionsTransactionBomBomrowBomcell

                With newbomcell
                    .col_no = pi2.col_no
                    ' A MetaData column takes precedence over a ParentChild column of the same
                    ' alias name. A cell with no match in either keeps an unset value but still
                    ' carries its col_no.
                    If resultMetaData.Columns.Contains(aliasMetaData.Attribute(pi2.name)) Then
                        Dim resultMetaDataSelect As DataRow() = resultMetaData.Select("DPSGUID='" & guidChild & "'")
                        If resultMetaDataSelect IsNot Nothing AndAlso resultMetaDataSelect.Count > 0 Then
                            .value = resultMetaDataSelect.First.Item(aliasMetaData.Attribute(pi2.name)).ToString()
                        End If
                    ElseIf resultBomEntries.Columns.Contains(aliasParentChild.Attribute(pi2.name)) Then
                        ' Takes the first entry with this DPSGUIDChild, which is row i unless the
                        ' same child occurs earlier in the table.
                        Dim resultParentDataSelect As DataRow() = resultBomEntries.Select("DPSGUIDChild='" & guidChild & "'")
                        If resultParentDataSelect IsNot Nothing AndAlso resultParentDataSelect.Count > 0 Then
                            .value = resultParentDataSelect.First.Item(aliasParentChild.Attribute(pi2.name)).ToString()
                        End If
                    End If

                End With

                newrow.bomcell.Add(newbomcell)
            Next
            trBom.bomrow.Add(newrow)
        Next

        ' SaveToFile reports failure through its error argument rather than by throwing, so the
        ' error is rethrown here for Run to log.
        Dim saveError As Exception = Nothing
        EpdmXml.SaveToFile(sFilePath, saveError)

        If saveError IsNot Nothing Then
            Throw saveError
        Else
            context.Log(IRunContext.LogLevel.Info, $"XML gespeichert: {sFilePath}")
        End If
    End Sub

    ''' <summary>
    ''' Unwraps Nullable(Of T) to T, for example Integer? to Integer, because Convert.ChangeType
    ''' cannot target a Nullable type; it returns Nothing when prop is Nothing.
    ''' </summary>
    Private Function GetTypeOfProperty(ByVal prop As Reflection.PropertyInfo) As Type
        Dim propertyType As Type = Nothing
        If prop IsNot Nothing Then
            propertyType = Nullable.GetUnderlyingType(prop.PropertyType)
            If propertyType Is Nothing Then
                propertyType = prop.PropertyType
            End If
        End If
        Return propertyType
    End Function

    ''' <summary>
    ''' Maps an XML property name to a MetaData column through the alias set. It returns Nothing
    ''' when the alias has no entry, which callers treat as "leave as is".
    ''' </summary>
    Private Function GetValueMetaDataTable(ByVal resultMetaData As DataTable, ByVal aliasMetaData As AliasSetsUtil.AliasSet, ByVal guidValue As String, ByVal columnName As String) As Object
        If aliasMetaData.Contains(columnName) Then
            Dim columnNameMetaData As String = aliasMetaData.Attribute(columnName)
            Return GetValueMetaDataTable(resultMetaData, guidValue, columnNameMetaData)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the column value from the first row whose DPSGUID equals guidValue. It can return
    ''' DBNull for a null column, which callers keep apart from Nothing, meaning no matching row or
    ''' column.
    ''' </summary>
    Private Function GetValueMetaDataTable(ByVal resultMetaData As DataTable, ByVal guidValue As String, ByVal columnName As String) As Object
        Dim metaDataSelect As DataRow() = resultMetaData.Select(String.Format("{0}='{1}'", "DPSGUID", guidValue))
        If resultMetaData.Columns.Contains(columnName) AndAlso metaDataSelect.Count > 0 Then
            Return metaDataSelect(0).Item(columnName)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Doubles single quotes for embedding in the single-quoted SQL literals above, so O'Neil
    ''' becomes O''Neil; Nothing is passed through unchanged.
    ''' </summary>
    Private Shared Function SqlEscape(ByVal value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function

End Class
