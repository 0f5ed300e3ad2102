' Builds an XML file of material data for one task from database rows and passes it to an external
' importer program, which loads it into the CAD application's material library. Run checks the
' datasource variable, the task id and both alias sets. It then reads the task's MetaData and
' ParentChild rows and turns each MetaData row into a material, edge band, shape or end shape
' according to its material type column, with linked child rows becoming layers or width-dependent
' entries. In Update mode the importer first writes the existing library into the same temp file,
' which is loaded and merged. In Overwrite mode the document starts empty. FillElementFromDatarow
' copies columns into properties by reflection through an alias set, while PropertiesOfClass lists
' the names already covered by the XML classes so they are not repeated as free-form properties.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Text
Imports QuateTor.Interfaces
Imports System.IO
Imports QuateTor.Interfaces.ActionAttribute
Imports QuateTor.Interfaces.CategoryOrderAttribute
Imports QuateTor.Interfaces.PropertyOrderAttribute
Imports QuateTor.Interfaces.FileAttribute
Imports QuateTor.Interfaces.VariableAttribute
Imports QuateTor.Interfaces.RequiredAttribute

''' <summary>
''' Registers the class with the host as an action. Title, description and category are resource
''' keys, and sub-actions and timeouts are switched off.
''' </summary>
<ActionAttribute("{6407C73D-C521-468A-BF18-402540DD537F}", Name := "MaterialExport",
             Title := "MaterialExport_Title", Description := "MaterialExport_Description",
             Category := "Global_Category_Swood", Position := 5, AllowSubAction := False, UseTimeout := False)>
