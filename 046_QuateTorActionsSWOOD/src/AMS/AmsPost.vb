' Builds an AMS transaction XML from the MetaData and ParentChild rows stored for one DPS task and
' writes it to the export file. Run validates the configured inputs and loads both tables by task
' GUID. It joins them into MetaDataParentChild pairs and walks the tree from each project row down
' through position rows and nested part rows. ExportDocument fills one documentType per row:
' FillElementByProperty sets the reflected element properties, ExportAttribute fills the attribute
' lists, and ExportAdditionalLines adds the surface, core, covering and edge sub-documents. The
' StdXmlAms definition, built from the control file and node, decides which columns feed which
' element.
Imports QuateTor.Interfaces
Imports System.ComponentModel
Imports QuateTor.Actions.SWOOD.ERP
Imports System.Globalization
Imports QuateTor.Actions.SWOOD.AMS.PDM

Namespace AMS
''' <summary>
''' Action registered in the export/post category; Run is its single entry point, and every setting
''' is a plain property resolved against the run context at execution time.
''' </summary>
<Action("{043A3125-2253-4A96-BE63-E01DDD3EA6EC}", Name:="AmsPostprocessor",
        Title:="AmsPostprocessor_Title",
        Description:="AmsPostprocessor_Description",
        Category:="Global_Category_SwoodExportPost", Position:=3,
        AllowSubAction:=False, UseTimeout:=False)>
Public Class AmsPost
	Implements IAction

#Region "Properties"

	''' <summary>
	''' Task identifier; Run resolves the default placeholder through context.Variable before using
	''' it in the SQL filter.
	''' </summary>
	<CategoryOrderAttribute("Global_Category_Input", 1)>
  <DisplayName("Global_DpsTaksId_DisplayName")>
  <Description("Global_DpsTaksId_Import_Description")>
  <PropertyOrderAttribute(1)>
  <Required>
  <Variable(False)>
  Public Property DpsTaskId() As String = "%GUID%"

	''' <summary>
	''' Control file path; Run resolves it, completes it to a full path and hands it with XmlNode to
	''' StdXmlAms.
	''' </summary>
	<CategoryOrderAttribute("Global_Category_Input", 1)>
  <DisplayName("Global_XmlControlFile_DisplayName")>
  <Description("Global_XmlControlFile_Description")>
  <PropertyOrderAttribute(2)>
  <Required>
  <File(QuateTor.Interfaces.FileAttribute.FileDialog.Open, "Global_XmlControlFile_DialogTitle", "Global_XmlControlFile_DialogFilter")>
  <SyntaxEditor(SyntaxEditorAttribute.SyntaxType.Xml, SyntaxEditorAttribute.IoType.Input, False, "Global_XmlControlFile_DisplayName", "Global_XmlControlFile_DialogTitle", "Global_XmlControlFile_DialogFilter")>
  <Variable(False)>
  Public Property XmlFile() As String = "OW.xml"

	<CategoryOrderAttribute("Global_Category_Input", 1)>
  <DisplayName("Global_XmlNode_DisplayName")>
  <Description("Global_XmlNode_Description")>
  <PropertyOrderAttribute(3)>
  <Required>
  <Variable(False)>
  Public Property XmlNode() As String = "AMS"  'Nur Zeichen oder Zahlen

#End Region


#Region "Db Properties"

  ''' <summary>
  ''' Name of a run variable, not its value: Run fetches that variable with context.Variable.Get and
  ''' expects a Dictionary(Of String, Object) that SqlUtil.CheckDatasource accepts.
  ''' </summary>
  <CategoryOrderAttribute("Global_Category_Datasource", 2)>
  <DisplayName("Global_Datasource_DisplayName")>
  <Description("Global_Datasource_Description")>
  <DefaultValue("Global_Datasource_DefaultValue")>
  <PropertyOrderAttribute(1)>
  <Required()>
  <Variable(True)>
  Public Property Datasource() As String = My.Resources.Language.Global_Datasource_DefaultValue

