' Exports the bill of materials recorded for one task in the MetaData and ParentChild tables into
' XML files, one file for each top-level assembly. Run checks the configuration, resolves the two
' alias sets, reads both tables, finds the top-level parents and builds a SolidWorksExchange
' document for each. TraverseParentChild walks the parent-child links depth-first, and
' CreateXmlObject turns each row into an object with its extra properties, using GetDataRow for
' lookups. Run adds a row for each top-level assembly to the in-memory ParentChild table before
' traversal, so later lookups also find a link row for that assembly.
#Region "Imports"

Imports System.ComponentModel
Imports QuateTor.Actions.Import_Export.ABAS.BOM
Imports QuateTor.Interfaces


#End Region

''' <summary>
''' Diese QuateTor Aktion überträgt eine ABAS Stückliste in eine XML-Datei.
''' </summary>
<Action("{4EC3D6BB-3470-4D71-826B-37DFA24C3371}", _
        Name:="AbasBomExport", _
        Title:="AbasBomExport_Title", _
        Description:="AbasBomExport_Description", _
        Category:="Global_Category_XmlExport", _
        Position:=9, _
        AllowSubAction:=False, _
        UseTimeout:=False)> _
Public Class AbasBomExport

  Implements IAction

  ''' <summary>
  ''' Default alias list, one name per line separated by vbCrLf. When an alias set cannot be found,
  ''' the first line is the name quoted in the error message.
  ''' </summary>
  Private Const CMetaDataAliasList As String = "Target" & vbCrLf & _
                                               "ObjectType" & vbCrLf & _
                                               "ErpId" & vbCrLf & _
                                               "SolidWorksMasterId" & vbCrLf & _
                                               "SolidWorksPersistableMasterId" & vbCrLf & _
                                               "MappingName"

  ''' <summary>
  ''' Default alias list for the ParentChild columns, in the same one-name-per-line form.
  ''' </summary>
  Private Const CParentChildAliasList As String = "Pdmzid" & vbCrLf & _
                                                  "elex" & vbCrLf & _
                                                  "ParentErp" & vbCrLf & _
                                                  "ParentId" & vbCrLf & _
                                                  "pdmpos" & vbCrLf & _
                                                  "anzahl" & vbCrLf & _
                                                  "laenge" & vbCrLf & _
                                                  "breite" & vbCrLf & _
                                                  "ptext"

#Region "Members"

  ''' <summary>
  ''' Resolved through the context variables into the task GUID that selects the rows of both
  ''' tables.
  ''' </summary>
  <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)> _
  <DisplayName("Global_SolrotiaTaskId_DisplayName")> _
  <Description("Global_SolrotiaTaskId_Description")> _
  <PropertyOrder(1)> _
  <Variable(False)> _
  <Required> _
  Public Property SolrotiaTaskId() As String = ""

  <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)> _
  <DisplayName("Global_UseAliasSets_DisplayName")> _
  <Description("Global_UseAliasSets_Description")> _
  <PropertyOrder(2)> _
  Public Property UseAliasSets() As Boolean = False

  <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)> _
  <DisplayName("Global_MetaDataAlias_DisplayName")> _
  <Description("Global_MetaDataAlias_Description")> _
  <Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor))> _
  <PropertyOrder(3)> _
  <Variable(False)> _
  Public Property MetaDataAlias() As String = CMetaDataAliasList

  <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)> _
  <DisplayName("Global_ParentChildAlias_DisplayName")> _
  <Description("Global_ParentChildAlias_Description")> _
  <Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor))> _
  <PropertyOrder(4)> _
  <Variable(False)> _
  Public Property ParentChildAlias() As String = CParentChildAliasList

  ''' <summary>
  ''' Holds the name of a MetaData column, not a file name. That column's value in each top-level
  ''' assembly's row becomes the XML file name.
  ''' </summary>
  <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)> _
  <DisplayName("AbasExport_Filename_DisplayName")> _
  <Description("AbasExport_Filename_Description")> _
  <PropertyOrder(5)> _
  <Variable(False)> _
  <Required> _
  Public Property Filename() As String = String.Empty

  ''' <summary>
  ''' Names a context variable that must hold a data source dictionary. It is read with Variable.Get
  ''' rather than resolved as text.
  ''' </summary>
  <CategoryOrder("Global_Category_Datasource", CategoryOrderAttribute.CategoryPosition.Second)> _
  <DisplayName("Global_Datasource_DisplayName")> _
  <Description("Global_Datasource_Description")> _
  <DefaultValue("Global_Datasource_DefaultValue")> _
  <PropertyOrder(1)> _
  <Variable(True)> _
  <Required> _
  Public Property Datasource() As String = My.Resources.Language.Global_Datasource_DefaultValue

  <CategoryOrder("Global_Category_FileOutput", CategoryOrderAttribute.CategoryPosition.Third)> _
  <DisplayName("Global_XmlDirectory_DisplayName")> _
  <Description("Global_XmlDirectory_Description")> _
  <PropertyOrder(1)> _
  <Required> _
  <Variable(False)> _
  Public Property XmlDirectory() As String = ""

