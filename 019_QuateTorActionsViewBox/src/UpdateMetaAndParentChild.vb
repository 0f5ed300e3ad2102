' Synchronises two destination tables with source tables for one class and one task, and is driven
' by Run. Run resolves the five settings, validates them, looks up the class and its matching
' connected class, then calls UpdateMeta before UpdateParentChild. UpdateMeta inserts or updates
' one destination meta row per source row, keyed on the class index column. UpdateParentChild
' reads source pairs translated to DPSKeyId values, then adds, updates or deletes destination
' pairs in memory before one final Write. The shared Row/Rows helpers do the per-row copying, with
' SqlText quoting every value placed in SQL text or DataView filters.
Imports System.ComponentModel
Imports QuateTor.Interfaces

<ActionAttribute("{B37A641A-1EA2-4B90-9FE8-A76B2BA5E383}",
                 Name:="Update Meta and Parent/Child",
                 Title:="UpdateMetaAndParentChild_Title",
                 Description:="UpdateMetaAndParentChild_Description",
                 Category:="ViewBox_Category",
                 Position:=5,
                 AllowSubAction:=False,
                 UseTimeout:=False)>
Public Class UpdateMetaAndParentChild
    Implements IAction

    ''' <summary>
    ''' Source meta table name; it must contain GUID, DPSGUID and DPSKeyID columns, and it is placed
    ''' into SQL text unquoted, both here and in the parent/child subqueries.
    ''' </summary>
    <Category("UpdateMetaAndParentChild_Category_Input_Meta")>
    <DisplayName("UpdateMetaAndParentChild_MetaDataTableSource_DisplayName")>
    <Description("UpdateMetaAndParentChild_MetaDataTableSource_Description")>
    <Variable(False)>
    <Required>
    Public Property MetaDataTableSource As String = ""

    ''' <summary>
    ''' Source parent/child table name; it must contain GUID, DPSGUIDParent and DPSGUIDChild
    ''' columns.
    ''' </summary>
    <Category("UpdateMetaAndParentChild_Category_Input_ParentChild")>
    <DisplayName("UpdateMetaAndParentChild_ParentChildTableSource_DisplayName")>
    <Description("UpdateMetaAndParentChild_ParentChildTableSource_Description")>
    <Variable(False)>
    <Required>
    Public Property ParentChildTableSource As String = ""

    ''' <summary>
    ''' Selects the class, and also the connected class with the same guid, case-insensitively; that
    ''' connected class's Guid is stamped into GUID_1 and GUID_2.
    ''' </summary>
    <Category("Global_Category_Input")>
    <DisplayName("ViewBoxSql_ClassGuid_DisplayName")>
    <Description("ViewBoxSql_ClassGuid_Description")>
    <DefaultValue("")>
    <Variable(False)>
    <Required>
    Public Property ClassGuid As String = ""

    ''' <summary>
    ''' Both source reads keep only rows whose GUID column equals this value; Run rejects an empty
    ''' value even though it carries no Required attribute.
    ''' </summary>
    <Category("Global_Category_Input")>
    <DisplayName("UpdateMetaAndParentChild_DpsTaskId_DisplayName")>
    <Description("UpdateMetaAndParentChild_DpsTaskId_Description")>
    <Variable(False)>
    Public Property DpsTaskId As String = ""

    ''' <summary>
    ''' Optional; when set it narrows the destination pair read, joins the excluded key columns and
    ''' is written onto newly added pair rows.
    ''' </summary>
    <Browsable(True)>
    <Category("Global_Category_Input")>
    <DisplayName("UpdateMetaAndParentChild_DpsSource_DisplayName")>
    <Description("UpdateMetaAndParentChild_DpsSource_Description")>
    <Variable(False)>
    Public Property DpsSource As String = ""

