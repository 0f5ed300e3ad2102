' Exports the metadata and parent-child rows of one task, read from a database described by a
' datasource variable, into a CADFeature load-model XML file. Run first checks the datasource and
' resolves the task id and output path. It then builds two alias lists through
' AliasSetsUtil.GetAliasSet, queries both tables and labels their attribute columns with those
' aliases. It collects the root parents and all their descendants. Each GUID that has a metadata
' row becomes an Object, filled by reflection, whose Child list holds its direct children.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports QuateTor.Actions.Beta.CADFeature
Imports QuateTor.Actions.Beta.My.Resources

<QuateTor.Interfaces.Action("{0D2FC6BC-A886-4127-A7AD-C7A471DDA44D}", Name:="CADFeature_BOM_XML_Export", Title:="CADFeature_BOM_XML_Export_Title", Description:="CADFeature_BOM_XML_Export_Description", Category:="CADFeature_BOM_XML_Export_Category", Position:=0, AllowSubAction:=False, UseTimeout:=False)>
Public Class CADFeature_BOM_XML_Export
    Implements QuateTor.Interfaces.IAction

    ''' <summary>
    ''' Default metadata aliases, one per line; the position of a name decides which AttributeNN
    ''' column feeds it, so "elid" reads Attribute01 and "is_library" reads Attribute08.
    ''' </summary>
    Private Const CMetaDataAliasList As String = "elid" & vbNewLine & "sysid" & vbNewLine & "symbvers" & vbNewLine & "symbname" & vbNewLine & "filename" & vbNewLine & "load_mode" & vbNewLine & "obj_type" & vbNewLine & "is_library"
    Private Const CParentChildAliasList As String = ""

    ''' <summary>
    ''' When true, the first line of each alias property is the name of a column in the run's alias
    ''' set table instead of the alias list itself.
    ''' </summary>
    <QuateTor.Interfaces.CategoryOrderAttribute("Global_Category_Input", QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.Input)>
    <DisplayName("Global_UseAliasSets_DisplayName")>
    <Description("Global_UseAliasSets_Description")>
    <QuateTor.Interfaces.PropertyOrder(1)>
    Public Property UseAliasSets As Boolean = False

    <QuateTor.Interfaces.CategoryOrderAttribute("Global_Category_Input", QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.Input)>
    <DisplayName("Global_ParentChildAlias_DisplayName")>
    <Description("Global_MetaDataAlias_Description")>
    <QuateTor.Interfaces.PropertyOrder(2)>
    <QuateTor.Interfaces.Variable(False)>
    <Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(UITypeEditor))>
    Public Property ParentChildAlias As String = ""

    <QuateTor.Interfaces.CategoryOrderAttribute("Global_Category_Input", QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.Input)>
    <DisplayName("Global_MetaDataAlias_DisplayName")>
    <Description("Global_MetaDataAlias_Description")>
    <QuateTor.Interfaces.PropertyOrder(2)>
    <QuateTor.Interfaces.Variable(False)>
    <Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(UITypeEditor))>
    Public Property MetaDataAlias As String = CMetaDataAliasList

    ''' <summary>
    ''' Resolved through variables at run time and used as the GUID filter of both queries.
    ''' </summary>
    <QuateTor.Interfaces.CategoryOrderAttribute("Global_Category_Input", QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.DatasourceFirst)>
    <System.ComponentModel.DisplayName("Global_DPSTaksID_DisplayName")>
    <System.ComponentModel.Description("Global_DPSTaksID_Description")>
    <QuateTor.Interfaces.PropertyOrder(3)>
    <QuateTor.Interfaces.Required>
    <Interfaces.Variable(False)>
    Public Property DpsTaskId As String = ""

    <QuateTor.Interfaces.CategoryOrderAttribute("Global_Category_Input", QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.Output)>
    <System.ComponentModel.DisplayName("Global_XmlFilePath_DisplayName")>
    <System.ComponentModel.Description("Global_XmlFilePath_Description")>
    <QuateTor.Interfaces.PropertyOrder(3)>
    <QuateTor.Interfaces.Required>
    <Interfaces.Variable(False)>
    Public Property XmlFilePath As String = ""

    ''' <summary>
    ''' Names the variable whose dictionary value SqlUtil checks and then uses to connect.
    ''' </summary>
    <QuateTor.Interfaces.CategoryOrderAttribute("Global_Category_Datasource", QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.DatasourceFirst)>
    <System.ComponentModel.DisplayName("Global_Datasource_DisplayName")>
    <System.ComponentModel.Description("Global_Datasource_Description")>
    <System.ComponentModel.DefaultValueAttribute("Global_Datasource_DefaultValue")>
    <QuateTor.Interfaces.PropertyOrder(1)>
    <QuateTor.Interfaces.Variable(True)>
    <QuateTor.Interfaces.Required>
    Public Property Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue

    ''' <summary>
    ''' Produces no file at all when either query returns no rows; every validation failure is
    ''' raised as an ApplicationException before any query runs.
    ''' </summary>
    Public Sub Run(context As QuateTor.Interfaces.IRunContext, options As QuateTor.Interfaces.IRunOptions) Implements QuateTor.Interfaces.IAction.Run
        Dim lstAliasParent As List(Of String) = Nothing
        Dim lstAlias As List(Of String) = Nothing

        Dim lstNonTech As New List(Of String)
        Dim dict As Dictionary(Of String, Object)

        If String.IsNullOrEmpty(Datasource) Then
            Throw New ApplicationException(Global_Msg_NoVariableForDatasource)
        End If

        ' Any failure during lookup or validation, including an exception thrown by the check
        ' itself, is reported with the same message naming the variable.
        Try
            dict = context.Variable.Get(Datasource)
            If dict Is Nothing OrElse Not SqlUtil.CheckDatasource(dict) Then
                Throw New ApplicationException(String.Format(Global_Msg_NoDatasourceInVariable, Datasource))
            End If
        Catch ex As Exception
            Throw New ApplicationException(String.Format(Global_Msg_NoDatasourceInVariable, Datasource))
        End Try

        ' This local shadows the property, which is why the property is reached through Me.
        Dim XmlFilePath As String = context.Variable.Resolve(Me.XmlFilePath)

        Dim taskId As String = context.Variable.Resolve(DpsTaskId)
        If String.IsNullOrEmpty(taskId) Then
            Throw New ApplicationException(Global_Msg_NoVariableForDatasource)
        End If

        ' GetAliasSet fills the list through its ByRef argument; only Ok falls through both Select
        ' blocks, so a run continues only when both alias lists resolved.
        Select Case AliasSetsUtil.GetAliasSet(context, UseAliasSets, MetaDataAlias, lstAlias)
            Case AliasSetsUtil.Result.NoAliasSet : Throw New ApplicationException(Global_Msg_NoAliasSets)
            Case AliasSetsUtil.Result.NoAlias : Throw New ApplicationException(Global_Msg_AliasSetNotFound)
            Case AliasSetsUtil.Result.AliasSetNotFound : Throw New ApplicationException(String.Format(Global_Msg_AliasSetNameNotFound, Split(MetaDataAlias, vbNewLine).First))
        End Select
        Select Case AliasSetsUtil.GetAliasSet(context, UseAliasSets, ParentChildAlias, lstAliasParent)
            Case AliasSetsUtil.Result.NoAliasSet : Throw New ApplicationException(Global_Msg_NoAliasSets)
            Case AliasSetsUtil.Result.NoAlias : Throw New ApplicationException(Global_Msg_AliasSetNotFound)
            Case AliasSetsUtil.Result.AliasSetNotFound : Throw New ApplicationException(String.Format(Global_Msg_AliasSetNameNotFound, Split(ParentChildAlias, vbNewLine).First))
        End Select

        Dim util As New SqlUtil(dict)
        ' Doubling single quotes keeps the id inside the SQL string literal of both queries.
        Dim safeTaskId As String = taskId.Replace("'", "''")
        Dim metaDataTable As DataTable = util.Read($"SELECT * FROM MetaData WHERE GUID='{safeTaskId}'", False)
        Dim parentChildTable As DataTable = util.Read($"SELECT * FROM ParentChild WHERE GUID='{safeTaskId}'", False)

        If Not (metaDataTable.Rows.Count = 0 Or parentChildTable.Rows.Count = 0) Then

            SetCaptionToDataTable(metaDataTable, lstAlias)
            SetCaptionToDataTable(parentChildTable, lstAliasParent)


            Dim lmc As New CADFeature.LoadModelConfiguration
            lmc.Version.major = 18
            lmc.Version.minor = 1

            ' Roots come first and descendants are appended, so objects are added to the model
            ' level by level.
            Dim parentGuids As List(Of String) = GetParentGUIDs(parentChildTable)
            parentGuids = GetObjectGUIDs(parentChildTable, parentGuids)

            For Each parentGuid As String In parentGuids
                Dim currentObj As New CADFeature.Object
                ' A GUID with no metadata row is skipped, and if several rows match, only the
                ' first fills the object.
                Dim objectRows = metaDataTable.Select(String.Format("DPSGUID = '{0}'", parentGuid))
                If objectRows.Length = 0 Then Continue For
                lstNonTech.AddRange(FillElementFromDatarow(currentObj, objectRows(0), lstAlias, NameOf(CADFeature.Object)))

                ProcessParentAndChildren(parentChildTable, parentGuid, currentObj)

                lmc.[Object].Add(currentObj)
            Next

            ' The file is written once, after every object has been added.
            lmc.SaveToFile(XmlFilePath)

        End If

    End Sub

    ''' <summary>
    ''' Labels the columns that follow the fixed key columns, and the name of column 1 decides where
    ''' they start. For MetaData (DPSGUID at index 1) alias 0 goes to column 2; for ParentChild
    ''' (DPSGUIDParent at index 1) it goes to column 3. The table needs at least that offset plus
    ''' the alias count in columns.
    ''' </summary>
    Private Sub SetCaptionToDataTable(dt As DataTable, aliasSet As List(Of String))
        Dim startCaptionAliasIndex As Integer
        If String.Compare(dt.Columns(1).ColumnName, "DPSGUID", True) = 0 Then
            startCaptionAliasIndex = 2
        ElseIf String.Compare(dt.Columns(1).ColumnName, "DPSGUIDParent", True) = 0 Then
            startCaptionAliasIndex = 3
        End If
        For i As Integer = 0 To aliasSet.Count - 1
            dt.Columns(i + startCaptionAliasIndex).Caption = aliasSet(i)
        Next
    End Sub

    ''' <summary>
    ''' A root is a parent that never appears as a child. With rows A→B and B→C, only A qualifies;
    ''' Distinct collapses the repeats that come from a parent having several children.
    ''' </summary>
    Private Function GetParentGUIDs(parentChild As DataTable) As List(Of String)
        Return (From row As DataRow In parentChild.Rows
                Where parentChild.Select($"DPSGUIDCHILD = '{row("DPSGUIDParent")}'").Length = 0
                Select row("DPSGUIDParent")).Cast(Of String).Distinct.ToList()
    End Function

    ''' <summary>
    ''' Extends the passed list in place and returns it. Each level gathers the direct children of
    ''' the current GUIDs and recurses on them, so with A→B and B→C, the roots {A} become {A, B, C}.
    ''' Each level deduplicates what it appends.
    ''' </summary>
    Private Function GetObjectGUIDs(parentChild As DataTable, guids As List(Of String)) As IEnumerable(Of String)
        Dim _GUIDs As New List(Of String)

        For Each guid As String In guids
            _GUIDs.AddRange((From row As DataRow In parentChild.Rows
                             Where row("DPSGUIDParent").ToString().Equals(guid, StringComparison.InvariantCultureIgnoreCase)
                             Select row("DPSGUIDChild")).Cast(Of String).Distinct)
        Next
        If _GUIDs.Count > 0 Then
            _GUIDs.AddRange(GetObjectGUIDs(parentChild, _GUIDs))
            guids.AddRange(_GUIDs.Distinct)
        End If

        Return guids
    End Function

    ''' <summary>
    ''' Adds one Child per matching row, with the child GUID as its elid; parent GUIDs are compared
    ''' ignoring case.
    ''' </summary>
    Private Sub ProcessParentAndChildren(parentChildTable As DataTable, parentGuid As String, ByRef obj As CADFeature.Object)
        For Each row As DataRow In (From row1 As DataRow In parentChildTable.Rows Where row1("DPSGUIDParent").ToString().Equals(parentGuid, StringComparison.InvariantCultureIgnoreCase) Select row1).ToList()
            Dim child As New CADFeature.Child With {.elid = row("DPSGUIDChild").ToString()}
            obj.Child.Add(child)
        Next
    End Sub

    ''' <summary>
    ''' Visits every public property of the element. A property named "value" is looked up under
    ''' replaceNameForValue instead. A writable property whose name is in the alias list reads the
    ''' column numbered by its alias position: "symbname" at index 3 reads "Attribute04". Empty
    ''' cells leave the property untouched. The returned list holds every property name visited, set
    ''' or not.
    ''' </summary>
    Private Function FillElementFromDatarow(Of T)(element As T, row As DataRow, lstAlias As List(Of String), replaceNameForValue As String) As List(Of String)
        Dim lstNonTech As New List(Of String)
        For Each mi As System.Reflection.PropertyInfo In element.GetType().GetProperties()
            Dim propName As String = mi.Name
            If String.Compare(propName, "value", True) = 0 Then propName = replaceNameForValue
            lstNonTech.Add(propName)
            If mi.CanWrite AndAlso lstAlias.Contains(propName, StringComparer.OrdinalIgnoreCase) Then
                Dim index As Integer = lstAlias.FindIndex(Function(x As String) x.Equals(propName, StringComparison.OrdinalIgnoreCase))
                Dim value As String = row($"Attribute{index + 1:00}").ToString()
                If Not String.IsNullOrEmpty(value) Then
                    If mi.PropertyType.IsEnum Then
                        ' Enum text is parsed ignoring case, so "Foo" and "foo" give the same
                        ' member.
                        mi.SetValue(element, [Enum].Parse(mi.PropertyType.UnderlyingSystemType, value, True), Nothing)
                    ElseIf mi.PropertyType.GetInterfaces.Contains(GetType(System.Collections.ICollection)) Then
                        If Not String.IsNullOrEmpty(value) Then
                            ' The current collection is kept, so new items are appended to
                            ' whatever the property already holds.
                            Dim strListFromPropItem As Object = mi.GetValue(element, Nothing)
                            ' Only string lists are filled, from space-separated words; other
                            ' collections are written back unchanged.
                            If mi.PropertyType.GetGenericArguments()(0) Is GetType(String) Then 'list of strings 
                                Dim splitted As String() = Split(value.Trim, " ")
                                For Each itm As String In splitted
                                    ' The list is created lazily when the property was Nothing;
                                    ' Add is resolved late-bound because the variable is typed
                                    ' Object.
                                    If strListFromPropItem Is Nothing Then strListFromPropItem = New List(Of String)()
                                    If Not String.IsNullOrEmpty(itm.Trim) Then strListFromPropItem.Add(itm)
                                Next
                            End If
                            If strListFromPropItem IsNot Nothing Then
                                mi.SetValue(element, strListFromPropItem, Nothing)
                            End If
                        End If
                    Else
                        If Not String.IsNullOrEmpty(value) Then
                            mi.SetValue(element, ConvertToPropType(value, mi.PropertyType), Nothing)
                        End If
                    End If
                End If
            End If
        Next
        Return lstNonTech
    End Function

    ''' <summary>
    ''' Converts cell text to the property's type, unwrapping Nullable(Of T) first so that a
    ''' Nullable target converts to its inner type.
    ''' </summary>
    Private Function ConvertToPropType(value As Object, type As Type) As Object
        Dim result As Object = Nothing
        If type IsNot Nothing Then
            Dim t As Type = Global.System.Nullable.GetUnderlyingType(type)
            Dim nullable As Boolean = t IsNot Nothing
            If Not nullable Then
                t = type
            End If
            If value Is Nothing AndAlso Not nullable Then
                Throw New Exception("Cant attrib null on non nullable. ")
            End If
            ' Booleans also accept integer text: "0" gives False and "5" gives True, while "true"
            ' falls through to Convert.ToBoolean.
            If t Is GetType(Boolean) Then
                Dim intvalue As Integer
                If Integer.TryParse(value, intvalue) Then
                    value = Convert.ToBoolean(intvalue)
                Else
                    value = Convert.ToBoolean(value)
                End If
            End If

            ' Invariant culture makes "1.5" parse the same on any machine; DBNull and Nothing map
            ' to Nothing.
            result = If(value Is Nothing OrElse Convert.IsDBNull(value), Nothing, Global.System.Convert.ChangeType(value, t, System.Globalization.CultureInfo.InvariantCulture))
        End If

        Return result
    End Function
