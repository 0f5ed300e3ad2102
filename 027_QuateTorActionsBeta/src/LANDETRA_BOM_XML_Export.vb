' Exports one task's bill of materials as an XML file. The task id selects rows from a MetaData
' table and a ParentChild link table in the configured data source. Their generic Attribute01,
' Attribute02, … columns are mapped to alias names by position. Run checks the inputs, resolves
' both alias lists, loads and captions the tables, then walks the link tree from every root GUID,
' meaning a parent never listed as a child. During the walk, FillElementFromDatarow copies values
' onto Bom objects by reflection and returns the property names it saw, which collect in a shared
' list that decides which columns still become extra properties.
Imports QuateTor.Interfaces
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports QuateTor.Actions.Import_Export.LANDETRA_BOM

<ActionAttribute("{06C6C7F0-361E-4E6E-ADF5-F0F96637A8CB}",
                 Name:="LANDETRA_BOM_XML_Export",
                 Title:="LANDETRA_BOM_XML_Export_Title",
                 Description:="LANDETRA_BOM_XML_Export_Description",
                 Category:="LANDETRA_BOM_XML_EXPORT_CATEGORY",
                 Position:=5,
                 AllowSubAction:=False,
                 UseTimeout:=False)>
Public Class LANDETRA_BOM_XML_Export
    Implements IAction