#Region "Run"

    ''' <summary>
    ''' Each setting is resolved through the context's variables before use, so checks and SQL see
    ''' the resolved text, not the raw property value.
    ''' </summary>
    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run

        Dim sMetaDataTableSource = context.Variable.Resolve(MetaDataTableSource)
        Dim sParentChildTableSource = context.Variable.Resolve(ParentChildTableSource)
        Dim sClassGuid = context.Variable.Resolve(ClassGuid)
        Dim sDpsTaskId = context.Variable.Resolve(DpsTaskId)
        Dim sDpsSource = context.Variable.Resolve(DpsSource)

        ' The task id is checked first, so a run missing several settings reports the missing task
        ' id.
        If String.IsNullOrEmpty(sDpsTaskId) Then Throw New ApplicationException(My.Resources.Language.Global_Error_NoDPSTaksID)
        If String.IsNullOrEmpty(sClassGuid) Then Throw New ApplicationException(My.Resources.Language.ViewBoxSql_Run_NoClassGuid)
        If String.IsNullOrEmpty(sMetaDataTableSource) Then Throw New ApplicationException(My.Resources.Language.UpdateMetaAndParentChild_Run_NoMetaDataTableSource)
        If String.IsNullOrEmpty(sParentChildTableSource) Then Throw New ApplicationException(My.Resources.Language.UpdateMetaAndParentChild_Run_NoParentChildTableSource)

        ' Later lookups and reads depend on the shared settings, so they are initialised once if
        ' needed.
        If Not Global.ViewBox.ViewBoxSettings.Initialized Then
            Global.ViewBox.ViewBoxSettings.Initialize()
        End If

        Dim cls = Global.ViewBox.ClassList.GetClassByGuid(sClassGuid)
        If cls Is Nothing Then Throw New ApplicationException(String.Format(My.Resources.Language.ViewBoxSql_Run_NoClassFound, sClassGuid))
        ' The connected class must carry the same guid as the class itself; a class whose
        ' connected classes all differ fails here before anything is written.
        Dim cc = cls.ConnectedClasses.Where(Function(c) c.Guid.Equals(sClassGuid, StringComparison.OrdinalIgnoreCase)).Select(Function(c) c).FirstOrDefault()
        If cc Is Nothing Then Throw New ApplicationException(String.Format(My.Resources.Language.UpdateMetaAndParentChild_Run_NoConnectedClassFound, sClassGuid))

        ' Meta rows are written first because the pair source query resolves parents and children
        ' through the meta table's DPSKeyId values.
        Try
            UpdateMeta(context, cls, sDpsTaskId, sMetaDataTableSource)
            UpdateParentChild(context, cc, sDpsTaskId, sDpsSource, sMetaDataTableSource, sParentChildTableSource)
        Catch ex As Exception
            ' Any failure is rethrown as an ApplicationException that carries only the original
            ' message.
            Throw New ApplicationException(ex.Message)
        End Try

    End Sub

    Private Sub UpdateMeta(ByVal context As IRunContext, ByVal cls As Global.ViewBox.Class, ByVal sDpsTaskId As String, ByVal sMetaDataTableSource As String)

        ' These three columns must exist in the source and are never copied as ordinary fields.
        Dim colsDestMeta = New List(Of String)() From {"GUID", "DPSGUID", "DPSKeyID"}
        ' The class index column is the key the destination Write matches rows on.
        Dim idxSource = New List(Of String)() From {cls.Datasource.Index}

        Dim sMetaDataTableDestination = cls.Datasource.ViewWrite
        If String.IsNullOrEmpty(sMetaDataTableDestination) Then Throw New ApplicationException(My.Resources.Language.UpdateMetaAndParentChild_Run_NoMetaDataTableDestination)

        ' Source columns come from the settings datasource while destination columns come from the
        ' class datasource, so the two tables may live in different databases.
        Dim colsSourceMeta = CType(Global.ViewBox.ViewBoxSettings.Datasource, Global.ViewBox.DatabaseSql).Fields(sMetaDataTableSource).Select(Function(fld) fld.Name).ToList()
        Dim colsMissingMeta = colsDestMeta.Where(Function(col) Not colsSourceMeta.Contains(col, StringComparer.InvariantCultureIgnoreCase)).ToList()
        If colsMissingMeta.Count > 0 Then Throw New ApplicationException(String.Format(My.Resources.Language.UpdateMetaAndParentChild_Run_MissingFieldsInMetaData, String.Join(", ", colsMissingMeta.ToArray), sMetaDataTableSource))

        Dim colsDestination = cls.Datasource.Fields(sMetaDataTableDestination).Select(Function(fld) fld.Name).ToList()
        ' Only destination columns also present in the source (case-insensitive) are copied, minus
        ' the three required columns.
        Dim colsSame = SameFields(colsSourceMeta, colsDestination).Where(Function(fld) Not colsDestMeta.Contains(fld, StringComparer.InvariantCultureIgnoreCase)).ToList()

        Dim sSql As String = ""
        sSql = String.Format("SELECT * FROM {0} WHERE 1=1 ", sMetaDataTableSource)
        ' Run already rejects an empty task id, so this filter is always appended.
        If Not String.IsNullOrEmpty(sDpsTaskId) Then
            sSql = sSql & String.Format(" AND GUID ='{0}'", SqlText(sDpsTaskId))
        End If

        context.Log(IRunContext.LogLevel.Debug, String.Format("{0} ({1}): {2}", My.Resources.Language.UpdateMetaAndParentChild_Title, My.Resources.Language.UpdateMetaAndParentChild_Log_ReadMetaDataSource, sSql))
        Dim dtSource = CType(Global.ViewBox.ViewBoxSettings.Datasource, Global.ViewBox.DatabaseSql).Read(sSql, False)

        For Each rowSource As DataRow In dtSource.Rows
            ' The index column is cast to nvarchar(max) so it compares as text with DPSKeyID
            ' whatever its type; for example an int index 17 matches DPSKeyID '17'.
            sSql = String.Format("SELECT * FROM {0} WHERE CONVERT(nvarchar(max),[{1}])='{2}'", sMetaDataTableDestination, cls.Datasource.Index, SqlText(rowSource("DPSKeyID")))
            Dim dtDestination = cls.Datasource.Read(sSql, False)
            ' No match means a new destination row; otherwise only the first matching row is
            ' updated.
            If dtDestination.Rows.Count = 0 Then
                RowAddMetaData(rowSource, dtDestination, cls.Datasource.Index, colsSame)
            Else
                RowUpdateMetaData(rowSource, dtDestination.Rows(0), colsSame)
            End If
            ' Each source row is written as soon as it is handled, using the index column as key.
            cls.Datasource.Write(dtDestination, sMetaDataTableDestination, idxSource, False)
        Next

    End Sub

    ''' <summary>
    ''' Builds one destination row from the copyable columns and links it by putting the source
    ''' DPSKeyID into the index column.
    ''' </summary>
    Private Sub RowAddMetaData(ByVal rowSource As DataRow, ByVal dtDestination As DataTable, ByVal indexDestination As String, ByVal cols As List(Of String))

        Dim rowDestination = dtDestination.NewRow()
        For Each colSource In cols
            SetColumnValue(rowSource, colSource, rowDestination, colSource)
        Next
        SetColumnValue(rowSource, "DPSKeyID", rowDestination, indexDestination)
        dtDestination.Rows.Add(rowDestination)

    End Sub

    ''' <summary>
    ''' Touches only columns whose text forms differ, so unchanged columns keep their current value
    ''' and row state.
    ''' </summary>
    Private Sub RowUpdateMetaData(ByVal rowSource As DataRow, ByVal rowDestination As DataRow, ByVal cols As List(Of String))

        For Each colSource In cols
            ' Values compare as text, so 5 and "5" count as equal while "5 " and "5" do not.
            If Not rowSource(colSource).ToString().Equals(rowDestination(colSource).ToString()) Then
                SetColumnValue(rowSource, colSource, rowDestination, colSource)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Looks the destination column up by exact, case-sensitive name; when not found, the raw text
    ''' is assigned through the row's own name lookup instead.
    ''' </summary>
    Private Sub SetColumnValue(ByVal rowSource As DataRow, ByVal colNameSource As String, ByVal rowDestination As DataRow, ByVal colNameDestination As String)

        Dim col = rowDestination.Table.Columns.Cast(Of Object)() _
                    .Select(Function(c) CType(c, DataColumn)) _
                    .Where(Function(c) c.ColumnName.Equals(colNameDestination)) _
                    .FirstOrDefault()

        If col IsNot Nothing Then
            ' checken of type nullable is
            Dim colIsNullAble As Boolean = col.AllowDBNull
            ' Trailing spaces are trimmed first, so a value of only spaces counts as empty.
            Dim colValueString As String = rowSource(colNameSource).ToString().TrimEnd()
            ' type verkrijgen
            Dim colType = col.DataType()
            ' An empty value becomes DBNull when allowed, an empty string in a string column, and
            ' otherwise leaves the destination value unchanged.
            If String.IsNullOrEmpty(colValueString) Then
                If colIsNullAble Then
                    rowDestination(colNameDestination) = DBNull.Value
                ElseIf colType Is GetType(String) Then
                    rowDestination(colNameDestination) = String.Empty
                End If
            Else
                ' waarde converteren
                rowDestination(colNameDestination) = ConvertToType(colValueString, colType)
            End If
        Else
            rowDestination(colNameDestination) = rowSource(colNameSource).ToString()
        End If

    End Sub

    ''' <summary>
    ''' Converts a value to the given type, unwrapping Nullable(Of T) first; a Nothing type yields
    ''' Nothing.
    ''' </summary>
    Private Function ConvertToType(ByVal value As Object, ByVal type As Type) As Object

        Dim result As Object = Nothing
        If type Is Nothing = False Then
            Dim typeNullAble = Nullable.GetUnderlyingType(type)
            ' True only when the type is Nullable(Of T), because the Xor with True negates the
            ' test: Integer? gives True, Integer gives False.
            Dim sourceIsNullAble As Boolean = typeNullAble Is Nothing Xor True
            If typeNullAble Is Nothing Then typeNullAble = type
            ' Nothing or DBNull maps to Nothing for a nullable target; Nothing for a non-nullable
            ' target throws.
            If value Is Nothing = False OrElse sourceIsNullAble Then
                ' Conversion uses the current UI culture, so "12,5" into Decimal gives 12.5 under
                ' a culture with a decimal comma.
                result = If(value Is Nothing OrElse Convert.IsDBNull(value), Nothing, Convert.ChangeType(value, typeNullAble, System.Globalization.CultureInfo.CurrentUICulture))
            Else
                Throw New Exception("Cant attrib null on non nullable. ")
            End If
        End If
        Return result

    End Function

    ''' <summary>
    ''' Wraps a name in square brackets only when it contains neither bracket: "Name" becomes
    ''' "[Name]", while "[Name]" or "a]b" is returned unchanged.
    ''' </summary>
    Private Function AutoBraces(ByVal fld As String) As String

        ' kan wel worden weergegeven ?
        If InStr(fld, "[") = 0 AndAlso InStr(fld, "]") = 0 Then
            fld = "[" & fld & "]"
        End If
        Return fld

    End Function

    ''' <summary>
    ''' Doubles single quotes so text can sit inside a quoted literal, in SQL or in a DataView
    ''' filter: O'Brien becomes O''Brien.
    ''' </summary>
    Private Function SqlText(ByVal value As Object) As String

        Return Convert.ToString(value).Replace("'", "''")

    End Function

    ''' <summary>
    ''' Works entirely in memory on two DataTables read from the settings datasource, then saves the
    ''' destination once at the end.
    ''' </summary>
    Private Sub UpdateParentChild(ByVal context As IRunContext, ByVal cc As Global.ViewBox.ConnectedClass, ByVal sDpsTaskId As String, ByVal sDpsSource As String, ByVal sMetaDataTableSource As String, ByVal sParentChildTableSource As String)

        ' These three source columns must exist; the GUID column filters by task and
        ' DPSGUIDParent/DPSGUIDChild are resolved through the meta table.
        Dim colsDestPC = New List(Of String)() From {"GUID", "DPSGUIDParent", "DPSGUIDChild"}
        ' Key and bookkeeping columns that are set explicitly when adding and are never copied as
        ' ordinary fields.
        Dim idxDest = New List(Of String)() From {"GUID", "DPSGUID_1", "DPSGUID_2", "GUID_1", "GUID_2", "Equal"}

        Dim sParentChildTableDestination = cc.TableWrite
        If String.IsNullOrEmpty(sParentChildTableDestination) Then Throw New ApplicationException(My.Resources.Language.UpdateMetaAndParentChild_Run_NoParentChildTableDestination)
        ' With a DPSSource filter in effect the column is set on added rows, so it is kept out of
        ' the copied columns.
        If String.IsNullOrEmpty(sDpsSource) = False Then idxDest.Add("DPSSource")

        Dim colsSourcePC = CType(Global.ViewBox.ViewBoxSettings.Datasource, Global.ViewBox.DatabaseSql).Fields(sParentChildTableSource).Select(Function(fld) fld.Name).ToList()
        Dim colsMissingPC = colsDestPC.Where(Function(col) colsSourcePC.Contains(col, StringComparer.InvariantCultureIgnoreCase) = False).ToList()
        If colsMissingPC.Count > 0 Then Throw New ApplicationException(String.Format(My.Resources.Language.UpdateMetaAndParentChild_Run_MissingFieldsInParentChild, String.Join(", ", colsMissingPC.ToArray), sParentChildTableSource))

        ' source ophalen
        Dim sSql As String = ""
        ' Each source row gains GUID_1 and GUID_2 equal to the connected class guid, and DPSGUID_1
        ' and DPSGUID_2 holding the DPSKeyId of the meta rows whose DPSGUID matches the row's
        ' parent and child.
        sSql = String.Format("SELECT GUID_1='{0}'", SqlText(cc.Guid)) &
               String.Format(", DPSGUID_1=(SELECT DPSKeyId FROM {0} WHERE {1}.DPSGUID={2}.DPSGUIDParent)", sMetaDataTableSource, sMetaDataTableSource, sParentChildTableSource) &
               String.Format(", GUID_2='{0}'", SqlText(cc.Guid)) &
               String.Format(", DPSGUID_2=(SELECT DPSKeyId FROM {0} WHERE {1}.DPSGUID={2}.DPSGUIDChild)", sMetaDataTableSource, sMetaDataTableSource, sParentChildTableSource) &
               String.Format(", * FROM {0} ", sParentChildTableSource) &
               String.Format(" WHERE GUID='{0}' ", SqlText(sDpsTaskId))

        If Not String.IsNullOrEmpty(sDpsTaskId) Then
            sSql = sSql & String.Format(" AND GUID ='{0}'", SqlText(sDpsTaskId))
        End If

        context.Log(IRunContext.LogLevel.Debug, String.Format("{0} ({1}): {2}", My.Resources.Language.UpdateMetaAndParentChild_Title, My.Resources.Language.UpdateMetaAndParentChild_Log_ReadParentChildSource, sSql))
        ' met custom write en read source data ophalen waarin de source reads worden vertaalt naar guids
        Dim dtSource = CType(Global.ViewBox.ViewBoxSettings.Datasource, Global.ViewBox.DatabaseSql).Read(sSql, False)

        ' destination ophalen
        sSql = String.Format("SELECT * FROM {0} WHERE  GUID_1='{1}' AND GUID_2='{2}'", sParentChildTableDestination, SqlText(cc.Guid), SqlText(cc.Guid))
        If Not String.IsNullOrEmpty(sDpsSource) Then
            sSql = sSql & String.Format(" AND DPSSource='{0}'", SqlText(sDpsSource))
        End If

        context.Log(IRunContext.LogLevel.Debug, String.Format("{0} ({1}): {2}", My.Resources.Language.UpdateMetaAndParentChild_Title, My.Resources.Language.UpdateMetaAndParentChild_Log_ReadParentChildDestination, sSql))
        Dim dtDestination = CType(Global.ViewBox.ViewBoxSettings.Datasource, Global.ViewBox.DatabaseSql).Read(sSql, False)

        ' kopie van destination ophalen voor nadere controle
        Dim dtDestinationCopy As DataTable = dtDestination.Copy()

        ' te updaten velden initializeren
        Dim colsSame = New List(Of String)()
        ' Copyable columns are destination columns outside the key list that also appear in the
        ' source query result, compared case-insensitively, under the destination's spelling.
        For Each colDestination As DataColumn In dtDestination.Columns
            If Not idxDest.Contains(colDestination.ColumnName, StringComparer.OrdinalIgnoreCase) Then
                If dtSource.Columns.Cast(Of Object)().Select(Function(c) CType(c, DataColumn)).Select(Function(c) c.ColumnName).Contains(colDestination.ColumnName, StringComparer.OrdinalIgnoreCase) Then
                    colsSame.Add(colDestination.ColumnName)
                End If
            End If
        Next

        ' dvSource and dvSourceMulti both view dtSource. dvDestinationCopy tracks
        ' destination rows not yet matched.
        Using dvSource As DataView = New DataView(dtSource)
            ' The copy of the destination is filtered per parent; whatever it still shows after
            ' all children are handled has no source pair.
            Using dvDestinationCopy As DataView = New DataView(dtDestinationCopy)
                Using dvSourceMulti As DataView = New DataView(dtSource)
                    Using dvDestination As DataView = New DataView(dtDestination)

                        ' toevoegen en wijzigen
                        For Each dpsguid_1 As String In dtSource.Rows.Cast(Of Object)().Select(Function(r) CType(r, DataRow)).Select(Function(r) r("DPSGUID_1").ToString()).Distinct().ToList()

                            ' alleen actuele
                            dvSource.RowFilter = String.Format("DPSGUID_1='{0}'", SqlText(dpsguid_1))
                            ' Only destination pairs under a parent present in the source are
                            ' checked, so pairs whose parent is absent from the source stay
                            ' untouched.
                            dvDestinationCopy.RowFilter = String.Format("DPSGUID_1='{0}'", SqlText(dpsguid_1))

                            ' The child list is materialised before any rows are removed from
                            ' dtSource, so the removals below cannot disturb this loop.
                            For Each dpsguid_2 As String In dvSource.Cast(Of Object)().Select(Function(r) CType(r, DataRowView)).Select(Function(r) r("DPSGUID_2").ToString()).Distinct().ToList()

                                ' alle parent/childs in de setten (destination)
                                Dim parentChildFilter = String.Format("DPSGUID_1='{0}' AND DPSGUID_2='{1}' ", SqlText(dpsguid_1), SqlText(dpsguid_2))
                                dvSourceMulti.RowFilter = parentChildFilter
                                dvDestination.RowFilter = parentChildFilter
                                ' Source rows are captured before they are removed from dtSource
                                ' further down.
                                Dim rowsSource = dvSourceMulti.Cast(Of Object)().Select(Function(drv) CType(drv, DataRowView)).Select(Function(drv) drv.Row).ToList()

                                ' Any duplicate on either side replaces the whole set: for example
                                ' 2 source rows and 1 destination row delete that destination row
                                ' and add two new ones.
                                If dvSourceMulti.Count > 1 OrElse dvDestination.Count > 1 Then
                                    ' meervoudige parent/child, eerst wissen, daarna toevoegen
                                    RowsDeleteParentChild(dtDestination, New ParentChild() {New ParentChild(dpsguid_1, dpsguid_2)}.ToList())
                                    RowsAddParentChild(dtDestination, rowsSource, cc.Guid, sDpsSource, colsSame)
                                ElseIf dvDestination.Count > 0 Then
                                    ' hetzelfde gewoon wijzigen
                                    RowUpdateParentChild(dtDestination, rowsSource(0), colsSame)
                                Else
                                    ' destination toevoegen
                                    RowsAddParentChild(dtDestination, rowsSource, cc.Guid, sDpsSource, colsSame)
                                End If

                                ' tegengekomene verwijderen
                                RowsRemoveParentChild(dtDestinationCopy, New ParentChild() {New ParentChild(dpsguid_1, dpsguid_2)}.ToList())
                                ' Handled pairs are removed from both working tables so later
                                ' views no longer show them; the captured source rows were already
                                ' copied above.
                                RowsRemoveParentChild(dtSource, New ParentChild() {New ParentChild(dpsguid_1, dpsguid_2)}.ToList())

                            Next

                            ' alle destinations afgehandeld, verdwijnen?
                            Dim rowsNotInSource = dvDestinationCopy.Cast(Of Object)().Select(Function(r) CType(r, DataRowView)).Select(Function(r) New ParentChild(CStr(r("DPSGUID_1")), CStr(r("DPSGUID_2")))).ToList()
                            ' Pairs left in the copy for this parent exist only in the destination
                            ' and are deleted from it.
                            If rowsNotInSource.Count > 0 Then
                                ' deletes
                                RowsDeleteParentChild(dtDestination, rowsNotInSource)
                                ' Removing them from the copy keeps a parent that shows up again
                                ' from deleting the same rows twice.
                                RowsRemoveParentChild(dtDestinationCopy, rowsNotInSource)
                            End If

                        Next

                    End Using
                End Using
            End Using
        End Using

        ' pff opslaan
        CType(Global.ViewBox.ViewBoxSettings.Datasource, Global.ViewBox.DatabaseSql).Write(dtDestination, sParentChildTableDestination, New List(Of String)() From {"GUID"}, False)

    End Sub

    ''' <summary>
    ''' Every added row gets Equal 0, a new braced Guid as GUID, the class guid in GUID_1 and
    ''' GUID_2, and the source DPSGUID_1 and DPSGUID_2; the destination table must have these
    ''' columns.
    ''' </summary>
    Private Sub RowsAddParentChild(ByVal dt As DataTable, ByVal rows As List(Of DataRow), ByVal sParentChildClassGuid As String, ByVal sDpsSource As String, ByVal cols As List(Of String))

        For Each row As DataRow In rows
            ' toevoegen
            Dim rowNew = dt.NewRow()
            ' Copies the shared columns unchanged, relying on the destination column to accept the
            ' source value.
            For Each col As String In cols
                rowNew(col) = row(col)
            Next
            ' default waarden
            rowNew("Equal") = 0
            ' Produces text like "{xxxxxxxx-...}", matching the braced guid form used for GUID
            ' keys.
            rowNew("GUID") = "{" & Guid.NewGuid().ToString() & "}"
            rowNew("GUID_1") = sParentChildClassGuid
            rowNew("DPSGUID_1") = row("DPSGUID_1")
            rowNew("GUID_2") = sParentChildClassGuid
            rowNew("DPSGUID_2") = row("DPSGUID_2")
            ' DpsSource toevoegen
            If Not String.IsNullOrEmpty(sDpsSource) AndAlso dt.Columns.Contains("DPSSource") Then
                ' Set only when a value is given and the destination actually has the column.
                rowNew("DPSSource") = sDpsSource
            End If

            dt.Rows.Add(rowNew)
        Next

    End Sub

    ''' <summary>
    ''' The caller guarantees exactly one destination row for the pair. The text form is stored,
    ''' or DBNull for a null source value, and the column converts it to its own type.
    ''' </summary>
    Private Sub RowUpdateParentChild(ByVal dt As DataTable, ByVal row As DataRow, ByVal cols As List(Of String))

        ' The view's default row state hides rows already marked Deleted, so only live rows for
        ' the pair are seen.
        Using dv As DataView = New DataView(dt)
            dv.RowFilter = String.Format("DPSGUID_1='{0}' AND DPSGUID_2='{1}'", SqlText(row("DPSGUID_1")), SqlText(row("DPSGUID_2")))
            For Each col As String In cols
                ' Compares text forms and writes only columns that differ, keeping unchanged
                ' columns untouched.
                If dv.Item(0).Row(col).ToString() <> row(col).ToString() Then
                    dv.Item(0).Row(col) = If(Convert.IsDBNull(row(col)), CObj(DBNull.Value), CObj(row(col).ToString()))
                End If
            Next
        End Using

    End Sub

    ''' <summary>
    ''' Marks every destination row for the given pairs as Deleted, so the final Write can see the
    ''' deletions.
    ''' </summary>
    Private Sub RowsDeleteParentChild(ByVal dt As DataTable, ByVal rows As List(Of ParentChild))

        Using dv As DataView = New DataView(dt)
            Dim rowsFiltered As List(Of DataRow) = New List(Of DataRow)()
            For Each parentChild In rows
                ' Alle rows bezitten
                dv.RowFilter = String.Format("DPSGUID_1='{0}' AND DPSGUID_2='{1}'", SqlText(parentChild.Parent), SqlText(parentChild.Child))
                ' Rows are gathered before deleting because deleting changes what the filtered
                ' view shows; the Contains check stops a pair listed twice from collecting a row
                ' twice.
                rowsFiltered.AddRange(dv.Cast(Of Object)().Select(Function(dvrow) CType(dvrow, DataRowView)).Where(Function(dvrow) rowsFiltered.Contains(dvrow.Row) = False).Select(Function(dvrow) dvrow.Row))
            Next

            ' delete
            For Each row In rowsFiltered
                ' Delete only marks the row with a Deleted state, unlike Remove below, which drops
                ' it from the table.
                row.Delete()
            Next

        End Using

    End Sub

    ''' <summary>
    ''' Drops rows for the given pairs from working tables outright, so they vanish from all later
    ''' views and are never saved.
    ''' </summary>
    Private Sub RowsRemoveParentChild(ByVal dt As DataTable, ByVal rows As List(Of ParentChild))

        Using dv As DataView = New DataView(dt)
            Dim rowsFiltered As List(Of DataRow) = New List(Of DataRow)()
            For Each parentChild As ParentChild In rows
                ' Alle rows bezitten
                dv.RowFilter = String.Format("DPSGUID_1='{0}' AND DPSGUID_2='{1}'", SqlText(parentChild.Parent), SqlText(parentChild.Child))
                rowsFiltered.AddRange(dv.Cast(Of Object)().Select(Function(dvrow) CType(dvrow, DataRowView)).Where(Function(dvrow) rowsFiltered.Contains(dvrow.Row) = False).Select(Function(dvrow) dvrow.Row))
            Next

            ' remove
            For Each row In rowsFiltered
                ' Collected first, then removed, for the same reason as in RowsDeleteParentChild.
                dt.Rows.Remove(row)
            Next

        End Using

    End Sub

    ''' <summary>
    ''' Returns destination names also present in the source, compared case-insensitively, in
    ''' destination order and spelling; a Nothing list on either side gives an empty list.
    ''' </summary>
    Private Function SameFields(ByVal source As List(Of String), ByVal destination As List(Of String)) As List(Of String)

        If source Is Nothing = False AndAlso destination Is Nothing = False Then
            Return destination.Where(Function(col) source.Contains(col, StringComparer.InvariantCultureIgnoreCase)).ToList
        Else
            Return New List(Of String)
        End If

    End Function

    ''' <summary>
    ''' Holds one DPSGUID_1 and DPSGUID_2 pair used to build row filters for removal and deletion.
    ''' </summary>
    Private Class ParentChild
        Public Property Parent As String
        Public Property Child As String

        Public Sub New(ByVal parent As String, ByVal child As String)
            Me.Parent = parent
            Me.Child = child
        End Sub

    End Class

#End Region

End Class