End Class

Public Class AliasSetsUtil


    ''' <summary>
    ''' Ok starts at 1, so the other results are 2, 3 and 4.
    ''' </summary>
    Enum Result
        Ok = 1
        NoAliasSet
        NoAlias
        AliasSetNotFound
    End Enum

    ''' <summary>
    ''' Resolves the alias text through variables, then either splits it into one alias per line or,
    ''' in set mode, reads the column named by its first line from the AliasSetTable of the run
    ''' info. lstAlias is replaced with a new list before anything else, so a caller gets an empty
    ''' list on every non-Ok result.
    ''' </summary>
    Shared Function GetAliasSet(context As Interfaces.IRunContext, useAliasSets As Boolean,
                                aliasNamesOrSetName As String, ByRef lstAlias As List(Of String)) As AliasSetsUtil.Result
        lstAlias = New List(Of String)
        aliasNamesOrSetName = context.Variable.Resolve(aliasNamesOrSetName)
        If useAliasSets Then
            Dim setTable As DataTable = CType(context.RunInfo("AliasSetTable"), DataTable)
            If setTable Is Nothing Then Return AliasSetsUtil.Result.NoAliasSet
            If String.IsNullOrEmpty(aliasNamesOrSetName) Then Return AliasSetsUtil.Result.NoAlias
            Dim column As String = Split(aliasNamesOrSetName, vbNewLine).First
            If Not (setTable.Columns.Contains(column)) Then Return AliasSetsUtil.Result.AliasSetNotFound
            For Each row In setTable.Rows
                ' One alias per table row; DBNull becomes an empty string so row positions still
                ' line up with Attribute columns.
                lstAlias.Add(If(IsDBNull(row(column)), String.Empty, row(column)))
            Next
        Else
            lstAlias.AddRange(Split(aliasNamesOrSetName, vbNewLine))
        End If

        ' Only trailing blank entries are removed, so blanks in the middle keep later aliases on
        ' their columns: "a", "", "b", "", "" becomes "a", "", "b". Empty input splits to a single
        ' "" and ends as an empty list with Ok.
        For i = lstAlias.Count - 1 To 0 Step -1
            Dim str As String = lstAlias(i)
            If Not String.IsNullOrEmpty(str.Trim) Then Exit For
            lstAlias.RemoveAt(i)
        Next

        Return AliasSetsUtil.Result.Ok
    End Function
End Class