#Region "Constants"

    ''' <summary>
    ''' Default metadata aliases, one per line. Aliases are matched to columns by list position, so
    ''' this order decides which Attribute column feeds each name; PartNumber, third here, is read
    ''' from Attribute03.
    ''' </summary>
    Private Const CMetaDataAliasList As String = "ExternalMainName" & vbCrLf &
                                               "ExternalGroupName" & vbCrLf &
                                               "PartNumber" & vbCrLf &
                                               "ErpNumber" & vbCrLf &
                                               "EplanPropertyDescriptor" & vbCrLf &
                                               "UserPropertyName" & vbCrLf &
                                               "PropertyType" & vbCrLf &
                                               "EplanPropertyValue"

    ''' <summary>
    ''' Default aliases for the ParentChild table, read by position in the same way: Amount from
    ''' Attribute01, Length from Attribute02, DeviceName from Attribute03.
    ''' </summary>
    Private Const CParentChildAliasList As String = "Amount" & vbCrLf &
                                                    "Length" & vbCrLf &
                                                    "DeviceName"
#End Region

#Region "Properties"

    ''' <summary>
    ''' Passed unchanged to AliasSetsUtil.GetAliasSet for both alias texts, so it switches both
    ''' lists at once.
    ''' </summary>
    Private _UseAliasSets As Boolean = False
    ''' <summary>
    ''' Flag, ob Aliaslist oder einzelne Alias verwendet werden sollen
    ''' </summary>
    <CategoryOrder("Global_Category_Input", 1),
    DisplayName("Global_UseAliasSets_DisplayName"),
    Description("Global_UseAliasSets_Description"),
    PropertyOrder(1)>
    Public Property UseAliasSets() As Boolean
        Get
            Return Me._UseAliasSets
        End Get
        Set(ByVal value As Boolean)
            Me._UseAliasSets = value
        End Set
    End Property

    Private _ParentChildAlias As String = CParentChildAliasList
    ''' <summary>
    ''' Alias für Parent Child Daten
    ''' </summary>
    <CategoryOrder("Global_Category_Input", 1),
    DisplayName("Global_ParentChildAlias_DisplayName"),
    Description("Global_MetaDataAlias_Description"),
    PropertyOrder(2),
    Editor(GetType(MultilineStringEditor), GetType(UITypeEditor)),
    Variable(False)>
    Public Property ParentChildAlias() As String
        Get
            Return Me._ParentChildAlias
        End Get
        Set(ByVal value As String)
            Me._ParentChildAlias = value
        End Set
    End Property

    Private _MetaDataAlias As String = CMetaDataAliasList
    ''' <summary>
    ''' Alias für MetaDaten
    ''' </summary>
    <CategoryOrder("Global_Category_Input", 1),
    DisplayName("Global_MetaDataAlias_DisplayName"),
    Description("Global_MetaDataAlias_Description"),
    PropertyOrder(2),
    Editor(GetType(MultilineStringEditor), GetType(UITypeEditor)),
    Variable(False)>
    Public Property MetaDataAlias() As String
        Get
            Return Me._MetaDataAlias
        End Get
        Set(ByVal value As String)
            Me._MetaDataAlias = value
        End Set
    End Property

    ''' <summary>
    ''' Resolved through the run context's variables in Run, then used as the GUID filter for both
    ''' tables; an empty result stops the run.
    ''' </summary>
    Private _DpsTaskId As String = ""
    ''' <summary>
    ''' Task ID.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", 2),
    DisplayName("Global_DPSTaksID_DisplayName"),
    Description("Global_DPSTaksID_Description"),
    PropertyOrder(3),
    Required,
    Variable(False)>
    Public Property DpsTaskId() As String
        Get
            Return Me._DpsTaskId
        End Get
        Set(ByVal value As String)
            Me._DpsTaskId = value
        End Set
    End Property

    ''' <summary>
    ''' Resolved through the run context's variables; the file is written only when both tables
    ''' return rows for the task.
    ''' </summary>
    Private _XmlFilePath As String = ""
    ''' <summary>
    ''' Pfad zur XML Datei.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", 3),
    DisplayName("Global_XmlFilePath_DisplayName"),
    Description("Global_XmlFilePath_Description"),
    PropertyOrder(3),
    Required,
    Variable(False)>
    Public Property XmlFilePath() As String
        Get
            Return Me._XmlFilePath
        End Get
        Set(ByVal value As String)
            Me._XmlFilePath = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the name of a context variable, not the connection itself; Run reads that variable and
    ''' expects a dictionary that SqlUtil.CheckDatasource accepts.
    ''' </summary>
    Private _Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue
    ''' <summary>
    ''' Gibt an, welche Datensatzquelle verwendet werden soll.
    ''' </summary>
    <CategoryOrder("Global_Category_Datasource", 2),
    DisplayName("Global_Datasource_DisplayName"),
    Description("Global_Datasource_Description"),
    DefaultValue("Global_Datasource_DefaultValue"),
    PropertyOrder(1),
    Variable(True),
    Required()>
    Public Property Datasource() As String
        Get
            Return Me._Datasource
        End Get
        Set(ByVal value As String)
            Me._Datasource = value
        End Set
    End Property

#End Region


    ''' <summary>
    ''' Loaded once per Run and then read by GetParentGUID and the recursive walk; their column
    ''' captions are set by SetCaptionToDataTable.
    ''' </summary>
    Private _metadata As DataTable
    Private _parentChild As DataTable

    ''' <summary>
    ''' Handed to AliasSetsUtil.GetAliasSet in Run, then used to turn an alias name into its
    ''' Attribute column by index.
    ''' </summary>
    Private _lstMetaDataAlias As List(Of String) = Nothing
    Private _lstParentChildAlias As List(Of String) = Nothing

    ''' <summary>
    ''' Collects every property name reported by FillElementFromDatarow during the export,
    ''' duplicates included until the part loop removes them. A column caption already in this list
    ''' is not written as an extra property.
    ''' </summary>
    Private _listOfProperyNames As New List(Of String)

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

        If String.IsNullOrEmpty(Datasource) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariableForDatasource)
        End If

        Dim dic As Dictionary(Of String, Object)
        Try
            ' Any failure here, whether a thrown exception, a missing value or a dictionary that
            ' fails the check, surfaces as the same "no datasource in variable" message.
            dic = context.Variable.Get(Datasource)

            If dic Is Nothing OrElse Not SqlUtil.CheckDatasource(dic) Then
                Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Datasource))
            End If
        Catch ex As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Datasource))
        End Try

        Dim resolvedXmlFilePath = context.Variable.Resolve(XmlFilePath)
        Dim resolvedDpsTaskId = context.Variable.Resolve(DpsTaskId)


        If String.IsNullOrEmpty(resolvedDpsTaskId) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariableForDatasource)
        End If

        ' Only the three listed results stop the run; any other result falls through with the
        ' alias list filled.
        Select Case AliasSetsUtil.GetAliasSet(context, UseAliasSets, MetaDataAlias, _lstMetaDataAlias)
            Case AliasSetsUtil.Result.NoAliasSet
                Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)
            Case AliasSetsUtil.Result.NoAlias
                Throw New ApplicationException(My.Resources.Language.Global_Msg_AliasSetNotFound)
            Case AliasSetsUtil.Result.AliasSetNotFound
                ' The message quotes the first line of the alias text.
                Throw New ApplicationException(
                    String.Format(My.Resources.Language.Global_Msg_AliasSetNameNotFound,
                                  Split(MetaDataAlias, vbCrLf).First))
        End Select

        Select Case AliasSetsUtil.GetAliasSet(context, UseAliasSets, ParentChildAlias, _lstParentChildAlias)
            Case AliasSetsUtil.Result.NoAliasSet
                Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)
            Case AliasSetsUtil.Result.NoAlias
                Throw New ApplicationException(My.Resources.Language.Global_Msg_AliasSetNotFound)
            Case AliasSetsUtil.Result.AliasSetNotFound
                Throw New ApplicationException(
                    String.Format(My.Resources.Language.Global_Msg_AliasSetNameNotFound,
                                  Split(ParentChildAlias, vbCrLf).First))
        End Select

        Dim sql = New SqlUtil(dic)
        ' Single quotes are doubled so a quote in the id stays inside the quoted SQL literal;
        ' "a'b" becomes a'' b without the space, i.e. "a''b".
        Dim safeTaskId = resolvedDpsTaskId.Replace("'", "''")
        _metadata = sql.Read("SELECT * FROM MetaData WHERE GUID='" & safeTaskId & "'", False)
        _parentChild = sql.Read("SELECT * FROM ParentChild WHERE GUID='" & safeTaskId & "'", False)

        ' If either table is empty the run ends quietly and no XML file is created. Or evaluates
        ' both counts, which is harmless here.
        If _metadata.Rows.Count = 0 Or _parentChild.Rows.Count = 0 Then Return

        ' Captions must be set before the walk, because the extra-property loop selects columns by
        ' caption.
        SetCaptionToDataTable(_metadata, _lstMetaDataAlias)
        SetCaptionToDataTable(_parentChild, _lstParentChildAlias)

        Dim bom As New Bom
        ' With links A→B and B→C the roots are just A.
        Dim listOfParentGUID = GetParentGUID()
        For Each parentGuid As String In listOfParentGUID
            ' Only the first matching metadata row of the root is used. Every root fills the same
            ' ExternalMainName element, so a later root's non-empty values overwrite an earlier
            ' one's.
            Dim dr = _metadata.Select($"DPSGUID = '{parentGuid}'")
            ' A non-zero Length converts to True, so this means "at least one row".
            If dr.Length Then
                'Befülle Elternteil Main Name
                _listOfProperyNames.AddRange(FillElementFromDatarow(bom.ExternalMainName, dr(0), _lstMetaDataAlias, "ExternalMainName"))
            End If
            ' Starts at depth 0, where the root's direct children become ExternalGroupName
            ' entries.
            ProcessParentAndChildren(parentGuid, bom, 0)
        Next

        bom.SaveToFile(resolvedXmlFilePath)

    End Sub

    ''' <summary>
    ''' Recursive walk over ParentChild links below parentGuid. Level decides what is built: 0
    ''' builds a group per link, 1 builds a part per child, and deeper levels only recurse without
    ''' writing anything. Every write targets the last group in the list, so the order of groups
    ''' follows the order of links.
    ''' </summary>
    Private Sub ProcessParentAndChildren(parentGuid As String, bom As Bom, Level As Integer)
        For Each parentRow In _parentChild.Select($"DPSGUIDParent = '{parentGuid}'")
            Select Case Level
                Case 0
                    ' The group is added per link before the child's metadata is looked up, so a
                    ' link whose child has no MetaData row still leaves an empty group.
                    bom.ExternalMainName.ExternalGroupName.Add(New BomExternalMainNameExternalGroupName)
            End Select

            ' The child GUID of this link becomes the parent GUID for the next level of recursion.
            Dim CurrentChildGuid As String = parentRow("DPSGUIDChild")

            For Each childRow As DataRow In _metadata.Select($"DPSGUID = '{CurrentChildGuid}'")
                Select Case Level
                    Case 0
                        'Befülle Level 1 (ExternalMainName => ExternalGroupName)
                        _listOfProperyNames.AddRange(FillElementFromDatarow(bom.ExternalMainName.ExternalGroupName.Item(bom.ExternalMainName.ExternalGroupName.Count - 1),
                                                                            parentRow, _lstParentChildAlias, "ExternalGroupName"))
                        ' Fills the same group from the child's metadata row; non-empty values
                        ' here override what the link row set, because the same property names are
                        ' written again.
                        _listOfProperyNames.AddRange(FillElementFromDatarow(bom.ExternalMainName.ExternalGroupName.Item(bom.ExternalMainName.ExternalGroupName.Count - 1),
                                                                            childRow, _lstMetaDataAlias, "ExternalGroupName"))

                        ' The nested Group object takes its values from the link row only, for
                        ' example Amount or DeviceName when it has such properties.
                        _listOfProperyNames.AddRange(FillElementFromDatarow(bom.ExternalMainName.ExternalGroupName.Item(bom.ExternalMainName.ExternalGroupName.Count - 1).Group,
                                                                            parentRow, _lstParentChildAlias))
                    Case 1

                        'Befülle Part erstes child (ExternalMainName => ExternalGroupName => Part)

                        Dim newPart = New BomExternalMainNameExternalGroupNamePart
                        ' The part takes quantities and similar values from the link row and
                        ' descriptive values from the child's metadata row, in that order, so
                        ' metadata wins on shared names.
                        _listOfProperyNames.AddRange(FillElementFromDatarow(newPart, parentRow, _lstParentChildAlias))
                        _listOfProperyNames.AddRange(FillElementFromDatarow(newPart, childRow, _lstMetaDataAlias))

                        ' Scans every captioned metadata column. Columns that have no alias keep
                        ' an empty caption and are skipped.
                        For Each col As DataColumn In _metadata.Columns
                            If col.Caption = String.Empty Then Continue For

                            If _lstMetaDataAlias.Contains(col.Caption, StringComparer.OrdinalIgnoreCase) Or
                                    _lstParentChildAlias.Contains(col.Caption, StringComparer.OrdinalIgnoreCase) Then
                                'Alle Felder die nicht im Metadatenalias oder im Parent-Childalias bereits abgehandelt wurden werden in andere Eigenschaften geschrieben

                                _listOfProperyNames = _listOfProperyNames.Distinct.ToList

                                Dim otherProperty = New BomExternalMainNameExternalGroupNamePartProperty
                                ' Filling the new Property element mainly records its own property
                                ' names, such as UserPropertyName, so those captions are not
                                ' emitted as extra properties.
                                _listOfProperyNames.AddRange(FillElementFromDatarow(otherProperty, childRow, _lstMetaDataAlias))


                                ' A captioned column becomes an extra property only if no Bom
                                ' property filled so far has the same name (case-insensitive).
                                ' Because the list persists, the first part that records a name
                                ' suppresses it for every later part.
                                If Not _listOfProperyNames.Contains(col.Caption, StringComparer.OrdinalIgnoreCase) Then
                                    _listOfProperyNames.AddRange(FillElementFromDatarow(otherProperty, childRow, _lstMetaDataAlias))

                                    ' Set after the fill so that the caption and raw cell text
                                    ' replace anything the fill wrote to these two properties.
                                    otherProperty.UserPropertyName = col.Caption
                                    otherProperty.EplanPropertyValue = childRow(col).ToString
                                    newPart.OtherProperties.Add(otherProperty)
                                End If


                            End If
                        Next
                        ' The part goes to the group created most recently at depth 0, which is
                        ' the group of this part's parent link.
                        bom.ExternalMainName.ExternalGroupName(bom.ExternalMainName.ExternalGroupName.Count - 1).Part.Add(newPart)


                        ' Exit Select ends only the Select block; the recursion below still runs
                        ' for this child.
                        Exit Select
                End Select

                ' Runs for every child row at every depth, so the entire subtree is visited even
                ' though only depths 0 and 1 produce output.
                ProcessParentAndChildren(CurrentChildGuid, bom, Level + 1)

            Next

        Next


    End Sub


    Private Function GetParentGUID() As List(Of String)
        Dim ParentList = New List(Of String)

        For Each RowParent As DataRow In _parentChild.Rows
            ' A parent that never appears as a child in any row counts as a root. The rows are
            ' rescanned once per link, so the cost grows with the square of the link count.
            Dim dr = _parentChild.Select($"DPSGUIDCHILD = '{RowParent("DPSGUIDParent")}'")

            ' A parent with several links is added more than once here; Distinct below leaves one
            ' entry per parent, in first-seen order.
            If dr.Length = 0 Then ParentList.Add(RowParent("DPSGUIDParent"))
        Next
        Return ParentList.Distinct.ToList
    End Function


    ''' <summary>
    ''' Puts the alias names, in order, as captions on Attribute01 and the columns after it; the
    ''' extra-property loop relies on these captions. If the second column is neither DPSGUID
    ''' nor DPSGUIDParent, captions start at column 0. An alias list longer than the remaining
    ''' columns throws.
    ''' </summary>
    Private Sub SetCaptionToDataTable(dt As DataTable, aliasSet As List(Of String))

        ' Stays 0 unless the second column matches one of the two names below, which matches what
        ' the summary says.
        Dim startIndex As Integer

        'Welches Feld ist das 2te Spalte?
        If String.Compare(dt.Columns(1).ColumnName, "DPSGUID", True) = 0 Then
            ' IndexOf gives -1 if no Attribute01 column exists, and then the first caption write
            ' goes to index -1 and throws.
            startIndex = dt.Columns.IndexOf("Attribute01")
        ElseIf String.Compare(dt.Columns(1).ColumnName, "DPSGUIDParent", True) = 0 Then
            startIndex = dt.Columns.IndexOf("Attribute01")
        End If

        ' Example: three aliases with Attribute01 at index 4 caption columns 4, 5 and 6, matching
        ' the Attribute01–03 names that FillElementFromDatarow reads.
        For I As Integer = 0 To aliasSet.Count - 1
            dt.Columns(I + startIndex).Caption = aliasSet(I)
        Next
    End Sub

    ''' <summary>
    ''' Without a replacement name, a property called Value is matched against an empty alias name
    ''' and is normally left unset.
    ''' </summary>
    Private Function FillElementFromDatarow(Of T)(element As T, row As DataRow, lstAlias As List(Of String)) As List(Of String)
        Return FillElementFromDatarow(Of T)(element, row, lstAlias, String.Empty)
    End Function

    ''' <summary>
    ''' Copies aliased values from the row onto the element's public properties, using the element's
    ''' runtime type. It returns every property name it saw, written or not, so the caller can tell
    ''' which names the Bom types already cover.
    ''' </summary>
    Private Function FillElementFromDatarow(Of T)(element As T, row As DataRow, lstAlias As List(Of String), replaceNameForValue As String) As List(Of String)
        Dim PropertyNames As New List(Of String)
        Dim allProps = element.GetType().GetProperties()

        For Each prop In allProps
            Dim propName = prop.Name

            'Wenn die Eigenschaft "Value" heißt, wird sie statt Value in der Funktion im übergebenen Parameter replaceNameForValue sein, dies wird benötigt, um geschachtelte Werte zu füllen
            If String.Compare(propName, "value", True) = 0 Then propName = replaceNameForValue

            'Welche Eigenschaften des Elements sind vorhanden, werden in eine Liste an die aufrufende Funktion retour gegeben. In der Aufrufenden Funktion kann dann geprüft werden, ob ein Feld original unverarbeitet bleibt.
            PropertyNames.Add(propName)

            ' The property must be writable and named in the alias list, ignoring case; everything
            ' else is only recorded in the returned names.
            If prop.CanWrite AndAlso lstAlias.Contains(propName, StringComparer.OrdinalIgnoreCase) Then

                Dim index = lstAlias.FindIndex(Function(x) x.Equals(propName, StringComparison.OrdinalIgnoreCase))
                ' The alias position selects the column, so alias index 3 reads "Attribute04". A
                ' DBNull cell becomes an empty string and is skipped below.
                Dim value = row($"Attribute{index + 1:00}").ToString

                If Not String.IsNullOrEmpty(value) Then
                    If prop.PropertyType.IsEnum Then

                        ' Enum text is parsed case-insensitively. Text that is not a member name
                        ' throws and aborts the run.
                        prop.SetValue(element, [Enum].Parse(prop.PropertyType.UnderlyingSystemType, value, True))

                    ElseIf prop.PropertyType.GetInterfaces.Contains(GetType(System.Collections.ICollection)) Then

                        If Not String.IsNullOrEmpty(value) Then
                            Dim obj = prop.GetValue(element)
                            ' The collection type must be generic, because its first type argument
                            ' is read; only string collections receive values.
                            If prop.PropertyType.GetGenericArguments(0) Is GetType(String) Then

                                ' "A  B" splits on single spaces into "A", "", "B"; the empty
                                ' piece is dropped, so A and B are appended.
                                Dim arrayValuesInAttribute = Split(value.Trim, " ")

                                For Each singlevalue In arrayValuesInAttribute
                                    If obj Is Nothing Then obj = New List(Of String)
                                    ' Items are appended to the collection the property already
                                    ' holds. A List is created only when the property is still
                                    ' Nothing.
                                    If Not String.IsNullOrEmpty(singlevalue.Trim) Then obj.Add(singlevalue)
                                Next
                            End If
                            If obj IsNot Nothing Then
                                prop.SetValue(element, obj)
                            End If
                        End If
                    Else
                        ' Every other type goes through ConvertToPropType with invariant culture,
                        ' so "2.5" becomes 2.5 for a Double on any machine.
                        If Not String.IsNullOrEmpty(value) Then prop.SetValue(element, ConvertToPropType(value, prop.PropertyType))
                    End If
                End If

            End If

        Next
        Return PropertyNames
    End Function

    ''' <summary>
    ''' Returns Nothing when the type is Nothing. Nullable types are converted to their underlying
    ''' type, so "5" for an Integer? becomes 5.
    ''' </summary>
    Private Function ConvertToPropType(value As Object, type As Type) As Object
        Dim returnValue As Object = Nothing

        If type IsNot Nothing Then
            Dim underlyingType As Type = Nullable.GetUnderlyingType(type)
            Dim isNullableType As Boolean = underlyingType IsNot Nothing

            If Not isNullableType Then
                underlyingType = type
            End If

            If value Is Nothing AndAlso Not isNullableType Then
                Throw New Exception("Cant attrib null on non nullable. ")
            Else
                ' Both Nothing and DBNull give Nothing; any other value is converted with
                ' invariant culture, and text that does not parse throws.
                returnValue = If(value Is Nothing OrElse Convert.IsDBNull(value), Nothing, Convert.ChangeType(value, underlyingType, System.Globalization.CultureInfo.InvariantCulture))
            End If
        End If
        Return returnValue

    End Function


    ''' <summary>
    ''' Goes in the opposite direction from Run: it turns an XML file into MetaData rows for the
    ''' given task and inserts them, placing each attribute in the Attribute column of its alias
    ''' position.
    ''' </summary>
    Private Sub BuildTestDataFromXml(xmlfile As String, taskGuid As String, sqlHelper As SqlUtil, lstMetaDataAlias As List(Of String), fieldMaterialType As String)

        With sqlHelper
            Dim dtMetaData As DataTable
            ' The WHERE 1=0 filter returns no rows and only the MetaData columns, giving a blank
            ' table with the right schema.
            dtMetaData = .Read("SELECT * FROM MetaData WHERE 1=0", False)


            'Die XML Datei öffnen
            Dim xmlDoc As New System.Xml.XmlDocument
            ' A Nothing resolver stops the loader from fetching external DTDs or entities
            ' referenced by the file.
            xmlDoc.XmlResolver = Nothing
            ' The loops below expect at least two top-level nodes, whose second has an article
            ' list and a material list as its first two children; other layouts throw an index
            ' error.
            xmlDoc.Load(xmlfile)

            'Artikel
            For Each xmlElement As Xml.XmlElement In xmlDoc.ChildNodes(1).ChildNodes(0).ChildNodes

                Dim dtRow = dtMetaData.NewRow

                dtRow("GUID") = taskGuid
                dtRow("DPSGUID") = Guid.NewGuid.ToString

                'Attribute 1-8
                For Each attrib As Xml.XmlAttribute In xmlElement.Attributes

                    Try
                        ' An attribute name missing from the alias list gives index -1 and the
                        ' column name "Attribute00".
                        dtRow($"Attribute{lstMetaDataAlias.IndexOf(attrib.Name) + 1:00}") = attrib.Value
                    Catch
                        ' A failed assignment drops that attribute, and Stop breaks into an
                        ' attached debugger.
                        Stop
                    End Try

                Next

                dtMetaData.Rows.Add(dtRow)
            Next

            'Materialien
            For Each xmlElement As Xml.XmlElement In xmlDoc.ChildNodes(1).ChildNodes(1).ChildNodes

                Dim dtRow = dtMetaData.NewRow

                dtRow("GUID") = taskGuid
                dtRow("DPSGUID") = Guid.NewGuid.ToString

                'Attribute 1-8
                For Each attrib As Xml.XmlAttribute In xmlElement.Attributes
                    Try
                        dtRow($"Attribute{lstMetaDataAlias.IndexOf(attrib.Name) + 1:00}") = attrib.Value
                    Catch
                        Stop
                    End Try
                Next

                ' Every material row is marked "EdgeBand" in the column named by
                ' fieldMaterialType, which must exist in MetaData.
                dtRow(fieldMaterialType) = "EdgeBand"

                dtMetaData.Rows.Add(dtRow)
            Next

            ' All article and material rows are inserted in one call, after both loops have
            ' finished.
            .Insert(dtMetaData)
        End With


    End Sub


End Class