Public Class MaterialExport
    Implements IAction

    ''' <summary>
    ''' Overwrite starts from an empty document. Update merges into the library as the importer
    ''' reports it, matching materials and edge bands by name and shapes by ID. The Description
    ''' values are resource keys.
    ''' </summary>
    Public Enum TransferMode_e

        <Description("SWOOD_MaterialExport_TransferMode_Enum_Overwrite")>
        Overwrite = 0

        <Description("SWOOD_MaterialExport_TransferMode_Enum_Update")>
        Update = 1

    End Enum

    ''' <summary>
    ''' Looked up first in the directory of the CAD add-in DLL and then in a fixed subfolder beside
    ''' this assembly.
    ''' </summary>
    Const CImportHelperName As String = "DPS.Swood.MaterialImporter.exe"

    ''' <summary>
    ''' Default alias text, one alias per line. An alias named like a writable property of the XML
    ''' classes is filled through reflection. Any other alias whose mapped column exists in MetaData
    ''' becomes a free-form Property entry. "Name" and "MaterialType" must resolve, or Run throws
    ''' before any database access.
    ''' </summary>
    Const CMetaDataAliasList = "ID" & vbCrLf & "Name" & vbCrLf & "Alias" & vbCrLf & "Matchcode" & vbCrLf & _
"Description" & vbCrLf & "MaterialType" & vbCrLf & "Path" & vbCrLf & "Thickness" & vbCrLf & _
"LaminateImpactOnPanelThickness" & vbCrLf & "FiberMaterial" & vbCrLf & "Cost" & vbCrLf & _
"MaterialCostingType" & vbCrLf & "MachiningCostFactor" & vbCrLf & "Density" & vbCrLf & _
"AllowThicknessCalibration" & vbCrLf & "MinThicknessCalibration" & vbCrLf & "Color" & vbCrLf & _
"Transparency" & vbCrLf & "Texture" & vbCrLf & "SWTextureHeight" & vbCrLf & "TextureDirection" & vbCrLf & _
"TopColor" & vbCrLf & "TopTexture" & vbCrLf & "TopTextureHeight" & vbCrLf & "TopTextureImageDirection" & vbCrLf & _
"TopTextureAngle" & vbCrLf & "BottomColor" & vbCrLf & "BottomTexture" & vbCrLf & _
"BottomTextureHeight" & vbCrLf & "BottomTextureImageDirection" & vbCrLf & "BottomTextureAngle" & vbCrLf & _
"SawStock" & vbCrLf & "Einsatz für den Sägeschnitt" & vbCrLf & "SawReference" & vbCrLf & _
"Sägeschnitt" & vbCrLf & "SawFiber" & vbCrLf & "FiberAngleCorrection" & vbCrLf & "FiberSpeedFactor" & vbCrLf & _
"StockOffset" & vbCrLf & "EdgeBandList" & vbCrLf & "Reference" & vbCrLf & "CreationCorps" & vbCrLf & "WidthMin" & vbCrLf & _
"WidthMax" & vbCrLf & "ForceStockExclusion" & vbCrLf & "ImagePath" & vbCrLf & "TextureHeight" & vbCrLf & _
"ShapeID" & vbCrLf & "EndShapeID" & vbCrLf & "UseMitreCut" & vbCrLf & "Skizzenprofil" & vbCrLf & _
"Hersteller" & vbCrLf & "H-Artikelnummer" & vbCrLf & "H-Dekor" & vbCrLf & "H-DekorStruktur" & vbCrLf & _
"Lieferant" & vbCrLf & "L-Artikelnummer" & vbCrLf & "Artikelgruppe" & vbCrLf & "Materialkategorie" & vbCrLf & _
"Materialfluss" & vbCrLf & "AufmaßLänge" & vbCrLf & "AufmaßBreite" & vbCrLf & "AufmaßDicke"

    ''' <summary>
    ''' Default aliases for ParentChild rows. They map columns onto Layer or WidthConditionnedData
    ''' properties by name, and when alias sets are used the Sort alias must be one of them.
    ''' </summary>
    Const CParentChildAliasList = "HauptArtikel" & vbCrLf & "Reihenfolge" & vbCrLf & "MaterialName" & vbCrLf & "GrainDirectionFromMain" & vbCrLf & _
                        "StockOffset" & vbCrLf & "LayerType" & vbCrLf & "FrameWidth" & vbCrLf & "FrameMinLength" & vbCrLf & _
                        "StrictRangeMin" & vbCrLf & "WidthRangeMin" & vbCrLf & "WidthRangeMax" & vbCrLf & "StrictRangeMax" & vbCrLf & "Reference"

    ''' <summary>
    ''' Assigned at the start of Run. GetImportHelperPath and ExecuteImportHelper log through it, so
    ''' they work only after Run has set it.
    ''' </summary>
    Private _context As IRunContext
    Private _options As IRunOptions

    ''' <summary>
    ''' Resolved through the context's variables; the result is the GUID that both the MetaData and
    ''' ParentChild queries filter on.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryPosition.Start)>
    <DisplayName("Global_DpsTaksId_DisplayName")>
    <Description("Global_DpsTaksId_Export_Description")>
    <PropertyOrder(1)>
    <Required>
    <Variable(False)>
    Public Property DpsTaskId As String = ""

    ''' <summary>
    ''' Passed to AliasSetsUtil.GetAliasSet for both alias texts. The Sort alias also takes effect
    ''' only when this is True.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryPosition.Start)>
    <DisplayName("Global_UseAliasSets_DisplayName")>
    <Description("Global_UseAliasSets_Description")>
    <PropertyOrder(2)>
    Public Property UseAliasSets As Boolean = False

    ''' <summary>
    ''' Turned into the MetaData alias set by AliasSetsUtil.GetAliasSet. When that fails, the error
    ''' message quotes the first line of this text.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryPosition.Start)>
    <DisplayName("Global_MetaDataAlias_DisplayName")>
    <Description("MaterialExport_MetaDataAlias_Description")>
    <PropertyOrder(3)>
    <Editor(GetType(MultilineStringEditor), GetType(UITypeEditor))>
    <Variable(False)>
    Public Property MetaDataAlias As String = CMetaDataAliasList

    ''' <summary>
    ''' Turned into the alias set for ParentChild columns. If it yields no names, no layers or
    ''' width-dependent entries are written.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryPosition.Start)>
    <DisplayName("Global_ParentChildAlias_DisplayName")>
    <Description("MaterialExport_ParentChildAlias_Description")>
    <PropertyOrder(4)>
    <Editor(GetType(MultilineStringEditor), GetType(UITypeEditor))>
    <Variable(False)>
    Public Property ParentChildAlias As String = CParentChildAliasList

    ''' <summary>
    ''' Holds an alias, resolved through variables, that names the ParentChild column used to order
    ''' child rows. It is ignored when UseAliasSets is False.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryPosition.Start)>
    <DisplayName("MaterialExport_Sort_DisplayName")>
    <Description("MaterialExport_Sort_Description")>
    <PropertyOrder(5)>
    <Variable(False)>
    Public Property Sort As String = ""

    ''' <summary>
    ''' Decides whether Run starts from an empty document or from the library read back by the
    ''' importer.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryPosition.Start)>
    <DisplayName("MaterialExport_TransferMode_DisplayName")>
    <Description("MaterialExport_TransferMode_Description")>
    <DefaultValue(TransferMode_e.Overwrite)>
    <PropertyOrder(6)>
    Public Property TransferMode As TransferMode_e = TransferMode_e.Overwrite

    ''' <summary>
    ''' Name of a variable that must hold a dictionary of connection values accepted by
    ''' SqlUtil.CheckDatasource.
    ''' </summary>
    <CategoryOrder("Global_Category_Datasource", CategoryPosition.After)>
    <DisplayName("Global_Datasource_DisplayName")>
    <Description("Global_Datasource_Description")>
    <DefaultValue("Global_Datasource_DefaultValue")>
    <PropertyOrder(1)>
    <Variable(True)>
    <Required>
    Public Property Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue

    ''' <summary>
    ''' Optional target for a copy of the generated XML. Variables are resolved and the path is
    ''' completed by the context, and a failed copy is only logged.
    ''' </summary>
    <CategoryOrder("Global_Category_ExtendedOptions", CategoryPosition.Last)>
    <DisplayName("MaterialExport_SaveXml_DisplayName")>
    <Description("MaterialExport_SaveXml_Description")>
    <File(FileDialog.Save, "XML", "XML Datei (*.xml)|*.xml")>
    <PropertyOrder(1)>
    Public Property SaveXml As String = String.Empty

    ''' <summary>
    ''' Führt die Aktion aus
    ''' </summary>
    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run

        'Voraussetzungen
        _context = context
        _options = options

        ' Filled only from the variable named by Datasource, and used below to open the database
        ' connection.
        Dim datasourceValues As Dictionary(Of String, Object) = Nothing

        ' Checked before the lookup so that an unset property gets its own message rather than the
        ' "no datasource in variable" message.
        If String.IsNullOrEmpty(Me.Datasource) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariableForDatasource)
        End If

        ' Any failure here, including a failed cast or the explicit throw, ends in the same
        ' message naming the variable.
        Try
            datasourceValues = CType(_context.Variable.Get(Me.Datasource), Dictionary(Of String, Object))
            If datasourceValues Is Nothing OrElse Not SqlUtil.CheckDatasource(datasourceValues) Then
                Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Me.Datasource))
            End If
        Catch ex As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Me.Datasource))
        End Try

        'Mandant aus Variable auslesen
        Dim DpsTaksIdString = _context.Variable.Resolve(Me.DpsTaskId)

        ' An empty resolved task id is rejected with the same message as a missing datasource
        ' variable.
        If String.IsNullOrEmpty(DpsTaksIdString) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariableForDatasource)
        End If

        Dim lstfielsmapping As AliasSetsUtil.AliasSet = Nothing
        ' GetAliasSet fills lstfielsmapping. Only the three failure results handled below stop the
        ' run; any other result is taken as success.
        Dim result As AliasSetsUtil.Result = AliasSetsUtil.GetAliasSet(_context, Me.UseAliasSets, Me.MetaDataAlias, lstfielsmapping)
        Select Case result
            Case AliasSetsUtil.Result.NoAliasSet
                Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)
            Case AliasSetsUtil.Result.NoAlias
                Throw New ApplicationException(My.Resources.Language.Global_Msg_AliasSetNotFoundForMetaData)
            Case AliasSetsUtil.Result.AliasSetNotFound
                ' The message quotes the first line of the alias text; with the default list this
                ' is "ID".
                Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_AliasSetNameNotFoundForMetaData, Split(Me.MetaDataAlias, vbCrLf).First))
        End Select

        Dim lstParentChildMapping As AliasSetsUtil.AliasSet = Nothing
        ' The same checks for the parent-child alias text, with its own messages.
        result = AliasSetsUtil.GetAliasSet(_context, Me.UseAliasSets, Me.ParentChildAlias, lstParentChildMapping)
        Select Case result
            Case AliasSetsUtil.Result.NoAliasSet
                Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)
            Case AliasSetsUtil.Result.NoAlias
                Throw New ApplicationException(My.Resources.Language.Global_Msg_AliasSetNotFoundForParentChild)
            Case AliasSetsUtil.Result.AliasSetNotFound
                Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_AliasSetNameNotFoundForParentChild, Split(Me.ParentChildAlias, vbCrLf).First))
        End Select


        Dim fieldMaterialType As String
        ' The column behind "MaterialType" decides which branch each MetaData row takes further
        ' down.
        If lstfielsmapping.Contains("MaterialType") Then
            fieldMaterialType = lstfielsmapping.Attribute("MaterialType")
        Else
            Throw New ApplicationException(String.Format(My.Resources.Language.MaterialExport_Msg_MissingAlias, "MaterialType"))
        End If

        Dim SortAlias = _context.Variable.Resolve(Me.Sort)
        Dim SortColumn = String.Empty
        ' Without alias sets, SortColumn stays empty and the child DataView below applies no sort.
        If Not String.IsNullOrEmpty(SortAlias) AndAlso Me.UseAliasSets Then
            If Not lstParentChildMapping.Contains(SortAlias) Then
                Throw New ApplicationException(String.Format(My.Resources.Language.MaterialExport_Msg_AliasNotExists, SortAlias, Me.ParentChildAlias))
            End If
            SortColumn = lstParentChildMapping.Attribute(SortAlias)
        End If

        ' The column behind "Name" identifies materials and edge bands by name when merging in
        ' Update mode.
        Dim fieldMetaName As String
        If lstfielsmapping.Contains("Name") Then
            fieldMetaName = lstfielsmapping.Attribute("Name")
        Else
            Throw New ApplicationException(String.Format(My.Resources.Language.MaterialExport_Msg_MissingAlias, "Name"))
        End If

        'Verbindung zur Datenbank herstellen
        Dim sqlHelper = New SqlUtil(datasourceValues)

        'Ermitteln des Namens des Bauteils (ID aus den Variablen)
        Dim dTable = sqlHelper.Read(String.Format("SELECT * FROM MetaData WHERE GUID='{0}'", DpsTaksIdString.Replace("'", "''")), False)

        ' No MetaData row for the task: the action ends quietly, with no file written and no
        ' importer run.
        If dTable.Rows.Count = 0 Then
            Return
        End If

        'Daten mit den Parent- Childdaten aus der Datenbank holen
        Dim dTableChild = sqlHelper.Read(String.Format("SELECT * FROM ParentChild WHERE GUID='{0}'", DpsTaksIdString.Replace("'", "''")), False)

        ' Copies the sort values into an integer column so the DataView sorts them as numbers. Val
        ' reads the leading number, so "10" becomes 10 and sorts after 9, whereas a text sort
        ' would put "10" before "9". Text that does not start with a number becomes 0.
        If Not String.IsNullOrEmpty(SortColumn) Then
            dTableChild.Columns.Add("DPSSortColumn", GetType(Integer))
            For Each row As DataRow In dTableChild.Rows
                row("DPSSortColumn") = Val(row(SortColumn).ToString)
            Next
            ' From here on the child views sort on the added integer column instead of the
            ' original one.
            SortColumn = "DPSSortColumn"
        End If

        'XMLDatei schreiben (temporär)
        'diese Datei wird später von einem Helper ins SWOOD geladen

        Dim lstPropertiesOfMaterials = PropertiesOfClass(GetType(MaterialExportXml.MaterialsXML), True)

        ' Keeps only aliases that are not named like any property of the XML classes (compared
        ' case-insensitively) and whose mapped column exists in MetaData. For example, an alias
        ' mapped to a column missing from MetaData is dropped, and the rest are written as
        ' name/value Property entries.
        Dim materialFields As List(Of String) = lstfielsmapping.Names
        materialFields.RemoveAll(Function(s) lstPropertiesOfMaterials.Contains(s, StringComparer.OrdinalIgnoreCase) OrElse Not dTable.Columns.Contains(lstfielsmapping.Attribute(s)))
        ' MaterialType only steers the branch choice and is never written as a free-form property.
        materialFields.Remove("MaterialType")

        ' A new GUID gives a unique temp name. The same file is first filled by the importer in
        ' Update mode and then overwritten with the final export.
        Dim fileName = System.IO.Path.Combine(System.IO.Path.GetTempPath, System.Guid.NewGuid.ToString + ".xml")
        ' Resolved before the Try block, so a missing add-in stops the action before any temp file
        ' exists.
        Dim ImportHelperPath = GetImportHelperPath()
        ' From here on the Finally block deletes the temp file on every exit. File.Delete does not
        ' throw when the file has already been removed.
        Try

        Dim OutputXml As MaterialExportXml.MaterialsXML = Nothing

        Select Case Me.TransferMode
            Case TransferMode_e.Overwrite
                OutputXml = New MaterialExportXml.MaterialsXML With {.Version = 1}
            Case TransferMode_e.Update
                'Materialliste aus SWOOD lesen und mit der XML zusammenführen
                ExecuteImportHelper(fileName, ImportHelperPath, False)
                OutputXml = MaterialExportXml.MaterialsXML.Load(fileName)
        End Select

        _context.Log(IRunContext.LogLevel.Debug, String.Format("Row count: {0}", dTable.Rows.Count.ToString))

        ' Each MetaData row of the task becomes at most one element, and its type decides which
        ' list it goes to.
        For Each row As DataRow In dTable.Rows

            _context.Log(IRunContext.LogLevel.Debug, String.Format("Row DPSGUID: {0}", row("DPSGUID").ToString))
            Dim materialName As String = CStr(row(fieldMetaName))
            _context.Log(IRunContext.LogLevel.Info, String.Format("Name: {0}", materialName))

            ' Both sides are lowercased, so the type match ignores case. Rows with any other type
            ' are skipped without a message.
            Select Case row(fieldMaterialType).ToString.ToLower

                ' All three panel types go into the same Materials list.
                Case "MainPanel".ToLower, "Laminate".ToLower, "Compound".ToLower

                    If OutputXml.Materials Is Nothing Then
                        OutputXml.Materials = New List(Of MaterialExportXml.Material)
                    End If
                    Dim matElement As MaterialExportXml.Material = Nothing
                    Select Case Me.TransferMode
                        Case TransferMode_e.Overwrite
                            matElement = New MaterialExportXml.Material
                            OutputXml.Materials.Add(matElement)
                        Case TransferMode_e.Update
                            ' Update matches by exact, case-sensitive name. The first match is
                            ' changed in place; otherwise a new material is appended.
                            matElement = (From fl As MaterialExportXml.Material In OutputXml.Materials Where fl.Name = materialName).FirstOrDefault
                            If matElement Is Nothing Then
                                matElement = New MaterialExportXml.Material
                                OutputXml.Materials.Add(matElement)
                            End If
                    End Select

                    ' Columns with empty values are skipped, so in Update mode the values read
                    ' from the library stay in place for them.
                    FillElementFromDatarow(matElement, row, lstfielsmapping)

                    ' Each free-form alias is written as a name/value Property on the element.
                    For Each fieldname In materialFields

                        If matElement.Properties Is Nothing Then
                            matElement.Properties = New List(Of MaterialExportXml.[Property])
                        End If

                        Dim xmlproperty As New MaterialExportXml.[Property] With {.Name = fieldname, .Value = row(lstfielsmapping.Attribute(fieldname)).ToString}
                        ' A property with the same name is replaced at its old position, so the
                        ' order is kept. Unlike the reflection fill above, this also writes empty
                        ' values over library values.
                        Dim existingProperty = (From p As MaterialExportXml.[Property] In matElement.Properties Where p.Name = fieldname).FirstOrDefault
                        If existingProperty Is Nothing Then
                            matElement.Properties.Add(xmlproperty)
                        Else
                            matElement.Properties(matElement.Properties.IndexOf(existingProperty)) = xmlproperty
                        End If

                    Next

                    'Layer transferieren
                    matElement.Layers = Nothing
                    ' Layers were cleared just above, so they are rebuilt from the child rows each
                    ' time, including in Update mode.
                    If lstParentChildMapping.Names.Count > 0 Then
                        ' Child rows belong to this material when their DPSGUIDParent equals its
                        ' DPSGUID. An empty Sort leaves the view unsorted.
                        Dim dTableEntries = New DataView(dTableChild) With {.RowFilter = $"DPSGUIDParent='{row("DPSGUID")}'", .Sort = SortColumn}
                        For Each rowEntry As DataRowView In dTableEntries
                            Dim layer = New MaterialExportXml.Layer
                            ' Only child rows that set at least one property become layers. The
                            ' list is created lazily, so a material without usable child rows
                            ' keeps Layers as Nothing.
                            If FillElementFromDatarow(layer, rowEntry.Row, lstParentChildMapping) Then
                                If matElement.Layers Is Nothing Then
                                    matElement.Layers = New List(Of MaterialExportXml.Layer)
                                End If
                                matElement.Layers.Add(layer)
                            End If
                        Next
                    End If

                ' Edge bands follow the same steps as materials, but child rows become
                ' width-dependent entries.
                Case "EdgeBand".ToLower

                    If OutputXml.EdgeBands Is Nothing Then
                        OutputXml.EdgeBands = New List(Of MaterialExportXml.EdgeBand)
                    End If

                    Dim edgeB As MaterialExportXml.EdgeBand
                    Select Case Me.TransferMode
                        Case TransferMode_e.Overwrite
                            edgeB = New MaterialExportXml.EdgeBand
                            OutputXml.EdgeBands.Add(edgeB)
                        Case TransferMode_e.Update
                            ' Matched by exact name, as for materials.
                            edgeB = (From fl As MaterialExportXml.EdgeBand In OutputXml.EdgeBands Where fl.Name = materialName).FirstOrDefault
                            If edgeB Is Nothing Then
                                edgeB = New MaterialExportXml.EdgeBand
                                OutputXml.EdgeBands.Add(edgeB)
                            End If
                    End Select

                    ' As for materials, empty columns leave existing values untouched.
                    FillElementFromDatarow(edgeB, row, lstfielsmapping)

                    For Each fieldname In materialFields

                        If edgeB.Properties Is Nothing Then
                            edgeB.Properties = New List(Of MaterialExportXml.[Property])
                        End If

                        Dim xmlproperty As New MaterialExportXml.[Property] With {.Name = fieldname, .Value = row(lstfielsmapping.Attribute(fieldname)).ToString}
                        ' Same replace-in-place rule as for material properties.
                        Dim existingProperty = (From p As MaterialExportXml.[Property] In edgeB.Properties Where p.Name = xmlproperty.Name).FirstOrDefault
                        If existingProperty Is Nothing Then
                            edgeB.Properties.Add(xmlproperty)
                        Else
                            edgeB.Properties(edgeB.Properties.IndexOf(existingProperty)) = xmlproperty
                        End If
                    Next

                    'Layer transferieren
                    edgeB.WidthConditionnedDatas = Nothing
                    ' Width-dependent entries are rebuilt from the child rows after being cleared
                    ' above.
                    If lstParentChildMapping.Names.Count > 0 Then
                        Dim dTableEntries = New DataView(dTableChild) With {.RowFilter = $"DPSGUIDParent='{row("DPSGUID")}'", .Sort = SortColumn}
                        For Each rowEntry As DataRowView In dTableEntries
                            Dim widthconditionnedDatas = New MaterialExportXml.WidthConditionnedData
                            ' Only child rows that set at least one property are added, with the
                            ' list created lazily.
                            If FillElementFromDatarow(widthconditionnedDatas, rowEntry.Row, lstParentChildMapping) Then
                                If edgeB.WidthConditionnedDatas Is Nothing Then
                                    edgeB.WidthConditionnedDatas = New List(Of MaterialExportXml.WidthConditionnedData)
                                End If
                                edgeB.WidthConditionnedDatas.Add(widthconditionnedDatas)
                            End If
                        Next
                    End If

                ' Shapes are keyed by ID rather than name and handled the same way in both modes.
                Case "EdgeBandsShapes".ToLower

                    If OutputXml.EdgeBandsShapes Is Nothing Then
                        OutputXml.EdgeBandsShapes = New List(Of MaterialExportXml.Shape)
                    End If

                    ' Filled before the lookup because the ID comes from the row itself.
                    Dim shape As New MaterialExportXml.Shape
                    FillElementFromDatarow(shape, row, lstfielsmapping)

                    ' A shape with the same ID is replaced whole at its position. Several rows
                    ' with one ID therefore leave only the last one.
                    Dim existingElement = (From fl As MaterialExportXml.Shape In OutputXml.EdgeBandsShapes Where fl.ID = shape.ID).FirstOrDefault
                    If existingElement Is Nothing Then
                        OutputXml.EdgeBandsShapes.Add(shape)
                    Else
                        OutputXml.EdgeBandsShapes(OutputXml.EdgeBandsShapes.IndexOf(existingElement)) = shape
                    End If

                ' End shapes are keyed by ID in the same way as shapes.
                Case "EdgeBandsEndShapes".ToLower

                    If OutputXml.EdgeBandsEndShapes Is Nothing Then
                        OutputXml.EdgeBandsEndShapes = New List(Of MaterialExportXml.EndShape)
                    End If

                    Dim shape As New MaterialExportXml.EndShape
                    FillElementFromDatarow(shape, row, lstfielsmapping)

                    ' A repeated ID replaces the earlier end shape at its position.
                    Dim existingElement = (From fl As MaterialExportXml.EndShape In OutputXml.EdgeBandsEndShapes Where fl.ID = shape.ID).FirstOrDefault
                    If existingElement Is Nothing Then
                        OutputXml.EdgeBandsEndShapes.Add(shape)
                    Else
                        OutputXml.EdgeBandsEndShapes(OutputXml.EdgeBandsEndShapes.IndexOf(existingElement)) = shape
                    End If

            End Select

        Next

        ' Overwrites the temp file, including any library dump that Update mode loaded from it.
        OutputXml.Save(fileName)

        _context.Log(IRunContext.LogLevel.Debug, String.Format("Materialdaten XML: {0}", fileName))

        ' The copy is only attempted when a target is set and the file was actually written.
        If Not String.IsNullOrEmpty(Me.SaveXml) AndAlso File.Exists(fileName) Then
            Try
                ' Variables in the target are resolved first, then the context completes the path.
                Dim resolvedSaveXML = _context.PathCompletion(_context.Variable.Resolve(Me.SaveXml))
                If Not String.IsNullOrEmpty(resolvedSaveXML) Then
                    ' An existing file at the target is overwritten.
                    File.Copy(fileName, resolvedSaveXML, True)
                End If
                _context.Log(IRunContext.LogLevel.Debug, String.Format("Materialdaten XML gesichert: {0}", resolvedSaveXML))
            Catch ex As Exception
                ' A failed copy is only logged; the import still runs.
                _context.Log(IRunContext.LogLevel.Error, "XML Datei konnte nicht kopiert werden.", ex)
            End Try
        End If

        'ImportHelper ausführen
        If File.Exists(ImportHelperPath) Then
            ' Passing True sends the file to the importer to be loaded into the library.
            _context.Log(IRunContext.LogLevel.Debug, "Import über ImportHelper")
            ExecuteImportHelper(fileName, ImportHelperPath, True)
            ' The file is removed right away; the Finally block repeats the delete without harm.
            File.Delete(fileName)
        Else
            'ImportHelper wurde nicht gefunden... abbruch der Aktion
            File.Delete(fileName)
            ' The temp file is removed before the error is raised.
            Throw New ApplicationException(My.Resources.Language.MaterialExport_MsgImportHelperNotFound)
        End If
        Finally
            ' Runs after every outcome inside the Try block, including exceptions from the
            ' importer or from saving.
            File.Delete(fileName)
        End Try

        sqlHelper = Nothing

    End Sub

    ''' <summary>
    ''' Looks for the CAD add-in DLL under two registered add-in names in turn, and expects the
    ''' importer beside it. When it is not there, it falls back to a subfolder next to this
    ''' assembly. The fallback path is returned without checking that it exists.
    ''' </summary>
    Private Function GetImportHelperPath() As String

        ' The first name is tried first; the second only when the first gives no path.
        Dim AddinDllPath = DPS.FrameWork.SolidWorks.Addin.GetPathToAddinDll("EFIBOISSWCAD.EFIBOISSWCADAddIn")
        If String.IsNullOrEmpty(AddinDllPath) Then
            AddinDllPath = DPS.FrameWork.SolidWorks.Addin.GetPathToAddinDll("EFICAD.SWOODCAMUI.SWOODCAMAddIn")
        End If

        If String.IsNullOrEmpty(AddinDllPath) Then
            ' Without either add-in there is no library to import into, so the action stops here.
            Throw New ApplicationException(My.Resources.Language.MaterialExport_Msg_SwoodAddinNotFound)
        End If

        'Pfad des Importierers vom Pfad des Addins ermitteln:
        Dim helperPath As String = String.Empty
        If Not String.IsNullOrEmpty(AddinDllPath) Then
            helperPath = Path.Combine(System.IO.Path.GetDirectoryName(AddinDllPath), CImportHelperName)
        End If

        ' Falls back when the importer is not in the add-in directory.
        If Not File.Exists(helperPath) Then
            'Import-Helper im QuateTor Verzeichnis suchen
            'QuateTor\SWOOD

            helperPath = Path.Combine(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), "SWOOD", CImportHelperName)
            _context.Log(IRunContext.LogLevel.Debug, $"Benutze QuateTor\SWOOD Pfad für {CImportHelperName}")
        Else
            _context.Log(IRunContext.LogLevel.Debug, $"Benutze Addin Pfad für {CImportHelperName}")
        End If

        Return helperPath
    End Function

    ''' <summary>
    ''' The command line is the quoted XML path followed by a mode flag. With writeDataToSwood True,
    ''' "0" imports the file into the library. With False, "1" makes the importer write the library
    ''' into the file, giving `"&lt;path&gt;" 1`.
    ''' </summary>
    Private Sub ExecuteImportHelper(xmlfile As String, ImportHelperPath As String, writeDataToSwood As Boolean)
        '"D:\TEMP\SWOOD\export.xml" 0
        Dim sb = New StringBuilder
        ' Quoting keeps temp paths that contain spaces together as one argument.
        sb.Append("""" & xmlfile & """")
        If writeDataToSwood Then
            sb.Append(" 0")
        Else
            sb.Append(" 1")
        End If

        Dim p As New Process()
        Dim pi As New ProcessStartInfo
        pi.FileName = ImportHelperPath

        pi.Arguments = sb.ToString()
        ' Hidden window and no console, since the importer runs without user interaction.
        pi.WindowStyle = ProcessWindowStyle.Hidden
        pi.CreateNoWindow = True
        p.StartInfo = pi

        p.Start()
        ' Blocks until the importer ends, for at most 60 seconds.
        WaitForImportHelper(p)
        _context.Log(IRunContext.LogLevel.Debug, $"Exit code: {p.ExitCode}")
        ' A non-zero exit code stops the action, so a failed read is never loaded and a failed
        ' import is not reported as a success.
        If p.ExitCode <> 0 Then Throw New ApplicationException($"{CImportHelperName} exited with code {p.ExitCode}")

        If writeDataToSwood Then
            ' The success notice is only logged after an import into the library, not after
            ' reading it.
            _context.Log(IRunContext.LogLevel.Notice, My.Resources.Language.MaterialExport_SuccessMessage)
        End If

    End Sub

    ''' <summary>
    ''' Waits at most 60 s for the started importer. If it is still running then, it is ended and
    ''' the action fails.
    ''' </summary>
    Friend Shared Sub WaitForImportHelper(p As Process)
        ' After Kill, the second wait lets the process finish ending before the exception leaves.
        ' The caller's Finally then deletes the temp file only once the process is gone.
        If Not p.WaitForExit(60000) Then
            p.Kill()
            p.WaitForExit()
            Throw New ApplicationException($"{CImportHelperName} did not finish within 60 s")
        End If
    End Sub

    ''' <summary>
    ''' Sets each writable property of element whose name is in the alias set from the column that
    ''' the alias maps to. Empty values, including DBNull whose ToString is empty, are skipped. It
    ''' returns True when at least one property was set, which callers use to leave out empty
    ''' layers.
    ''' </summary>
    Private Function FillElementFromDatarow(Of T)(element As T, row As DataRow, aliasSet As AliasSetsUtil.AliasSet) As Boolean

        Dim writedSomething As Boolean = False
        ' Properties are matched by name, so an alias has to match the property name for the alias
        ' set to find it.
        For Each prop In element.GetType.GetProperties()
            If prop.CanWrite AndAlso aliasSet.Contains(prop.Name) Then

                Dim valueFromRow = row(aliasSet.Attribute(prop.Name)).ToString
                If Not String.IsNullOrEmpty(valueFromRow) Then
                    ' Enum names are parsed without regard to case, so "update" sets
                    ' TransferMode_e.Update for a property of that enum type.
                    If prop.PropertyType.IsEnum Then
                        prop.SetValue(element, [Enum].Parse(prop.PropertyType.UnderlyingSystemType, valueFromRow, True), Nothing)
                        writedSomething = True
                        '>>Bei Listen
                    ElseIf prop.PropertyType.GetInterfaces.Contains(GetType(ICollection)) Then
                        If Not String.IsNullOrEmpty(valueFromRow) Then
                            Dim collection = prop.GetValue(element, Nothing)
                            If prop.PropertyType.GetGenericArguments()(0) Is GetType(String) Then
                                Dim strings() = Split(valueFromRow.Trim, " ")

                                For Each el In strings
                                    If collection Is Nothing Then
                                        collection = New List(Of String)
                                    End If

                                    If Not String.IsNullOrEmpty(el.Trim) Then
                                        collection.Add(el)
                                        writedSomething = True
                                    End If
                                Next
                            End If
                            If collection IsNot Nothing Then
                                prop.SetValue(element, collection, Nothing)
                                writedSomething = True
                            End If
                        End If

                    Else
                        If Not String.IsNullOrEmpty(valueFromRow) Then
                            ' Other types are converted with the invariant culture, so "1.5" reads
                            ' as 1.5 whatever the system locale is.
                            prop.SetValue(element, ConvertToPropType(valueFromRow, prop.PropertyType), Nothing)
                            writedSomething = True
                        End If
                    End If
                End If
            End If
        Next
        Return writedSomething

    End Function

    ''' <summary>
    ''' Converts value for use with SetValue. A nullable type is converted to its underlying type,
    ''' so "2.5" for Nullable(Of Double) gives 2.5. Nothing or DBNull gives Nothing, and a type of
    ''' Nothing leaves the default result Nothing.
    ''' </summary>
    Private Function ConvertToPropType(value As Object, type As Type) As Object
        ' Nullable types are never converted directly via ChangeType, rather you have to
        ' take the underlying type for the conversion.
        If type IsNot Nothing Then
            Dim nullableUnderlyingType As Type = Nullable.GetUnderlyingType(type)
            Dim isNullable As Boolean = (nullableUnderlyingType IsNot Nothing)
            If (nullableUnderlyingType Is Nothing) Then
                nullableUnderlyingType = type
            End If

            ' Not reached from FillElementFromDatarow, which never passes an empty or missing
            ' value.
            If value Is Nothing AndAlso Not isNullable Then
                Throw New Exception("Cant attrib null on non nullable. ")
            End If

            ConvertToPropType = If(value Is Nothing OrElse Convert.IsDBNull(value), Nothing, Convert.ChangeType(value, nullableUnderlyingType, Globalization.CultureInfo.InvariantCulture))

        End If

    End Function

    Private Sub BuildTestDataFromXml(xmlfile As String, taskGuid As String, sqlHelper As SqlUtil, lstMetaDataAlias As List(Of String), fieldMaterialType As String)
        'Hilfsfunktion zum Erzeugen von Datensätzen von einem Beispieldokument
        'aus der XML-Datei

        With sqlHelper
            Dim rs = .Read("SELECT * FROM MetaData WHERE 1=0", False)

            Dim xmlDoc As New System.Xml.XmlDocument
            xmlDoc.Load(xmlfile)

            For Each xe As System.Xml.XmlElement In xmlDoc.ChildNodes(1).ChildNodes(0).ChildNodes
                Dim rw = rs.NewRow
                rw("GUID") = taskGuid
                rw("DPSGUID") = System.Guid.NewGuid.ToString
                For Each at As System.Xml.XmlAttribute In xe.Attributes
                    Try
                        rw($"Attribute{lstMetaDataAlias.IndexOf(at.Name) + 1:00}") = at.Value
                    Catch
                        Stop
                    End Try
                Next
                rs.Rows.Add(rw)
            Next

            For Each xe As System.Xml.XmlElement In xmlDoc.ChildNodes(1).ChildNodes(1).ChildNodes
                Dim rw = rs.NewRow
                rw("GUID") = taskGuid
                rw("DPSGUID") = System.Guid.NewGuid.ToString
                For Each at As System.Xml.XmlAttribute In xe.Attributes
                    Try
                        rw($"Attribute{lstMetaDataAlias.IndexOf(at.Name) + 1:00}") = at.Value
                    Catch
                        Stop
                    End Try
                Next
                rw(fieldMaterialType) = "EdgeBand"
                rs.Rows.Add(rw)
            Next

            .Insert(rs)
        End With


    End Sub

    ''' <summary>
    ''' Lists the names of the writable properties of classType and compares them case-insensitively
    ''' to avoid duplicates. It recurses into the element type of generic collections and, when
    ''' traverseSubClasses is set, into class types outside "System.". For example, a Materials list
    ''' adds "Materials" and then the property names of its element class. A nested class property
    ''' adds only its own members, not its name.
    ''' </summary>
    Private Function PropertiesOfClass(classType As Type, traverseSubClasses As Boolean) As List(Of String)

        Dim lst As New List(Of String)
        For Each prop In classType.GetProperties
            If prop.CanWrite Then
                ' Enum properties are simple values and are added by name.
                If prop.PropertyType.IsEnum Then
                    If Not lst.Contains(prop.Name, StringComparer.OrdinalIgnoreCase) Then lst.Add(prop.Name)
                Else
                    If prop.PropertyType.GetInterfaces.Contains(GetType(ICollection)) Then
                        'Bei Listen
                        Try
                            ' A non-generic collection such as an array has no generic arguments.
                            ' The index then throws and the empty Catch skips that property.
                            Dim subclasstype As Type = prop.PropertyType.GetGenericArguments()(0)
                            If subclasstype IsNot Nothing Then
                                lst.Add(prop.Name)
                                Dim subLst = PropertiesOfClass(subclasstype, traverseSubClasses)
                                For Each subProp In subLst
                                    If Not lst.Contains(subProp, StringComparer.OrdinalIgnoreCase) Then lst.Add(subProp)
                                Next
                            End If
                        Catch

                        End Try

                    Else
                        'Weiterverfolgung von Subklassen
                        If Not prop.PropertyType.FullName.StartsWith("System.") Then
                            If traverseSubClasses Then
                                Dim subLst = PropertiesOfClass(prop.PropertyType, traverseSubClasses)
                                For Each subProp In subLst
                                    If Not lst.Contains(subProp, StringComparer.OrdinalIgnoreCase) Then lst.Add(subProp)
                                Next
                            End If
                        Else
                            ' Simple System-typed properties are added by name, skipping any name
                            ' already present.
                            If Not lst.Contains(prop.Name, StringComparer.OrdinalIgnoreCase) Then lst.Add(prop.Name)
                        End If
                    End If
                End If

            End If
        Next

        Return lst

    End Function

End Class