#End Region


  ''' <summary>
  ''' Target path of the generated XML; the empty default is rejected in Run after resolution.
  ''' </summary>
  <CategoryOrderAttribute("Global_Category_Output", 3)>
  <DisplayName("AmsPostprocessor_ExportFile_DisplayName")>
  <Description("AmsPostprocessor_ExportFile_Description")>
  <PropertyOrderAttribute(1)>
  <Variable(False)>
  <Required()>
  Public Property ExportFile() As String = ""


  ''' <summary>
  ''' Checks run in the order task id, control file, control node, export file, data source, and any
  ''' failure throws ApplicationException with a localized message before the database is read.
  ''' </summary>
  Sub Run(context As QuateTor.Interfaces.IRunContext, options As QuateTor.Interfaces.IRunOptions) Implements QuateTor.Interfaces.IAction.Run
    If String.IsNullOrEmpty(Me.DpsTaskId) Then
      Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDpsTaksId)
    End If
    Dim taskId As String = context.Variable.Resolve(Me.DpsTaskId)

    ' XML-Kontrolldatei
    Dim xmlFilePath As String = context.PathCompletion(context.Variable.Resolve(Me.XmlFile))
    ' Both the raw setting and the resolved path are checked, each with its own message: one for
    ' an empty setting, one for a variable that resolved to nothing.
    If String.IsNullOrEmpty(Me.XmlFile) Then
      Throw New ApplicationException(My.Resources.Language.Global_Msg_XmlControlFileMustBeSubmitted)
    End If
    If String.IsNullOrEmpty(xmlFilePath) Then
      Throw New ApplicationException(My.Resources.Language.Global_Msg_NoXmlControlFileInVariable)
    End If

    ' XML-Kontrollknoten
    Dim controlNode As String = context.Variable.Resolve(Me.XmlNode)
    If String.IsNullOrEmpty(controlNode) Then
      Throw New ApplicationException(My.Resources.Language.Global_Msg_XmlControlNodeMustBeSubmitted)
    End If

    ' Exportdatei
    Dim exportPath As String = context.PathCompletion(context.Variable.Resolve(Me.ExportFile))
    If String.IsNullOrEmpty(exportPath) Then
      Throw New ApplicationException(My.Resources.Language.Global_Msg_ExportFileMustBeSubmitted)
    End If

    ' Datenquelle prüfen
    Dim sqlDs As Dictionary(Of String, Object) = Nothing
    ' CType throws InvalidCastException if the variable holds another type; Nothing falls through
    ' to the check below.
    sqlDs = CType(context.Variable.Get(Me.Datasource), Dictionary(Of String, Object))
    If sqlDs Is Nothing OrElse Not SqlUtil.CheckDatasource(sqlDs) Then
      Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Me.Datasource))
    End If
    Dim sql = New SqlUtil(sqlDs)

    ' Neue Std-XML anlegen
    Dim erp = New StdXmlAms(xmlFilePath, controlNode)
    ' The task id is embedded as an SQL string literal, so single quotes are doubled (ab'c becomes
    ' 'ab''c'), and a Nothing id becomes an empty literal.
    Dim sqlTaskId As String = If(taskId, "").Replace("'", "''")
    Dim metaData = sql.Read($"SELECT * FROM MetaData WHERE GUID='{sqlTaskId}'", False)
    Dim parentChild = sql.Read($"SELECT * FROM ParentChild WHERE GUID='{sqlTaskId}'", False)
    ' Passes both tables to the definition so it can check their columns before the tree is built.
    erp.CheckColumnsExistsForPre(metaData, parentChild)

    ' One transaction holds all documents; its document list is created only when the first
    ' project row is met, so with no project rows the file is saved without one.
    Dim xml As New xmlType()
    xml.transactions = New transactionsType()
    xml.transactions.transaction = New transactionType()

    ' Each ParentChild row is paired with the MetaData row of the same GUID whose DPSGUID equals
    ' its child id; rows without such a partner are dropped, and every later lookup searches only
    ' this list.
    Dim listMdpc As List(Of StdXml.MetaDataParentChild) =
      (From pc As DataRow In parentChild.Rows
       Join md As DataRow In metaData.Rows On pc("GUID") Equals md("GUID") And pc("DPSGUIDChild") Equals md("DPSGUID")
       Select New StdXml.MetaDataParentChild(md, pc)).ToList()

    For Each mdpcMain As StdXml.MetaDataParentChild In (From mdpc In listMdpc Where String.Equals(mdpc.pc(erp.ParentChild.Zeilentyp.Field).ToString, erp.ZeilentypProjektdaten, StringComparison.OrdinalIgnoreCase)).ToList
      xml.transactions.transaction.type = "wf_export_document_attributes"
      If xml.transactions.transaction.document Is Nothing Then xml.transactions.transaction.document = New List(Of documentType)

      ' When the project row's SWX file-type value is "1", the project gets no document of its own
      ' and its position rows become top-level documents; otherwise they are nested as references
      ' of the project document.
      Dim b_IsDateitypSwx As Boolean = mdpcMain(erp.MetaData.DateitypSwx, "").Equals("1")

      Dim teil As documentType = New documentType() ' New Teil
      If Not b_IsDateitypSwx Then
        If teil.configuration.references Is Nothing Then
          teil.configuration.references = New List(Of documentType)
        End If
        ExportDocument(listMdpc, mdpcMain, erp, teil)
        xml.transactions.transaction.document.Add(teil)
      End If 'IsDateiTypSwx = 1 => Teile werden beim Hauptprozess nicht vergeben

      ' Position rows whose parent is this project's child id, ordered by Val of the position
      ' number: "2" sorts before "10", and a number not starting with digits reads as 0 and comes
      ' first.
      For Each altTeil As StdXml.MetaDataParentChild In (From mdpc2 In listMdpc Where String.Equals(mdpc2.pc(erp.ParentChild.Zeilentyp.Field).ToString, erp.ZeilentypPositionsdaten, StringComparison.OrdinalIgnoreCase) AndAlso mdpc2.pc("DPSGUIDParent").ToString.Equals(mdpcMain.pc("DPSGUIDChild"))).OrderBy(Function(mdpc2) Val(mdpc2.pc(erp.ParentChild.PositionPosNr.Field))).ToList
        Dim newTeil As documentType = New documentType()
        If b_IsDateitypSwx Then
          xml.transactions.transaction.document.Add(newTeil)
        Else
          teil.configuration.references.Add(newTeil)
        End If
        ExportDocument(listMdpc, altTeil, erp, newTeil)
        ExportTeileRecursiv(listMdpc, altTeil.DpsGuid, erp, newTeil)
      Next
    Next

    xml.Save(exportPath)
  End Sub

  ''' <summary>
  ''' Attaches every part row whose parent id equals dpsguid as a reference of doc, sorted with
  ''' StdPost.TeileSort, and descends depth-first through each part's own child id until a part has
  ''' no children.
  ''' </summary>
  Private Sub ExportTeileRecursiv(ByVal mdpcList As List(Of StdXml.MetaDataParentChild), ByVal dpsguid As String, ByVal erp As StdXmlAms, ByVal doc As documentType)
    Dim teile As List(Of StdXml.MetaDataParentChild) = mdpcList.Where(Function(mdpc) mdpc.pc(erp.ParentChild.Zeilentyp.Field).ToString.Equals(erp.ZeilentypTeiledaten, StringComparison.OrdinalIgnoreCase) AndAlso mdpc.pc("DPSGUIDParent").ToString.Equals(dpsguid)).ToList
    If teile.Count > 0 Then
      teile.Sort(New StdPost.TeileSort(erp))
      For Each renamingRow In teile
        Dim newTeil As documentType = New documentType()
        If doc.configuration.references Is Nothing Then
          doc.configuration.references = New List(Of documentType)
        End If
        doc.configuration.references.Add(newTeil)
        ' Attribute von ZeilentypTeiledaten in Teil-Element übertragen
        ExportDocument(mdpcList, renamingRow, erp, newTeil)
        ' also suche Rekursiv nach weiteren ZeilentypTeiledaten, deren DpsGuidParent = DpsGuidChild
        ExportTeileRecursiv(mdpcList, renamingRow.pc("DPSGUIDChild").ToString(), erp, newTeil)
      Next
    End If
    ' ExportDocument always leaves a references list on doc; if neither parts nor additional lines
    ' were added, the empty list is reset to Nothing.
    If doc.configuration.references IsNot Nothing AndAlso doc.configuration.references.Count = 0 Then doc.configuration.references = Nothing
  End Sub

  ''' <summary>
  ''' Fills one document from one row pair in this order: element properties from the Document
  ''' parameters, configuration properties from the Configuration parameters, the attribute list,
  ''' then the additional-line sub-documents. The configuration and attribute list are created first
  ''' because the later steps write into them.
  ''' </summary>
  Private Sub ExportDocument(ByVal mdpcList As List(Of StdXml.MetaDataParentChild),
                             ByVal mdpc As StdXml.MetaDataParentChild,
                             ByVal erp As StdXmlAms,
                             ByVal doc As documentType)

    If doc.configuration Is Nothing Then doc.configuration = New configurationType()
    If doc.configuration.attribute Is Nothing Then doc.configuration.attribute = New List(Of attributeType)

    FillElementByProperty(doc, mdpcList, mdpc, erp.Document, erp)
    FillElementByProperty(doc.configuration, mdpcList, mdpc, erp.Configuration, erp)
    ExportAttribute(mdpcList, mdpc, erp, erp.Attribute, doc.configuration.attribute)
    ExportAdditionalLines(mdpcList, mdpc, erp, doc)
  End Sub

  ''' <summary>
  ''' Adds one attribute per parameter of typeErp, in the definition's order; a value of Nothing is
  ''' skipped while an empty string is still written. The last argument tells GetValueByParameter
  ''' whether the parameter names a column.
  ''' </summary>
  Private Sub ExportAttribute(ByVal mdpcList As List(Of StdXml.MetaDataParentChild), ByVal mdpc As StdXml.MetaDataParentChild, ByVal erp As StdXmlAms, ByVal typeErp As IXmlType, ByVal attributes As List(Of attributeType), Optional ByVal mdpcMain As StdXml.MetaDataParentChild = Nothing)
    For Each param As IXmlParameter In typeErp.Parameter
      Dim att = New attributeType With {
        .name = param.Name,
        .value = StdPost.GetValueByParameter(mdpcList, mdpc, param, erp, mdpcMain, Not String.IsNullOrEmpty(param.Field))
      }
      If att.value IsNot Nothing Then attributes.Add(att)
    Next
  End Sub

  ''' <summary>
  ''' Each call covers one material group and maps a child row's line-type id to a pdmweid prefix,
  ''' e.g. a covering child with id "bottom" becomes a sub-document whose pdmweid is "BU_" followed
  ''' by the parent's pdmweid.
  ''' </summary>
  Private Sub ExportAdditionalLines(ByVal mdpcList As List(Of StdXml.MetaDataParentChild), ByVal mdpc As StdXml.MetaDataParentChild, ByVal erp As StdXmlAms, ByVal doc As documentType)
    If doc.configuration.references Is Nothing Then doc.configuration.references = New List(Of documentType)
    ExportAdditionalLinesRows(mdpcList, mdpc, erp, doc, erp.OberflaecheString, erp.OberflaecheNumber, New Dictionary(Of String, String) From {{"TOP", "OO_"}, {"BOTTOM", "OU_"}})
    ExportAdditionalLinesRows(mdpcList, mdpc, erp, doc, erp.TraegermaterialString, erp.TraegermaterialNumber, New Dictionary(Of String, String) From {{"CORE", "TM_"}})
    ExportAdditionalLinesRows(mdpcList, mdpc, erp, doc, erp.BelagString, erp.BelagNumber, New Dictionary(Of String, String) From {{"TOP", "BO_"}, {"BOTTOM", "BU_"}})
    ExportAdditionalLinesRows(mdpcList, mdpc, erp, doc, erp.KanteString, erp.KanteNumber, New Dictionary(Of String, String) From {{"L", "KL_"}, {"R", "KR_"}, {"F", "KV_"}, {"B", "KH_"}})
  End Sub

  ''' <summary>
  ''' Child rows whose upper-cased line-type id is not a key of lst are ignored. The sub-document's
  ''' document and configuration properties come from the parent row mdpc, while its attributes come
  ''' from the child row.
  ''' </summary>
  Private Sub ExportAdditionalLinesRows(ByVal mdpcList As List(Of StdXml.MetaDataParentChild), ByVal mdpc As StdXml.MetaDataParentChild, ByVal erp As StdXmlAms, ByVal doc As documentType, ByVal paramString As IXmlType, ByVal paramNumber As IXmlType, ByVal lst As Dictionary(Of String, String))
    For Each mdpcChild In StdPost.GetChildRows(mdpcList, mdpc, paramString, erp, False)
      Dim ztypId = mdpcChild.md(erp.MetaData.ZeilentypId.Field).ToString.ToUpper
      If lst.Keys.Contains(ztypId) Then
        Dim doc2 As documentType = New documentType()
        FillElementByProperty(Of documentType)(doc2, mdpcList, mdpc, erp.Document, erp)
        doc.configuration.references.Add(doc2)
        If doc2.configuration Is Nothing Then doc2.configuration = New configurationType()
        If doc2.configuration.attribute Is Nothing Then doc2.configuration.attribute = New List(Of attributeType)
        FillElementByProperty(Of configurationType)(doc2.configuration, mdpcList, mdpc, erp.Configuration, erp)
        ' Overwrites the pdmweid just filled into doc2, using the parent's pdmweid that
        ' ExportDocument set before calling ExportAdditionalLines.
        doc2.pdmweid = lst(ztypId) & doc.pdmweid
        'IsNumeric liefert auch true, wenn momentan ein Beistrich-Komma statt des aktuellen Dezimaltrennzeichens in Format vorhanden
        'z.B. bei Format '.' erscheint eine Zahl 21,5 als Nicht-Zahl, bei Format ',' erscheint 21.5 als Nicht-Zahl
        If IsNumeric(mdpcChild.md(erp.MetaData.Artikel.Field).ToString) Then
          ' An Artikel value that reads as numeric selects the Number parameter set; anything else
          ' selects the String set.
          ExportAttribute(mdpcList, mdpcChild, erp, paramNumber, doc2.configuration.attribute)
        Else
          ExportAttribute(mdpcList, mdpcChild, erp, paramString, doc2.configuration.attribute)
        End If
      End If
    Next
  End Sub

  ''' <summary>
  ''' For every writable property of element, looks up the definition parameter with the same name
  ''' and writes its value converted to the property's type; properties without a matching parameter
  ''' keep their value.
  ''' </summary>
  Friend Sub FillElementByProperty(Of Telement)(ByVal element As Telement, ByVal mdpcList As List(Of StdXml.MetaDataParentChild), ByVal mdpc As StdXml.MetaDataParentChild, ByVal typeErp As IXmlType, ByVal erp As StdXmlAms)
    For Each pi As Reflection.PropertyInfo In element.GetType().GetProperties()
      If pi.CanWrite Then
        Dim param As IXmlParameter = typeErp.GetParameterByName(pi.Name)
        If param IsNot Nothing Then
          Dim value As String = StdPost.GetValueByParameter(mdpcList, mdpc, param, erp, Nothing, Not String.IsNullOrEmpty(param.Field))
          If pi.PropertyType.IsEnum Then
            ' Enum names match case-insensitively.
            pi.SetValue(element, [Enum].Parse(pi.PropertyType.UnderlyingSystemType, value, True), Nothing)
          ElseIf pi.PropertyType.GetInterfaces.Contains(GetType(ICollection)) Then
            If Not String.IsNullOrEmpty(value) Then
              Dim collection = pi.GetValue(element, Nothing)
              ' Only string lists are filled: the value is split on single spaces and blank pieces
              ' are dropped, so "A  B" gives A and B. For other element types the existing
              ' collection is written back unchanged. collection is typed Object, so Add is bound
              ' at run time.
              If pi.PropertyType.GetGenericArguments()(0) Is GetType(String) Then
                For Each item In Split(value.Trim, " ")
                  If collection Is Nothing Then collection = New List(Of String)()
                  If Not String.IsNullOrEmpty(item.Trim) Then
                    collection.Add(item)
                  End If
                Next
              End If
              If collection IsNot Nothing Then
                pi.SetValue(element, collection, Nothing)
              End If
            End If
          ElseIf Not pi.PropertyType.GetInterfaces.Contains(GetType(ICollection)) Then
            ' Non-string properties keep their value when the text is empty, while string
            ' properties are always written, with Nothing staying Nothing.
            If Not String.IsNullOrEmpty(value) OrElse pi.PropertyType Is GetType(String) Then
              pi.SetValue(element, If(value Is Nothing, Nothing, ConvertToPropType(value, pi.PropertyType)), Nothing)
            End If
          End If
        End If
      End If
    Next
  End Sub

  ''' <summary>
  ''' Converts text to the target type with the invariant culture after unwrapping Nullable, so
  ''' "21.5" becomes 21.5 for a Double? property whatever the current decimal separator. Nothing or
  ''' DBNull gives Nothing for nullable types, and Nothing on a non-nullable type throws.
  ''' </summary>
  Private Function ConvertToPropType(ByVal value As Object, ByVal type As Type) As Object
    Dim returnValue As Object = Nothing
    If type Is Nothing Then
      Return returnValue
    Else
      Dim underlyingType As Type = Nullable.GetUnderlyingType(type)
      Dim isNullable As Boolean = Not underlyingType Is Nothing
      If underlyingType Is Nothing Then
        underlyingType = type
      End If
      If ((value Is Nothing) AndAlso (isNullable = False)) Then
        Throw New Exception("Can't attrib null on non nullable. ")
      End If
      returnValue = If(value Is Nothing OrElse Convert.IsDBNull(value), Nothing, Convert.ChangeType(value, underlyingType, CultureInfo.InvariantCulture))
      Return returnValue
    End If
  End Function

End Class
End Namespace
