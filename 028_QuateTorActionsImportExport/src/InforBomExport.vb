' Exports one task's bill of materials from a SQL datasource as an indented XML request file. Run
' resolves the task id, the datasource dictionary and the output path, then loads two alias sets
' that map XML element names to columns of the MetaData and ParentChild tables. It checks the
' required keys, reads both tables filtered by the task GUID, and picks a top assembly: a parent
' that never occurs as a child. It writes the head key for that assembly and one BOMPositions
' element per direct child link. If MetaData has no rows for the task, it logs and returns without
' writing a file.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Xml
Imports QuateTor.Interfaces

<ActionAttribute("{2F076D82-1F69-42DA-AA3E-9AC2EC66F23C}", Name:="InforBomExport", Title:="InforBomExport_Title", Description:="InforBomExport_Description", Category:="Global_Category_XmlExport", Position:=11, AllowSubAction:=False, UseTimeout:=False)>
Public Class InforBomExport
	Implements IAction

	#Region "Meta and ParentChild"
	''' <summary>
	''' Alias name whose mapped MetaData column supplies the BOMHead key; it is also the default
	''' MetaDataAlias text.
	''' </summary>
	Const CMetaDataAliasList As String = "BOMHead.Keys.Item"
	ReadOnly _metaDataRequired As New List(Of String) From {CMetaDataAliasList}

	''' <summary>
	''' Default alias text for ParentChild, one name per line; only the first name is enforced
	''' through _parentChildRequired, the rest become optional position elements.
	''' </summary>
	Const CParentChildAliasList As String = "BOMPositions.Keys.Item" & vbNewLine &
	                                        "PosNumber" & vbNewLine &
	                                        "Quantity" & vbNewLine &
	                                        "QuantityUnit" & vbNewLine &
	                                        "PDMItemID" & vbNewLine &
	                                        "LinkID"
	ReadOnly _parentChildRequired As New List(Of String) From {"BOMPositions.Keys.Item"}
	#End Region

	#Region "Properties"
	<CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Bottom),
	  DisplayName("Global_DpsTaskId_DisplayName"),
	  Description("Global_DpsTaskId_Description"),
	  PropertyOrder(1),
	  Variable(False),
	  Required>
	Public Property DpsTaskId As String = ""

	<CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Bottom),
	  DisplayName("Global_UseAliasSets_DisplayName"),
	  Description("Global_UseAliasSets_Description"),
	  PropertyOrder(2)>
	Public Property UseAliasSets As Boolean = False

	<CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Bottom),
	  DisplayName("Global_MetaDataAlias_DisplayName"),
	  Description("Global_MetaDataAlias_Description"),
	  Editor(GetType(MultilineStringEditor), GetType(Drawing.Design.UITypeEditor)),
	  PropertyOrder(3),
	  Variable(False)>
	Public Property MetaDataAlias As String = CMetaDataAliasList

	<CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Bottom),
	  DisplayName("Global_ParentChildAlias_DisplayName"),
	  Description("Global_ParentChildAlias_Description"),
	  Editor(GetType(MultilineStringEditor), GetType(Drawing.Design.UITypeEditor)),
	  PropertyOrder(4),
	  Variable(False)>
	Public Property ParentChildAlias As String = CParentChildAliasList

	<CategoryOrder("Global_Category_Datasource", CategoryOrderAttribute.CategoryPosition.Datasource),
	  DisplayName("Global_Datasource_DisplayName"),
	  Description("Global_Datasource_Description"),
	  DefaultValue("Global_Datasource_DefaultValue"),
	  PropertyOrder(1),
	  Variable(True),
	  Required>
	Public Property Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue

	<CategoryOrder("Global_Category_FileOutput", CategoryOrderAttribute.CategoryPosition.FileOutput),
	  DisplayName("Global_XmlFile_DisplayName"),
	  Description("Global_XmlFile_Description"),
	  PropertyOrder(1),
	  Required,
	  Variable(False)>
	Public Property XmlFile As String = ""
	#End Region

	Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
		' The three inputs are checked in order (task id, datasource, file path) and each failure
		' throws before the Try, so these errors are not rewrapped.
		Dim sDpsTaskId As String = context.Variable.Resolve(DpsTaskId)
		If String.IsNullOrEmpty(sDpsTaskId) Then _
		Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDpsTaskId)

		Dim datasourceValue As Dictionary(Of String, Object) = Nothing
		datasourceValue = context.Variable.Get(Datasource)
		If (datasourceValue Is Nothing) OrElse (Not SqlUtil.CheckDatasource(datasourceValue)) Then _
			Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Datasource))

		' Variables are resolved first, then PathCompletion turns the result into the full output
		' file name.
		Dim fileFullName As String = context.PathCompletion(context.Variable.Resolve(XmlFile))
		If String.IsNullOrEmpty(fileFullName) Then _
			Throw New ApplicationException(My.Resources.Language.Global_Msg_XmlFileIsEmpty)

		Try
			Dim sqlHelper As New SqlUtil(datasourceValue)

			Dim tableMetaDataAlias As AliasSetsUtil.AliasSet = Nothing
			' Any other result is taken as success and leaves tableMetaDataAlias filled for the
			' column checks below.
			Select Case AliasSetsUtil.GetAliasSet(context, UseAliasSets, MetaDataAlias, tableMetaDataAlias)
				Case AliasSetsUtil.Result.NoAliasSet
					Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)
				Case AliasSetsUtil.Result.NoAlias
					Throw New ApplicationException(My.Resources.Language.Global_Msg_AliasSetNotFoundForMetaData)
				Case AliasSetsUtil.Result.AliasSetNotFound
					Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_AliasSetNameNotFoundForMetaData, Split(MetaDataAlias, vbNewLine).First))
			End Select
			Dim tableParentChildAlias As AliasSetsUtil.AliasSet = Nothing
			Select Case AliasSetsUtil.GetAliasSet(context, UseAliasSets, ParentChildAlias, tableParentChildAlias)
				Case AliasSetsUtil.Result.NoAliasSet
					Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)
				Case AliasSetsUtil.Result.NoAlias
					Throw New ApplicationException(My.Resources.Language.Global_Msg_AliasSetNotFoundForParentChild)
				Case AliasSetsUtil.Result.AliasSetNotFound
					Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_AliasSetNameNotFoundForParentChild, Split(ParentChildAlias, vbNewLine).First))
			End Select

			' Shared by both checks; it is still empty at the ParentChild check because the
			' MetaData check throws whenever it gained an entry.
			Dim notSetColumns As New List(Of String)

			For Each requiredColumn In _metaDataRequired
				If (tableMetaDataAlias.Contains(requiredColumn) = False) Then _
					notSetColumns.Add(requiredColumn)
			Next
			If (notSetColumns.Count > 0) Then _
				Throw New ApplicationException(String.Format(My.Resources.Language.Gloabl_Msg_ColumnNotExistsInMetaData, Join(notSetColumns.ToArray, ", ")))
			For Each requiredColumn In _parentChildRequired
				If (tableParentChildAlias.Contains(requiredColumn) = False) Then _
					notSetColumns.Add(requiredColumn)
			Next
			If (notSetColumns.Count > 0) Then _
				Throw New ApplicationException(String.Format(My.Resources.Language.Gloabl_Msg_ColumnNotExistsInParentChild, Join(notSetColumns.ToArray, ", ")))

			' Single quotes are doubled so the task id can sit inside the quoted SQL literal, e.g.
			' O'Neil becomes O''Neil.
			Dim sqlDpsTaskId As String = sDpsTaskId.Replace("'", "''")
			Dim tableMetaData As DataTable = sqlHelper.Read(String.Format("SELECT * FROM MetaData WHERE {0}='{1}'", "GUID", sqlDpsTaskId), False)
			' Reused in the position loop, where its RowFilter is reset per child to find that
			' child's MetaData row.
			Dim viewMetaData As New DataView(tableMetaData)
			Dim tableParentChild As DataTable = sqlHelper.Read(String.Format("SELECT * FROM ParentChild WHERE {0}='{1}'", "GUID", sqlDpsTaskId), False)

			' Checked only after both reads, so ParentChild is queried even when the export then
			' stops with an info log.
			If (tableMetaData.Rows.Count = 0) Then
				context.Log(IRunContext.LogLevel.Info, My.Resources.Language.Global_Msg_NoData)
				Exit Sub
			End If

			Dim guidList = New List(Of String)()
			Dim dpsGuid As String

			' With no links, the BOM is just the first MetaData row's assembly and no positions
			' are written.
			If (tableParentChild.Rows.Count = 0) Then
				' Use the guid of the first row in metadata
				guidList.Add(tableMetaData.Rows(0)("DPSGUID"))
			Else
				' Use every unique DPSGUIDParent in ParentChild table that is no child itself
				For Each parentGuid In (From r As DataRow In tableParentChild.Rows
				                        Where Not (From r2 As DataRow In tableParentChild.Rows
				                                   Select r2("DPSGUIDChild")).Contains(r("DPSGUIDParent"))
				                        Select r("DPSGUIDParent")).Distinct.ToList
					' Roots are parents not listed as any child: links A→B and B→C give children
					' {B, C}, so only A qualifies; a pure cycle such as A→B, B→A leaves the list
					' empty and throws.
					If parentGuid IsNot Nothing Then
						guidList.Add(CStr(parentGuid))
					End If
				Next
				If (guidList.Count = 0) Then _
					Throw New ApplicationException(My.Resources.Language.TruTopsFabMasterDataExport_Msg_NoMainAssembly)
			End If
			' When several roots exist, only the first is exported.
			dpsGuid = guidList.First
			Dim drLastAssembly As DataRow
			drLastAssembly = (From dr As DataRow In tableMetaData.Rows
			                  Where dr("DPSGUID") = dpsGuid
			                  Select dr).FirstOrDefault
			' The chosen root must also have its own MetaData row, otherwise its head key cannot
			' be read.
			If (drLastAssembly Is Nothing) Then _
				Throw New ApplicationException(My.Resources.Language.TruTopsFabMasterDataExport_Msg_NoMainAssembly)

			Dim namespaceUri As String = "http://www.infor.com/BizTalkSchema"

			Dim newXml As New XmlDocument
			newXml.CreateXmlDeclaration("1.0", "UTF-8", Nothing)

			Dim elmPLM_ReceiveRequest As XmlElement = newXml.CreateElement("PLM_ReceiveRequest", namespaceUri)
			newXml.AppendChild(elmPLM_ReceiveRequest)

			Dim elmRequestID As XmlElement = newXml.CreateElement("RequestID", namespaceUri)
			elmRequestID.InnerText = sDpsTaskId
			elmPLM_ReceiveRequest.AppendChild(elmRequestID)

			Dim elmData As XmlElement = newXml.CreateElement("Data", namespaceUri)
			elmPLM_ReceiveRequest.AppendChild(elmData)

			Dim elmBOM As XmlElement = newXml.CreateElement("BOM", namespaceUri)
			elmData.AppendChild(elmBOM)

			Dim elmAction As XmlElement = newXml.CreateElement("Action", namespaceUri)
			elmAction.InnerText = "Save"
			elmBOM.AppendChild(elmAction)

			Dim elmBomHead As XmlElement = newXml.CreateElement("BOMHead", namespaceUri)
			elmBOM.AppendChild(elmBomHead)

			Dim elmKeys As XmlElement = newXml.CreateElement("Keys", namespaceUri)
			elmBomHead.AppendChild(elmKeys)

			Dim elmBomHeadKeysItem As XmlElement = newXml.CreateElement("Item", namespaceUri)
			' The alias set maps the head alias name to a MetaData column, whose value in the root
			' assembly's row becomes the BOMHead key.
			elmBomHeadKeysItem.InnerText = drLastAssembly(tableMetaDataAlias.Attribute(CMetaDataAliasList)).ToString()
			elmKeys.AppendChild(elmBomHeadKeysItem)

			' Loop through the child rows of the main assembly in ParentChild table
			For Each drParentChildAssembly As DataRow In (From row As DataRow In tableParentChild.Rows
			                                              Where row("DPSGUIDParent") = dpsGuid)

				' Find the metadata row of the child
				Dim drChild As DataRow = Nothing
				' Looks up the child's MetaData row; when none matches, drChild stays Nothing and
				' only ParentChild-sourced columns are written for this position.
				viewMetaData.RowFilter = String.Format("{0}='{1}'", "DPSGUID", drParentChildAssembly("DPSGUIDChild"))
				If (viewMetaData.Count > 0) Then
					drChild = viewMetaData(0).Row
				End If

				' Create a new "BOMPositions" element
				Dim elmBOMPositions As XmlElement = newXml.CreateElement("BOMPositions", namespaceUri)
				' Each direct child link of the root gets its own BOMPositions sibling under BOM,
				' after Action and BOMHead.
				elmBOM.AppendChild(elmBOMPositions)

				' Create a child element named "Keys" & append it to the new "BOMPositions" element
				Dim elmPositionKeys As XmlElement = newXml.CreateElement("Keys", namespaceUri)
				elmBOMPositions.AppendChild(elmPositionKeys)

				' Create a child element named "Item" & append it to the "Keys" element
				Dim elmPositionKeysItem As XmlElement = newXml.CreateElement("Item", namespaceUri)
				' The position key comes from the ParentChild row itself, through the required
				' first alias name.
				elmPositionKeysItem.InnerText = drParentChildAssembly(tableParentChildAlias.Attribute("BOMPositions.Keys.Item")).ToString
				elmPositionKeys.AppendChild(elmPositionKeysItem)

				' Creates a new element for each metadata column "BOMPositions.*" and each ParentChild column
				For Each positionColumn In (From n As String In tableMetaDataAlias.Names
				                            Where Not _metaDataRequired.Contains(n) AndAlso (n).StartsWith("BOMPositions.", StringComparison.OrdinalIgnoreCase)
				                            Select New With {.Name = n, .aliasSet = tableMetaDataAlias, .Row = drChild}).Union(
				                            From n As String In tableParentChildAlias.Names
				                            Where Not _parentChildRequired.Contains(n)
				                            Select New With {.Name = n, .aliasSet = tableParentChildAlias, .Row = drParentChildAssembly})
					' Skips MetaData-sourced columns when the child had no MetaData row;
					' ParentChild-sourced entries always carry the current link row.
					If positionColumn.Row IsNot Nothing Then
						Dim elementName As String = positionColumn.Name
						' Only MetaData aliases carry the prefix: BOMPositions.Description yields
						' an element named Description, while ParentChild names such as PosNumber
						' are used unchanged.
						If elementName.StartsWith("BOMPositions.", StringComparison.OrdinalIgnoreCase) Then
							elementName = positionColumn.Name.Substring("BOMPositions.".Length)
						End If
						Dim elmPositionColumn As XmlElement = newXml.CreateElement(elementName, namespaceUri)
						' The alias set of the entry's own source maps its name to the column read
						' from that entry's row.
						Dim columnValue As String = positionColumn.Row(positionColumn.aliasSet.Attribute(positionColumn.Name)).ToString
						If String.IsNullOrEmpty(columnValue) Then
							' An empty value is written as a self-closing element instead of an
							' element with empty text.
							elmPositionColumn.IsEmpty = True
						Else
							elmPositionColumn.InnerText = columnValue
						End If
						' Append the new element to the "BOMPositions" element
						elmBOMPositions.AppendChild(elmPositionColumn)
					End If
				Next

			Next

			' Use XMLWriter to save "newXml" var to path+filename var
			Dim xmlSettings As New XmlWriterSettings With {
	    .Indent = True,
	    .IndentChars = (vbTab),
	    .OmitXmlDeclaration = False
			}

			' Indented with tabs, and the writer emits the XML declaration because
			' OmitXmlDeclaration is False.
			Using xmlWriter As XmlWriter = XmlWriter.Create(fileFullName, xmlSettings)
				newXml.Save(xmlWriter)
			End Using


		Catch ex As Exception
			' Every failure inside the Try, including the ApplicationExceptions thrown above, is
			' rewrapped so only its message is kept in the formatted text.
			Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_Error, ex.Message))
		End Try

	End Sub

End Class
