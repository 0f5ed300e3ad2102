' Exports one DPS task's part structure from the MetaData and ParentChild database tables to a
' SouMatrix business-objects file. Run checks the inputs, loads two alias sets and finds the
' single root part. BuildExportStructure then turns the alias names into a tree of ObjectItem
' nodes and fields. The metadata set is applied first and the parent-child set second, so
' parent-child paths reuse nodes the first pass created. ExportLevel walks that tree recursively
' and emits one object per node for the root record, or one per position record for parent-child
' nodes, and Run saves the result.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Text.RegularExpressions
Imports System.Drawing.Design

''' <summary>
''' Registered as an action under a fixed GUID, with no sub-actions and no timeout handling.
''' </summary>
<Interfaces.Action("{88086854-8F06-4049-902D-F87A1CE61F4D}", _
                   Name:="SouMatrixExport", _
                   Title:="SouMatrixExport_Title", _
                   Description:="SouMatrixExport_Description", _
                   Category:="Global_Category_XmlExport", _
                   AllowSubAction:=False, _
                   UseTimeout:=False, _
                   Position:=13)> _
Public Class SouMatrixExport
    Implements Interfaces.IAction

    ''' <summary>
    ''' Node of the export template: Name and Id come from one "Name[Id]" segment of an alias path,
    ''' Objects holds the child nodes and Fields holds the values written on this node.
    ''' </summary>
    Private Class ObjectItem
        Property Name As String = String.Empty
        Property Id As String = String.Empty
        ''' <summary>
        ''' True when the node was created by the parent-child alias set; ExportLevel then repeats
        ''' the node once per position record instead of writing it once for the root.
        ''' </summary>
        Property ParentChild As Boolean = False
        Property Objects As List(Of ObjectItem) = New List(Of ObjectItem)
        Property Fields As List(Of FieldItem) = New List(Of FieldItem)

        Class FieldItem
            Property Name As String = String.Empty
            Property Attribute As String = String.Empty
            ''' <summary>
            ''' Passed with Attribute to the MetaDataParentChild indexer to choose where the value
            ''' is read from.
            ''' </summary>
            Property ParentChild As Boolean = False
        End Class
    End Class

    ' Die verwendeten Alias-Sets
    Const CMetaDataAliasList As String = "{Artikel[26]}Bezeichnung" & vbCrLf &
                                         "{Artikel[26]}Einheit" & vbCrLf &
                                         "{Artikel[26]}FreigabeStatus" & vbCrLf &
                                         "{Artikel[26]}{Stückliste[64]}Nr" & vbCrLf &
                                         "{Artikel[26]}{Stückliste[64]}ErstelltAm" & vbCrLf &
                                         "{Artikel[26]}{Stückliste[64]}ErstelltVon" & vbCrLf &
                                         "{Artikel[26]}Ursprungsland" & vbCrLf &
                                         "{Artikel[26]}ZollTarifNr" & vbCrLf &
                                         "{Stückliste[64]}ArtikelNr" & vbCrLf &
                                         vbCrLf &
                                         "{Artikel[26]|Konstruktion}Bemerkung" & vbCrLf &
                                         "{Artikel[26]|Konstruktion}TeileFamilie" & vbCrLf &
                                         "{Artikel[26]|Konstruktion}ArtikelArt" & vbCrLf &
                                         "{Artikel[26]|Konstruktion}Gewicht" & vbCrLf &
                                         "{Artikel[26]|Konstruktion}MaterialArt"

    ''' <summary>
    ''' Each braced path is split at "|" into nested objects, so these default fields land on a
    ''' Position object under Stückliste.
    ''' </summary>
    Const CParentChildAliasList As String = "{Stückliste[64]|Position}PosNr" & vbCrLf &
                                            "{Stückliste[64]|Position}MengeProBasisMenge" & vbCrLf &
                                            "{Stückliste[64]|Position}ArtikelNr" & vbCrLf &
                                            "{Stückliste[64]|Position}Baustein"

    'Die Properties
    <Interfaces.CategoryOrder("Global_Category_Input", 1)> _
    <DisplayName("Global_DpsTaskId_DisplayName")> _
    <Description("Global_DpsTaskId_Description")> _
    <Interfaces.PropertyOrder(1)> _
    <Interfaces.Variable(False)> _
    <Interfaces.Required()> _
    Public Property DpsTaskId As String = ""

    ''' <summary>
    ''' Passed to GetAliasSet for both alias lists.
    ''' </summary>
    <Interfaces.CategoryOrder("Global_Category_Input", 1)> _
    <DisplayName("Global_UseAliasSets_DisplayName")> _
    <Description("Global_UseAliasSets_Description")> _
    <Interfaces.PropertyOrder(2)> _
    Public Property UseAliasSets As Boolean = False

    ''' <summary>
    ''' Given to GetAliasSet; its first line is used as the set name in the not-found message.
    ''' </summary>
    <Interfaces.CategoryOrder("Global_Category_Input", 1)> _
    <DisplayName("Global_MetaDataAlias_DisplayName")> _
    <Description("Global_MetaDataAlias_Description")> _
    <Interfaces.PropertyOrder(3)> _
    <Editor(GetType(MultilineStringEditor), GetType(UITypeEditor))> _
    <Interfaces.Variable(False)> _
    Public Property MetaDataAlias As String = CMetaDataAliasList

    ' Die Liste der Parent-Child Alias
    <Interfaces.CategoryOrder("Global_Category_Input", 1)> _
     <DisplayName("Global_ParentChildAlias_DisplayName")> _
     <Description("Global_ParentChildAlias_Description")> _
     <Interfaces.PropertyOrder(4)> _
     <Editor(GetType(MultilineStringEditor), GetType(UITypeEditor))> _
     <Interfaces.Variable(False)> _
     Public Property ParentChildAlias As String = CParentChildAliasList

    ''' <summary>
    ''' Name of the run variable that holds the datasource dictionary; the dictionary must pass
    ''' SqlUtil.CheckDatasource.
    ''' </summary>
    <Interfaces.CategoryOrder("Global_Category_Datasource", 2)> _
    <DisplayName("Global_Datasource_DisplayName")> _
    <Description("Global_Datasource_Description")> _
    <DefaultValue("Global_Datasource_DefaultValue")> _
    <Interfaces.PropertyOrder(1)> _
    <Interfaces.Variable(True)> _
    <Interfaces.Required()> _
    Public Property Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue

    <Interfaces.CategoryOrder("Global_Category_FileOutput", 3)> _
    <DisplayName("Global_XmlFile_DisplayName")> _
    <Description("Global_XmlFile_Description")> _
    <Interfaces.PropertyOrder(1)> _
    <Interfaces.Required()> _
    <Interfaces.Variable(False)> _
    Public Property Filename As String = String.Empty


    ''' <summary>
    ''' Parameter checks before the Try block raise their own messages, while every failure inside
    ''' it is rewrapped with Global_Msg_Error.
    ''' </summary>
    Public Sub Run(ByVal context As Interfaces.IRunContext, ByVal options As Interfaces.IRunOptions) Implements Interfaces.IAction.Run
        'check parameters
        Dim DpsTaskId As String = context.Variable.Resolve(Me.DpsTaskId)
        ' The value is checked after variable resolution, so a variable that resolves to empty
        ' also aborts.
        If String.IsNullOrEmpty(DpsTaskId) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDpsTaskId)
        End If

        Dim source As Dictionary(Of String, Object) = Nothing
        source = context.Variable.Get(Datasource)
        If source Is Nothing OrElse Not SqlUtil.CheckDatasource(source) Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Datasource))
        End If

        Dim outputFile As String = context.Variable.Resolve(Me.Filename)
        If String.IsNullOrEmpty(outputFile) Then
            Throw New ApplicationException(My.Resources.Language.CsvImport_Msg_NoFileName)
        End If

        Try
            Dim sql As New SqlUtil(source)

            'AliasSet und lesen des Wurzelobjektes
            Dim aliasSet As AliasSetsUtil.AliasSet = Nothing
            ' Result values other than the three handled here fall through, and the export
            ' continues with aliasSet as GetAliasSet filled it.
            Select Case AliasSetsUtil.GetAliasSet(context, UseAliasSets, MetaDataAlias, aliasSet)
                Case AliasSetsUtil.Result.NoAliasSet
                    Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)
                Case AliasSetsUtil.Result.NoAlias
                    Throw New ApplicationException(My.Resources.Language.Global_Msg_AliasSetNotFoundForMetaData)
                Case AliasSetsUtil.Result.AliasSetNotFound
                    Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_AliasSetNameNotFoundForMetaData, Split(MetaDataAlias, vbCrLf).First))
            End Select

            Dim aliasSetParentChild As AliasSetsUtil.AliasSet = Nothing
            Select Case AliasSetsUtil.GetAliasSet(context, UseAliasSets, ParentChildAlias, aliasSetParentChild)
                Case AliasSetsUtil.Result.NoAliasSet
                    Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)
                Case AliasSetsUtil.Result.NoAlias
                    Throw New ApplicationException(My.Resources.Language.Global_Msg_AliasSetNotFoundForParentChild)
                Case AliasSetsUtil.Result.AliasSetNotFound
                    Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_AliasSetNameNotFoundForParentChild, Split(ParentChildAlias, vbCrLf).First))
            End Select

            'Vorhandensein prüfen
            Dim mdTable As DataTable = sql.Read(String.Format("SELECT * FROM MetaData WHERE {0}='{1}'", "GUID", DpsTaskId.Replace("'", "''")), False)
            ' Both tables are filtered by the task GUID; single quotes are doubled so the id stays
            ' inside the SQL string literal.
            Dim pcTable As DataTable = sql.Read(String.Format("SELECT * FROM ParentChild WHERE {0}='{1}'", "GUID", DpsTaskId.Replace("'", "''")), False)

            ' Without any metadata row there is nothing to export, so a warning is logged and no
            ' file is written.
            If mdTable.Rows.Count = 0 Then
                context.Log(Interfaces.IRunContext.LogLevel.Warning, My.Resources.Language.Global_Msg_NoData)
                Return
            End If

            ' MainUnitsUniqueIds ermitteln
            Dim MainUnitsUniqueIds As New List(Of String)
            'Wenn die MetaData Tabelle an der GUID keine Verbindung hat, dann ist schon alles erledigt. Dann gibt es keine Teile.
            ' Ansonsten müssen wir erst das Wurzelteil suchen. 
            If pcTable.Rows.Count = 0 Then
                'Dpsguid der Wurzel ermitteln
                MainUnitsUniqueIds.Add(mdTable.Rows(0)("DPSGUID"))
            Else
                ' A root is a parent GUID that never appears as a child. Example: rows A→B and B→C
                ' give parents {A,B} and children {B,C}, so only A remains; Distinct collapses the
                ' repeats when A has several children.
                For Each uId As Object In (From r As DataRow In pcTable.Rows
                                           Where Not (From t As DataRow In pcTable.Rows
                                                      Select t("DPSGUIDChild")).Contains(r("DPSGUIDParent"))
                                            Select r("DPSGUIDParent")).Distinct.ToList
                    If uId IsNot Nothing Then
                        MainUnitsUniqueIds.Add(uId)
                    End If
                Next
                'Anzahl Wurzelteile prüfen
                Select Case MainUnitsUniqueIds.Count
                    ' Zero means every parent is also some child; more than one means several
                    ' separate trees share the task GUID.
                    Case 0
                        Throw New ApplicationException(My.Resources.Language.TruTopsFabMasterDataExport_Msg_NoMainAssembly)
                    Case Is > 1
                        Throw New ApplicationException(My.Resources.Language.TruTopsFabMasterDataExport_Msg_MoreThanOneMainAssembly)
                End Select
            End If

            ' Exportstruktur erzeugen
            Dim exp As New ObjectItem
            ' Order matters: metadata aliases create nodes with ParentChild False, and a
            ' parent-child path starting with the same name reuses that node, so only its new
            ' sub-nodes get True.
            BuildExportStructure(exp, aliasSet)
            BuildExportStructure(exp, aliasSetParentChild, True)

            ' Daten exportieren
            Dim notExportedDataRows As Integer = 0
            ' Exactly one entry exists here, either from the MetaData fallback or from the count
            ' check above.
            Dim mainUnitsUniqueId As String = MainUnitsUniqueIds.First
            ' A synthetic link with an empty parent and the root as child lets the join below also
            ' yield a record for the root, which has no ParentChild row as a child.
            Dim row As DataRow = pcTable.NewRow
            row("GUID") = DpsTaskId
            row("DPSGUIDParent") = ""
            row("DPSGUIDChild") = mainUnitsUniqueId
            pcTable.Rows.Add(row)

            ' Nun eine Liste der vom DPSGuid gefilterten und kombinierten Datensätze der Tabelen ParentChild und MetaData in 
            ' Abhängigkeit vom gefundenen Wurzelteil erstellen.

            Dim mdPcList = (From pc As DataRow In pcTable _
                   Join md As DataRow In mdTable _
                   On pc("GUID") Equals md("GUID") _
                   And pc("DPSGUIDChild") Equals md("DPSGUID") _
                   Select New MetaDataParentChild(md, pc)).ToList()

            ' The join gives one record per link row whose child has metadata, so a part used in
            ' several places appears several times. First throws if the root has no MetaData row,
            ' which ends in the wrapped error.
            Dim mainPositionMetaData As MetaDataParentChild = (From mdpc As MetaDataParentChild In mdPcList
                                                               Where mdpc.md("DPSGUID").Equals(mainUnitsUniqueId)).First

            ' Every other record is a position; their order follows pcTable.
            Dim exportPositionsMetaData As List(Of MetaDataParentChild) = (From mdpc As MetaDataParentChild In mdPcList
                                                                           Where Not mdpc.md("DPSGUID").Equals(mainUnitsUniqueId)).ToList

            ' Die SouMatrix Business Objects anlegen
            Dim smExp As New SouMatrix.businessobjectsType

            ' Top-level template nodes go straight into smExp.object because no parent object is
            ' passed.
            ExportLevel(exp, mainPositionMetaData, exportPositionsMetaData, smExp)

            ' Saving happens only after the whole tree is built, so a failure while building
            ' writes nothing.
            smExp.Save(outputFile)

            If notExportedDataRows <> 0 Then
                Throw New ApplicationException(My.Resources.Language.AbasExport_Msg_ExportIncomplete)
            End If

        Catch ex As Exception
            ' Also wraps the ApplicationExceptions thrown above, so their messages appear inside
            ' Global_Msg_Error.
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_Error, ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' mdpc is the root record and mdpcPositions holds all position records; each child node of
    ''' oiParent becomes SouMatrix objects under smObject, or at top level when smObject is Nothing.
    ''' </summary>
    Private Sub ExportLevel(ByVal oiParent As ObjectItem,
                            ByVal mdpc As MetaDataParentChild, ByVal mdpcPositions As List(Of MetaDataParentChild),
                            ByVal smExp As SouMatrix.businessobjectsType,
                            Optional ByVal smObject As SouMatrix.objectType = Nothing)

        For Each obj As ObjectItem In oiParent.Objects
            Dim mdpcList As New List(Of MetaDataParentChild)
            'Filtern ob es mehrere Positionen gibt
            If obj.ParentChild = False Then
                mdpcList.Add(mdpc)
            Else
                mdpcList.AddRange(mdpcPositions)
            End If

            For Each mdpcItem As MetaDataParentChild In mdpcList
                Dim so As New SouMatrix.objectType
                With so
                    .name = obj.Name
                    .id = obj.Id
                End With
                ' The child list is created even when it stays empty, so a recursive call can add
                ' to it.
                If so.object Is Nothing Then
                    so.object = New List(Of SouMatrix.objectType)
                End If

                ' smObject is Nothing only on the call from Run.
                If smObject Is Nothing Then
                    smExp.object.Add(so)
                Else
                    smObject.object.Add(so)
                End If

                For Each field In obj.Fields
                    If so.field Is Nothing Then
                        so.field = New List(Of SouMatrix.fieldType)
                    End If

                    ' The value is read through the MetaDataParentChild indexer with the field's
                    ' attribute and flag, passing an empty string as the last argument.
                    Dim v As String = mdpcItem(field.Attribute, field.ParentChild, "")

                    so.field.Add(New SouMatrix.fieldType With {.name = field.Name,
                                                               .Value = v})

                Next

                If obj.Objects.Count > 0 Then
                    ' The recursion passes the original root record and the full position list,
                    ' not mdpcItem, so each nested node picks its data by its own ParentChild
                    ' flag.
                    ExportLevel(obj, mdpc, mdpcPositions, smExp, so)
                End If

            Next

        Next
    End Sub

    ''' <summary>
    ''' Adds each alias name of the set to the template tree rooted at exp; names without "}" are
    ''' skipped, so blank lines add nothing.
    ''' </summary>
    Private Sub BuildExportStructure(ByVal exp As ObjectItem, ByVal aliasSet As AliasSetsUtil.AliasSet, Optional parentchild As Boolean = False)
        For Each a As String In aliasSet.Names
            'Alias säubern
            a = a.Trim
            If a.Contains("}") = True Then
                'Objektstruktur bestimmen
                Dim reObject As New Regex("(?<={).*?(?=})")
                'Feldname bestimmen
                Dim field As String = reObject.Replace(a, "").Replace("{", "").Replace("}", "")
                'Attribut zum Alias holen
                Dim attribute = aliasSet.Attribute(a)
                ' Example: for "{Artikel[26]|Konstruktion}Bemerkung" the regex matches
                ' "Artikel[26]|Konstruktion", and removing that match and the braces leaves the
                ' field "Bemerkung". Each braced group restarts at exp, so
                ' "{Artikel[26]}{Stückliste[64]}Nr" adds Nr to both the top-level Artikel and
                ' Stückliste nodes.
                For Each oe As Match In reObject.Matches(a)
                    Dim obj As ObjectItem = exp
                    For Each o In oe.Value.Split("|"c)
                        ' The greedy "\[.*\]" turns "Artikel[26]" into name "Artikel" and id "26";
                        ' a segment without brackets gives an empty match, so its id becomes
                        ' Nothing.
                        Dim re As New Regex("\[.*\]")
                        Dim name As String = re.Replace(o, "")
                        Dim id As String
                        id = re.Match(o)?.Value.Replace("[", "").Replace("]", "")
                        If String.IsNullOrEmpty(id) Then
                            id = Nothing
                        End If
                        'Prüfen ob es das Objekt schon gibt
                        Dim dbObject As ObjectItem = (From bo As ObjectItem In obj.Objects
                                                      Where bo.Name.Equals(name)).FirstOrDefault
                        ' The lookup is by name only, so an existing node keeps its first Id and
                        ' ParentChild flag.
                        If dbObject Is Nothing Then
                            dbObject = New ObjectItem() With {.Name = name, .Id = id, .ParentChild = parentchild}
                            obj.Objects.Add(dbObject)
                        End If
                        obj = dbObject
                    Next
                    ' The field goes on the deepest node of the path; a repeated alias adds a
                    ' duplicate field.
                    obj.Fields.Add(New ObjectItem.FieldItem With {.Name = field,
                                                                  .Attribute = attribute,
                                                                  .ParentChild = parentchild})
                Next
            End If
        Next
    End Sub

End Class