#End Region

#Region "Public Methods"

  ''' <summary>
  ''' Validation failures before the Try are thrown unchanged. Every exception inside the Try,
  ''' including the final incomplete-export one, is rewrapped with the generic error message.
  ''' </summary>
  Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

    Dim taskGuid As String

    taskGuid = context.Variable.Resolve(SolrotiaTaskId)
    If String.IsNullOrEmpty(taskGuid) Then
      Throw New ApplicationException(My.Resources.Language.Global_Msg_NoSolrotiaTaskId)
    End If

    Dim ds As Dictionary(Of String, Object) = Nothing
    ds = CType(context.Variable.Get(Datasource), Dictionary(Of String, Object))
    If ds Is Nothing OrElse Not SqlUtil.CheckDatasource(ds) Then
      Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Datasource))
    End If

    Dim directory As String = context.Variable.Resolve(XmlDirectory)
    If String.IsNullOrEmpty(directory) Then
      Throw New ApplicationException(My.Resources.Language.Global_Msg_XmlDirNotDefinied)
    End If

    Dim fileNameColumn As String = context.Variable.Resolve(Me.Filename)
    If String.IsNullOrEmpty(fileNameColumn) Then
      Throw New ApplicationException(My.Resources.Language.AbasExport_Msg_MissingAttributeForFilename)
    End If

    Try
      Dim sql As SqlUtil = New SqlUtil(ds)
      Dim aliasSetMetaData As AliasSetsUtil.AliasSet = Nothing
      Dim aliasSetParentChild As AliasSetsUtil.AliasSet = Nothing

      ' Resolves the meta data alias set into aliasSetMetaData. Each failing result aborts the run
      ' with its own message. Any other result falls through.
      Select Case AliasSetsUtil.GetAliasSet(context, UseAliasSets, MetaDataAlias, aliasSetMetaData)
        Case AliasSetsUtil.Result.NoAliasSet
          Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)

        Case AliasSetsUtil.Result.NoAlias
          Throw New ApplicationException(My.Resources.Language.Global_Msg_AliasSetNotFoundForMetaData)

        Case AliasSetsUtil.Result.AliasSetNotFound
          Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_AliasSetNameNotFoundForMetaData, Split(MetaDataAlias, vbCrLf).First))
      End Select

      ' Applies the same checks to the parent-child alias set, with messages specific to that set.
      Select Case AliasSetsUtil.GetAliasSet(context, UseAliasSets, ParentChildAlias, aliasSetParentChild)
        Case AliasSetsUtil.Result.NoAliasSet
          Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)

        Case AliasSetsUtil.Result.NoAlias
          Throw New ApplicationException(My.Resources.Language.Global_Msg_AliasSetNotFoundForParentChild)

        Case AliasSetsUtil.Result.AliasSetNotFound
          Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_AliasSetNameNotFoundForParentChild, Split(ParentChildAlias, vbCrLf).First))
      End Select

      Dim cmd As String
      ' Doubling single quotes keeps a quote inside the task id within the SQL string literal.
      ' Both queries below reuse this value.
      Dim sqlGuid As String = taskGuid.Replace("'", "''")

      cmd = String.Format("SELECT * FROM MetaData WHERE {0}='{1}'", "GUID", sqlGuid)
      Dim dtMetaData As DataTable = sql.Read(cmd, False)

      cmd = String.Format("SELECT * FROM ParentChild WHERE {0}='{1}'", "GUID", sqlGuid)
      Dim dtParentChild As DataTable = sql.Read(cmd, False)

      ' A task with no meta data is only logged. No file is written and no error is raised.
      If dtMetaData.Rows.Count = 0 Then
        context.Log(IRunContext.LogLevel.Info, My.Resources.Language.Global_Msg_NoData)
      Else
        Dim lstGuids = New List(Of String)

        ' Without any links the task is treated as a single object, namely the first meta data
        ' row.
        If dtParentChild.Rows.Count = 0 Then
          lstGuids.Add(dtMetaData.Rows(0)("DPSGUID"))
        Else
          ' Top-level parents are the parents that never appear as a child. For the links A→B and
          ' B→C, the parents are {A, B} and the children are {B, C}, so only A is kept. Distinct
          ' collapses A's repeated parent entries into one.
          For Each r In (From rr As DataRow In dtParentChild.Rows Where Not (From rrr As DataRow In dtParentChild.Rows Select rrr("DPSGUIDChild")).Contains(rr("DPSGUIDParent")) Select rr("DPSGUIDParent")).Distinct.ToList
            If r IsNot Nothing AndAlso Not IsDBNull(r) Then
              lstGuids.Add(r)
            End If
          Next

          Dim cnt As Integer
          cnt = lstGuids.Count
          ' Links but no root means every parent is also somebody's child, for example A→B
          ' together with B→A. Nothing could be exported in that case.
          If cnt = 0 Then
            Throw New ApplicationException(My.Resources.Language.TruTopsFabMasterDataExport_Msg_NoMainAssembly)
          End If
        End If

        ' These property names belong to the document class itself. CreateXmlObject skips them
        ' when it adds free-form properties. "Name" is removed so that an alias called Name is
        ' still written as a Property entry.
        Dim lstNamesOfProperties = basFunction.PropertiesOfClass(GetType(SolidWorksExchange), True)
        lstNamesOfProperties.Remove("Name")

        ' A root without a file name is skipped with a warning so the remaining roots still get
        ' exported. The flag turns the run into a failure only after the loop.
        Dim isIncomplete = False

        For Each g In lstGuids
          Dim dvMetaData As DataView
          dvMetaData = New DataView(dtMetaData)
          dvMetaData.RowFilter = String.Format("{0}='{1}'", "DPSGUID", g)

          ' The row for g comes from dtMetaData through the DPSGUID filter. Its Filename column
          ' supplies the output name, and a missing column yields an empty name.
          Dim drMetaData = dvMetaData(0).Row
          Dim fileNameXml = If(dtMetaData.Columns.Contains(fileNameColumn), drMetaData(fileNameColumn).ToString, String.Empty)

          If String.IsNullOrEmpty(fileNameXml) Then
            isIncomplete = True

            Dim msg As String = String.Format(My.Resources.Language.AbasExport_Msg_ColumnForFileNameNotExistsInMetaData, fileNameColumn)
            context.Log(IRunContext.LogLevel.Warning, msg)
            Continue For
          End If

          ' Each root gets a fresh document, so objects from different assemblies never share a
          ' file.
          Dim xmlDocument As New SolidWorksExchange()

          'add new row in parent child table for main assembly
          Dim dr = dtParentChild.NewRow
          ' This synthetic link gives the root a ParentChild row with an empty parent.
          ' CreateXmlObject can then read the root's parent-child columns like any child's. The
          ' row is appended to the table and stays there for the following roots.
          dr("GUID") = "{" & Guid.NewGuid().ToString() & "}"
          dr("DPSGUIDParent") = ""
          dr("DPSGUIDChild") = g

          dtParentChild.Rows.Add(dr)

          'section solidWorksExchange
          basFunction.FillElementFromDataRow(Of Direction)(xmlDocument.Direction, drMetaData, aliasSetMetaData, Nothing, Nothing, False)

          'section object
          TraverseParentChild(g, dtMetaData, dtParentChild, aliasSetMetaData, aliasSetParentChild, xmlDocument, lstNamesOfProperties)

          ' If fileNameXml is an absolute path, Path.Combine returns it as-is and ignores the
          ' directory. An existing file is overwritten or rejected according to what Save does.
          Dim fn As String = IO.Path.Combine(directory, fileNameXml)
          xmlDocument.Save(fn)
        Next

        If isIncomplete Then
          Throw New ApplicationException(My.Resources.Language.AbasExport_Msg_ExportIncomplete)
        End If
      End If

    Catch ex As Exception
      Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_Error, ex.Message))
    End Try
  End Sub

#End Region

#Region "Private Methods"

  ''' <summary>
  ''' Adds guid's object to xml, then recurses into every ParentChild row whose parent is guid. The
  ''' parent object is passed down so its ERP id and master id can fill the children's ParentErp and
  ''' ParentId.
  ''' </summary>
  Private Sub TraverseParentChild(guid As String,
                                  dtMetaData As DataTable,
                                  dtParentChild As DataTable,
                                  aliasSetMetaData As AliasSetsUtil.AliasSet,
                                  aliasSetParentChild As AliasSetsUtil.AliasSet,
                                  xml As SolidWorksExchange,
                                  lstNamesOfProperties As List(Of String),
                                  Optional parentBomObject As QuateTor.Actions.Import_Export.ABAS.BOM.Object = Nothing,
                                  Optional path As List(Of String) = Nothing)

    ' The parent is added before its children, so objects appear depth-first with each parent
    ' ahead of its subtree. A part used under several parents is written once per occurrence.
    ' path holds the objects above guid; one that is already on it closes a loop in the links.
    If path Is Nothing Then path = New List(Of String)
    ' Example: for the links A→B→A, the second visit of A arrives with path [A, B] and throws. A
    ' part reached through two different branches is not on the same path, so it is exported
    ' twice.
    If path.Contains(guid) Then Throw New ApplicationException(My.Resources.Language.TruTopsFabMasterDataExport_Msg_NoMainAssembly)
    Dim bomObject = CreateXmlObject(guid,
                               dtMetaData,
                               dtParentChild,
                               aliasSetMetaData,
                               aliasSetParentChild,
                               parentBomObject,
                               lstNamesOfProperties)
    xml.Object.Add(bomObject)

    Dim lstParentChildRows As List(Of DataRow)

    Dim dvChildrens As DataView
    dvChildrens = New DataView(dtParentChild)
    ' The filter value is put in quotes without escaping, so guid values containing a single quote
    ' would break the filter expression.
    dvChildrens.RowFilter = String.Format("{0}='{1}'", "DPSGUIDParent", guid)
    lstParentChildRows = (From r As DataRowView In dvChildrens Select r.Row).ToList

    For Each dr In lstParentChildRows
      TraverseParentChild(dr("DPSGUIDChild"),
                          dtMetaData,
                          dtParentChild,
                          aliasSetMetaData,
                          aliasSetParentChild,
                          xml,
                          lstNamesOfProperties,
                          bomObject,
                          path.Concat({guid}).ToList)
    Next
  End Sub

  ''' <summary>
  ''' Builds one BOM object from guid's meta data row and its first ParentChild row (as the child).
  ''' It then adds a Property entry for each alias name that is not a document-class property.
  ''' </summary>
  Private Function CreateXmlObject(guid As String,
                                   dtMetaData As DataTable,
                                   dtParentChild As DataTable,
                                   aliasSetMetaData As AliasSetsUtil.AliasSet,
                                   aliasSetParentChild As AliasSetsUtil.AliasSet,
                                   parentBomObject As QuateTor.Actions.Import_Export.ABAS.BOM.Object,
                                   lstNamesOfProperties As List(Of String)) As QuateTor.Actions.Import_Export.ABAS.BOM.Object

    Dim drMetaData As DataRow
    ' GetDataRow returns the first matching row, or Nothing when none matches.
    drMetaData = GetDataRow(guid, "DPSGUID", dtMetaData)

    Dim drParentChild As DataRow
    drParentChild = GetDataRow(guid, "DPSGUIDChild", dtParentChild)

    Dim bomObject As New QuateTor.Actions.Import_Export.ABAS.BOM.Object()

    'section object
    basFunction.FillElementFromDataRow(Of QuateTor.Actions.Import_Export.ABAS.BOM.Object)(bomObject,
                                                            drMetaData,
                                                            aliasSetMetaData,
                                                            drParentChild,
                                                            aliasSetParentChild,
                                                            False)

    ' Merges the names of both alias sets. Meta data names come first, and parent-child names are
    ' added only if they are not already present, ignoring case. The three link names below are
    ' always present, so their fallbacks apply even when no alias set defines them.
    Dim lstNamesOfPropertiesOfAllAliases = aliasSetMetaData.Names.ToList()
    For Each name In aliasSetParentChild.Names
      If Not lstNamesOfPropertiesOfAllAliases.Contains(name, StringComparer.OrdinalIgnoreCase) Then
        lstNamesOfPropertiesOfAllAliases.Add(name)
      End If
    Next
    If Not lstNamesOfPropertiesOfAllAliases.Contains("elex") Then
      lstNamesOfPropertiesOfAllAliases.Add("elex")
    End If
    If Not lstNamesOfPropertiesOfAllAliases.Contains("ParentErp") Then
      lstNamesOfPropertiesOfAllAliases.Add("ParentErp")
    End If
    If Not lstNamesOfPropertiesOfAllAliases.Contains("ParentId") Then
      lstNamesOfPropertiesOfAllAliases.Add("ParentId")
    End If

    For Each name In lstNamesOfPropertiesOfAllAliases
      ' Names that match a SolidWorksExchange property are not repeated as free-form properties.
      ' The comparison ignores case.
      If Not lstNamesOfProperties.Contains(name, StringComparer.OrdinalIgnoreCase) Then
        Dim oProp As New QuateTor.Actions.Import_Export.ABAS.BOM.Property() With {.Name = name, .Format = "String"}

        Dim colName As String
        Dim valueFromColumn As String

        ' When a name exists in both alias sets, the meta data column wins and the parent-child
        ' column is ignored. If the mapped column is missing, Value stays unset and Format stays
        ' "String".
        If aliasSetMetaData.Contains(name) Then
          colName = aliasSetMetaData.Attribute(name)
          If dtMetaData.Columns.Contains(colName) Then
            valueFromColumn = drMetaData(colName).ToString
            oProp.Name = name
            oProp.Value = valueFromColumn
            Select Case name.ToLower
              ' Comparing lowercase forms makes "anzahl" from the default parent-child list match
              ' "Anzahl" here.
              Case "LMU_Factor".ToLower, "WMU_Factor".ToLower, "Anzahl".ToLower
                oProp.Format = "Double"
              Case Else
                'Keep default Format 'String'
            End Select
          End If
        ElseIf aliasSetParentChild.Contains(name) Then
          colName = aliasSetParentChild.Attribute(name)
          If dtParentChild.Columns.Contains(colName) Then
            valueFromColumn = drParentChild(colName).ToString
            oProp.Value = valueFromColumn

            oProp.Format = "String"

            Select Case name.ToLower
              Case "LMU_Factor".ToLower, "WMU_Factor".ToLower, "Anzahl".ToLower
                oProp.Format = "Double"
              Case Else
                'Keep default Format 'String'
            End Select
          End If
        End If

        ' Empty link values fall back to values of the objects themselves. elex takes the object's
        ' own ErpId. ParentErp and ParentId take the parent's ErpId and
        ' SolidWorksPersistableMasterId, which only child objects have. A root keeps whatever its
        ' row supplied.
        Select Case name.ToLower
          Case "elex"
            If String.IsNullOrEmpty(oProp.Value) Then
              oProp.Value = bomObject.ErpId
            End If
          Case "ParentErp".ToLower
            If String.IsNullOrEmpty(oProp.Value) AndAlso parentBomObject IsNot Nothing Then
              oProp.Value = parentBomObject.ErpId
            End If
          Case "ParentId".ToLower
            If String.IsNullOrEmpty(oProp.Value) AndAlso parentBomObject IsNot Nothing Then
              oProp.Value = parentBomObject.SolidWorksPersistableMasterId
            End If
        End Select

        bomObject.Property.Add(oProp)
      End If
    Next
    Return bomObject
  End Function

  ''' <summary>
  ''' Returns the first row of dt whose field equals guid, or Nothing. The value goes into the
  ''' filter unescaped and in quotes, so the column is compared as text.
  ''' </summary>
  Private Function GetDataRow(guid As String, field As String, dt As DataTable) As DataRow
    Dim dr As DataRow = Nothing
    Dim dv As DataView

    dv = New DataView(dt)
    dv.RowFilter = String.Format("{0}='{1}'", field, guid)
    If dv.Count > 0 Then
      dr = dv(0).Row
    End If
    dv = Nothing
    Return dr
  End Function

#End Region

End Class
