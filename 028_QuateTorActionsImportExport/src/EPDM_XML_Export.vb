' Exports bill-of-material XML files from two SQL tables. One is a metadata table whose rows are
' found by DPSGUID; the other is a parent-child table that links DPSGUIDParent to DPSGUIDChild.
' Run resolves and validates the settings and confirms that a matching metadata row exists. It
' then calls CreateXML for each selected component, which collects that component's parent-child
' rows into a dictionary keyed by DPSGUID. WriteBomXML turns each collected entry into one file,
' filling the XML classes by reflection and matching property names to column names through
' GetValueMetaDataTable.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Reflection
Imports System.ComponentModel
Imports System.Linq
Imports QuateTor.Actions.Import_Export.EPDM
Imports QuateTor.Interfaces

''' <seealso cref="Global.QuateTor.Interfaces.IAction"/>
<ActionAttribute("{56820F68-1323-4A4F-8970-FE9746030C08}", Name:="EPDM_XML_Export", Title:="EPDM_XML_EXPORT_TITLE", Description:="EPDM_XML_EXPORT_DESCRIPTION", Category:="Global_Category_XmlExport", Position:=1, AllowSubAction:=False, UseTimeout:=True)>
<Obsolete("Use PdmpXmlExport instead")>
Public Class EPDM_XML_Export
	Implements IAction

#Region "Properties"

	<CategoryOrderAttribute("Global_Category_Input_Sql", CategoryOrderAttribute.CategoryPosition.Item1),
	DisplayName("GLOBAL_XML_SQLSERVER"),
	Description("GLOBAL_XML_SQLSERVER_DESCRIPTION"),
	PropertyOrderAttribute(1),
	Required,
	Variable(False)>
	Public Property SQLServer As String = "(localdb)\MSSQLLocalDB"


	<CategoryOrderAttribute("Global_Category_Input_Sql", CategoryOrderAttribute.CategoryPosition.Item1),
	DisplayName("GLOBAL_XML_SQLDATABASE"),
	Description("GLOBAL_XML_SQLDATABASE_DESCRIPTION"),
	PropertyOrderAttribute(2),
	Required,
	Variable(False)>
	Public Property SQLDatabase As String = "SOLROTIATools"

	''' <summary>
	''' When True, Run skips the user and password checks, though both values are still handed to
	''' SqlUtil.
	''' </summary>
	<CategoryOrderAttribute("Global_Category_Input_Sql", CategoryOrderAttribute.CategoryPosition.Item1),
	DisplayName("GLOBAL_XML_SQLINTEGRATEDSECURITY"),
	Description("GLOBAL_XML_SQLINTEGRATEDSECURITY_DESCRIPTION"),
	DefaultValue(True),
	PropertyOrderAttribute(3)>
	Public Property IntegratedSecurity As Boolean = False

	<CategoryOrderAttribute("Global_Category_Input_Sql", CategoryOrderAttribute.CategoryPosition.Item1),
	DisplayName("GLOBAL_XML_SQLUSER"),
	Description("GLOBAL_XML_SQLUSER_DESCRIPTION"),
	PropertyOrderAttribute(4),
	Variable(False)>
	Public Property SQLUser As String = ""

	<CategoryOrderAttribute("Global_Category_Input_Sql", CategoryOrderAttribute.CategoryPosition.Item1),
	DisplayName("GLOBAL_XML_SQLPASSWORD"),
	Description("GLOBAL_XML_SQLPASSWORD_DESCIRPTION"),
	PropertyOrderAttribute(5),
	PasswordPropertyText(True),
	Variable(False)>
	Public Property SQLPwd As String = ""

	''' <summary>
	''' At least one of this and DPSGUID must be set; when set, it also restricts the parent-child
	''' rows and is part of every output file name.
	''' </summary>
	<CategoryOrderAttribute("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Item2),
	DisplayName("Global_SolrotiaTaskId_DisplayName"),
	Description("Global_SolrotiaTaskId_Description"),
	PropertyOrderAttribute(1),
	Variable(False)>
	Public Property GUID As String = ""

	''' <summary>
	''' Selects the starting component or components by the metadata table's DPSGUID column, alone
	''' or together with GUID.
	''' </summary>
	<CategoryOrderAttribute("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Item2),
	DisplayName("EPDM_XMLEXPORT_DPSGUID"),
	Description("GLOBAL_XMLEXPORT_DPSGUID_DESCRIPTION"),
	PropertyOrderAttribute(2),
	Variable(False)>
	Public Property DPSGUID As String = ""

	<CategoryOrderAttribute("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Item2),
	DisplayName("EPDM_XML_METADATA_TABLE"),
	Description("EPDM_XML_METADATA_TABLE_DESCRIPTION"),
	PropertyOrderAttribute(3),
	Required,
	Variable(False)>
	Public Property MetaDataTable As String = "MetaData"

	<CategoryOrderAttribute("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Item2),
	DisplayName("EPDM_XML_PARENTCHILD_TABLE"),
	Description("EPDM_XML_PARENTCHILD_TABLE_DESCRIPTION"),
	PropertyOrderAttribute(4),
	Required,
	Variable(False)>
	Public Property ParentChild As String = "ParentChild"

	''' <summary>
	''' When True, each descendant reached through the parent-child table gets its own file in
	''' addition to the starting components.
	''' </summary>
	<CategoryOrderAttribute("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Item2),
	DisplayName("EPDM_XMLEXPORT_CreateXMLForChildComponents"),
	Description("EPDM_XMLEXPORT_CreateXMLForChildComponents_DESCIRPTION"),
	DefaultValue(False),
	PropertyOrderAttribute(5)>
	Public Property CreateXMLForChildComponents As Boolean = False

	''' <summary>
	''' Names a metadata column; when set, a component's file is written only if that column holds
	''' the value 1 for it.
	''' </summary>
	<CategoryOrderAttribute("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Item2),
	DisplayName("EPDM_XMLEXPORT_EXPORTMARKER"),
	Description("EPDM_XMLEXPORT_EXPORTMARKER_DESCIRPTION"),
	PropertyOrderAttribute(6),
	Variable(False)>
	Public Property ExportMarker As String = ""

	''' <summary>
	''' Folder for the generated files; it is created, parents included, when it does not exist.
	''' </summary>
	<CategoryOrderAttribute("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Item3),
	DisplayName("EPDM_XML_OUTPUT_FILE"),
	Description("EPDM_XML_OUTPUT_FILE_DESCRIPTION"),
	PropertyOrderAttribute(1),
	Required,
	Variable(False)>
	Public Property XMLDirectory As String = ""

#End Region

	''' <summary>
	''' Runs validation, the existence check, collection and writing in that order; any failure is
	''' logged at level 5 with full detail and rethrown as an ApplicationException that carries only
	''' the message.
	''' </summary>
	Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

		Try
			' Every setting passes through context variable resolution first, so all checks below
			' see resolved values.
			Dim sBomXMLOutputPath = context.Variable.Resolve(XMLDirectory)

			Dim sSqlServer = context.Variable.Resolve(SQLServer)
			Dim sSqlDatabase = context.Variable.Resolve(SQLDatabase)
			Dim sSqlUser = context.Variable.Resolve(SQLUser)
			Dim sSqlPassword = context.Variable.Resolve(SQLPwd)
			Dim sSQLMetaDataTable = context.Variable.Resolve(MetaDataTable)
			Dim sSQLParentChildTable = context.Variable.Resolve(ParentChild)
			Dim sGuid = context.Variable.Resolve(GUID)
			Dim sDPSGUID = context.Variable.Resolve(DPSGUID)
			Dim sExportMarker = context.Variable.Resolve(ExportMarker)

			' check output path "sTargetDirectory"
			Try
				' XMLDirectory itself is checked and created, including missing parents. For
				' C:\Out\Bom, C:\Out\Bom is ensured.
				If Not Directory.Exists(sBomXMLOutputPath) Then
					Directory.CreateDirectory(sBomXMLOutputPath)
				End If
			Catch ex As Exception
				' Any failure creating the folder, such as an invalid path or missing rights, is
				' reported with the same resource message, and the original exception is dropped.
				Throw New ApplicationException(My.Resources.Language.EPDM_XML_OUTPUT_FOLDER_NOT_EXISTING)
			End Try

			If sSqlServer.Trim = String.Empty Then
				Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_SERVER_NOT_DEFINED)
			End If


			If sSqlDatabase.Trim = String.Empty Then
				Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_DATABASE_NOT_DEFINED)
			End If

			If Not IntegratedSecurity Then
				If sSqlUser.Trim = String.Empty Then
					Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_USER_NOT_DEFINED)
				End If
				If sSqlPassword.Trim = String.Empty Then
					Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_PASSWORD_NOT_DEFINED)
				End If
			End If
			If sSQLMetaDataTable.Trim = String.Empty Then
				Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_METADATA_TABLE_NOT_DEFINED)
			End If

			If sSQLParentChildTable.Trim = String.Empty Then
				Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_METADATA_TABLE_NOT_DEFINED)
			End If

			' At least one identifier must be present; the branches below depend on this, so when
			' GUID is empty, DPSGUID is known to be non-empty.
			If sGuid.Trim = String.Empty AndAlso sDPSGUID.Trim = String.Empty Then
				Throw New ApplicationException(My.Resources.Language.Global_Msg_NoSolrotiaTaskId_AND_NO_DPSGUID)
			End If

			Dim db As New SqlUtil(sSqlServer, sSqlDatabase, sSqlUser, sSqlPassword, IntegratedSecurity)

			' Fails fast with a message that matches which identifiers were given, using both
			' conditions when both are set.
			If sDPSGUID.Trim <> String.Empty And sGuid.Trim <> String.Empty Then
				'Check if dpstaskid is working and is an entry in db
				Dim resultTest = db.Read("select Top(1) * FROM " & sSQLMetaDataTable & " where [GUID]='" & EscapeSql(sGuid) & "' and [DPSGUID]='" & EscapeSql(sDPSGUID) & "'", False)
				If resultTest.Rows.Count = 0 Then
					Throw New ApplicationException(My.Resources.Language.EPDM_XML_EXPORT_SOLROTIATaksID_WITH_DPSGUID_DIDNT_EXIST)
				End If
			ElseIf sGuid.Trim <> String.Empty Then
				'Check if dpstaskid is working and is an entry in db
				Dim resultTest = db.Read("select Top(1) * FROM " & sSQLMetaDataTable & " where [GUID]='" & EscapeSql(sGuid) & "'", False)
				If resultTest.Rows.Count = 0 Then
					Throw New ApplicationException(My.Resources.Language.EPDM_XML_EXPORT_SOLROTIATaksID_DIDNT_EXIST)
				End If

			ElseIf sDPSGUID.Trim <> String.Empty Then
				'Check if dpstaskid is working and is an entry in db
				Dim resultTest = db.Read("select Top(1) * FROM " & sSQLMetaDataTable & " where [DPSGUID]='" & EscapeSql(sDPSGUID) & "'", False)
				If resultTest.Rows.Count = 0 Then
					Throw New ApplicationException(My.Resources.Language.EPDM_XML_EXPORT_DPSGUID_DIDNT_EXIST)
				End If
			End If

			' Repeats the three cases of the check above: both identifiers set uses both
			' conditions, only DPSGUID uses DPSGUID, and only GUID uses GUID; each returned row is
			' a starting component.
			Dim sQueryWhereColumnValue = String.Empty
			If sDPSGUID.Trim <> String.Empty And sGuid.Trim <> String.Empty Then
				sQueryWhereColumnValue = "where [GUID]='" & EscapeSql(sGuid) & "' and [DPSGUID]='" & EscapeSql(sDPSGUID) & "'"
			ElseIf sGuid.Trim = String.Empty Then
				sQueryWhereColumnValue = "where DPSGUID='" & EscapeSql(sDPSGUID) & "'"
			ElseIf sDPSGUID.Trim = String.Empty Then
				sQueryWhereColumnValue = "where GUID='" & EscapeSql(sGuid) & "'"
			End If
			Dim resultMetaData = db.Read("select * from [" & sSQLMetaDataTable & "] " & sQueryWhereColumnValue, False)

			Dim sGuidCondition = String.Empty
			If sGuid.Trim <> String.Empty Then
				sGuidCondition = "where [GUID]='" & EscapeSql(sGuid) & "'"
			End If
			' Holds all metadata rows for the GUID, or the whole table when GUID is empty;
			' WriteBomXML later receives it as its metadata lookup table, not as BOM rows.
			Dim resultBomEntries = db.Read("select * from [" & sSQLMetaDataTable & "] " & sGuidCondition, False)

			Dim itemsToProcess As New Dictionary(Of String, XMLInfo)

			' All calls share one dictionary, so a component reached from several starting rows is
			' collected once.
			For Each rowUI As DataRow In resultMetaData.Rows
				Dim parentGuid = rowUI("DPSGUID").ToString()
				CreateXML(db, sGuid, parentGuid, sSQLParentChildTable, itemsToProcess)
			Next

			Dim fileCounter As Integer = 0

			For Each kvp As KeyValuePair(Of String, XMLInfo) In itemsToProcess
				' With GUID "A", DPSGUID "B" and three entries, the files are A_B_0.xml, A_B_1.xml
				' and A_B_2.xml; the counter also advances when WriteBomXML skips an entry because
				' of the export marker, so the numbers can have gaps.
				Dim sResultFilePath = IO.Path.Combine(sBomXMLOutputPath, sGuid + "_" + sDPSGUID + "_" + fileCounter.ToString + ".xml")
				' The entry's BOMEntries goes to the parameter named resultBomEntries, and the
				' metadata rows go to the parameter named resultMetaData.
				WriteBomXML(context, sExportMarker, sResultFilePath, kvp.Value.BOMEntries, resultBomEntries, kvp.Value.DPSGUID)
				fileCounter += 1
			Next

		Catch ex As Exception

			context.Log(5, ex.ToString)
			Throw New ApplicationException(ex.Message)

		End Try

	End Sub

	''' <summary>
	''' Takes in a Guid of a Baugruppe and writes into Dictionary"guidsToProcess" .
	''' </summary>
	''' <param name="guidsToProcess">Dictionary with unique, Baugruppen-Guid as key
	'''  </param>
	Private Sub CreateXML(db As SqlUtil, sGuid As String, parentGuid As String, sSQLParentChildTable As String, ByRef guidsToProcess As Dictionary(Of String, XMLInfo))

		' Rows where this component is the parent are its direct children, limited to the same
		' GUID when one is given.
		Dim sConditionParenChild = "where DPSGUIDParent = '" & EscapeSql(parentGuid) & "'"
		If sGuid.Trim <> String.Empty Then
			sConditionParenChild = sConditionParenChild & " AND GUID='" & EscapeSql(sGuid) & "'"
		End If

		Dim resultParent = db.Read("select * from [" & sSQLParentChildTable & "] " & sConditionParenChild, False)

		' Rows where this component is the child are its links upward; only the first one is used
		' below.
		Dim sConditionChildParent = "where DPSGUIDChild = '" & EscapeSql(parentGuid) & "'"
		If sGuid.Trim <> String.Empty Then
			sConditionChildParent = sConditionChildParent & " AND GUID='" & EscapeSql(sGuid) & "'"
		End If

		Dim resultChild = db.Read("select * from [" & sSQLParentChildTable & "] " & sConditionChildParent, False)
		' The copy is taken before the head row is inserted, so the recursion walks only the
		' children; resultParent would also contain the head row, whose DPSGUIDChild is this
		' component itself.
		Dim resultChildWithChild As DataTable = resultParent.Copy
		' Row 0 of resultParent always describes this component. It is copied from the component's
		' first upward link, or, for a component with no parent, built with DPSGUIDParent set to
		' null and GUID set to sGuid or a new Guid.
		If resultChild.Rows.Count > 0 Then
			Dim newRow As DataRow = resultParent.NewRow
			newRow.ItemArray = resultChild.Rows(0).ItemArray
			resultParent.Rows.InsertAt(newRow, 0)
		Else
			Dim newRow As DataRow = resultParent.NewRow
			newRow("DPSGUIDChild") = parentGuid
			' IIf evaluates both branches, so NewGuid runs either way; only the chosen value is
			' stored.
			newRow("GUID") = IIf(sGuid.Length > 0, sGuid, System.Guid.NewGuid().ToString)
			newRow("DPSGUIDParent") = DBNull.Value
			resultParent.Rows.InsertAt(newRow, 0)
		End If


		' Descendants are handled depth-first before this component is added, so they enter the
		' dictionary ahead of their ancestors.
		If CreateXMLForChildComponents Then
			For Each rowPC As DataRow In resultChildWithChild.Rows
				Dim childGuid = rowPC("DPSGUIDChild").ToString()
				CreateXML(db, sGuid, childGuid, sSQLParentChildTable, guidsToProcess)
			Next
		End If

		' A component reached more than once keeps the table from its first visit.
		If Not guidsToProcess.Keys.Contains(parentGuid) Then

			guidsToProcess.Add(parentGuid, New XMLInfo(parentGuid, resultParent))
		End If

	End Sub

	''' <param name="resultBomEntries">Ergebnis der SQL-Abfrage = alle relevanten Datensätze</param>
	Private Sub WriteBomXML(context As IRunContext, sExportMarker As String, sFilePath As String, resultBomEntries As DataTable, resultMetaData As DataTable, parentGuid As String)

		' A component's value converts to Int16: "1" writes the file, while "0" or "yes" skips it
		' silently. A missing column or row skips it as well, and so does DBNull, which raises
		' InvalidCastException.
		If sExportMarker <> String.Empty Then
			Dim sExportMarkerValue = GetValueMetaDataTable(resultMetaData, parentGuid, sExportMarker)
			If sExportMarkerValue Is Nothing Then
				Exit Sub
			End If
			Try
				If Not Convert.ToInt16(sExportMarkerValue) = 1 Then
					Exit Sub
				End If
			Catch _FormatException As FormatException
				Exit Sub
			Catch _InvalidCastException As InvalidCastException
				Exit Sub
			End Try
		End If

		' Create the XML
		Dim xmlFile As QuateTor.Actions.Import_Export.EPDM.xml = New QuateTor.Actions.Import_Export.EPDM.xml()
		' Builds the object tree from the top down: one transaction holding a single bom, which
		' SaveToFile serializes at the end.
		Dim childXmlTransactions As xmlTransactions = New xmlTransactions()
		xmlFile.transactions = childXmlTransactions
		Dim childTransactions As xmlTransactionsTransaction = New xmlTransactionsTransaction()
		childXmlTransactions.transaction = childTransactions
		Dim childTransactionsBom As xmlTransactionsTransactionBom = New xmlTransactionsTransactionBom()
		childTransactions.bom.Add(childTransactionsBom)
		Dim childTransactionsBomAttributeInfos As PropertyInfo()
		Dim iBomAttributes As Integer

		' Each public property of the transaction is filled from the same-named column of this
		' component's metadata row; a missing column or DBNull leaves the property as created.
		childTransactionsBomAttributeInfos = childTransactions.GetType().GetProperties()

		For iBomAttributes = 0 To childTransactionsBomAttributeInfos.Length - 1 Step 1
			Dim SqlAttributeInfo As PropertyInfo

			SqlAttributeInfo = childTransactionsBomAttributeInfos(iBomAttributes)

			Dim iValueAttribut = GetValueMetaDataTable(resultMetaData, parentGuid, SqlAttributeInfo.Name)

			If iValueAttribut Is Nothing OrElse IsDBNull(iValueAttribut) Then
				Continue For
			End If

			Dim sTypeNameValueAttribut =
				GetTypeOfProperty(SqlAttributeInfo)

			'Sets property value
			SqlAttributeInfo.SetValue(childTransactions, Convert.ChangeType(iValueAttribut, sTypeNameValueAttribut))

		Next

		Dim xmlTransactionsAttributeInfos As PropertyInfo()
		Dim iAttributes As Integer

		' Fills the bom's properties the same way, except that DBNull explicitly sets the property
		' to Nothing.
		xmlTransactionsAttributeInfos = childTransactionsBom.GetType().GetProperties()

		For iAttributes = 0 To xmlTransactionsAttributeInfos.Length - 1 Step 1
			Dim SqlAttributeInfo As PropertyInfo = xmlTransactionsAttributeInfos(iAttributes)
			Dim oValueAttribut = GetValueMetaDataTable(resultMetaData, parentGuid, SqlAttributeInfo.Name)
			Dim sTypeNameValueAttribut = GetTypeOfProperty(SqlAttributeInfo)

			If IsDBNull(oValueAttribut) Then
				SqlAttributeInfo.SetValue(childTransactionsBom, Nothing)
			ElseIf oValueAttribut IsNot Nothing Then
				SqlAttributeInfo.SetValue(childTransactionsBom, Convert.ChangeType(oValueAttribut, sTypeNameValueAttribut))
			End If

		Next

		' load bom header
		Dim sBomHeaderEntries As IEnumerable(Of String)
		Dim CaptionCount As Integer

		sBomHeaderEntries = New List(Of String)()
		CaptionCount = 2
		' The header lists the metadata columns after the first two, then the parent-child columns
		' after the first three. For example, 6 metadata columns and 5 parent-child columns give 4
		' + 2 = 6 entries, and a name present in both tables appears twice.
		For i As Integer = 0 To resultMetaData.Columns.Count - CaptionCount - 1
			CType(sBomHeaderEntries, List(Of String)).Add(resultMetaData.Columns(i + CaptionCount).ColumnName)
		Next
		CaptionCount = 3
		For i As Integer = 0 To resultBomEntries.Columns.Count - CaptionCount - 1
			CType(sBomHeaderEntries, List(Of String)).Add(resultBomEntries.Columns(i + CaptionCount).ColumnName)
		Next

		For Each Bommeintrag In sBomHeaderEntries
			Dim tmp As xmlTransactionsTransactionBomBomcol = New xmlTransactionsTransactionBomBomcol()
			tmp.name = Bommeintrag
			' col_no is the entry's position in bomheader at the moment it is added.
			tmp.col_no = CUInt(childTransactionsBom.bomheader.Count)
			childTransactionsBom.bomheader.Add(tmp)
		Next

		' Produces one bomrow per parent-child row: row 0 is the component itself, as placed by
		' CreateXML, and the following rows are its children.
		For iBomEntries As Integer = 0 To resultBomEntries.Rows.Count - 1
			Dim row As DataRow = resultBomEntries.Rows(iBomEntries)
			Dim bomrow As xmlTransactionsTransactionBomBomrow = New xmlTransactionsTransactionBomBomrow()

			Dim xmlAttributeInfos As PropertyInfo()
			Dim iAttribute As Integer

			xmlAttributeInfos = bomrow.GetType().GetProperties()

			For iAttribute = 0 To xmlAttributeInfos.Length - 1 Step 1
				Dim SqlAttributeInfo As PropertyInfo = xmlAttributeInfos(iAttribute)
				' Values come from the metadata row of this row's child. If the column is missing,
				' value-type properties get their default (0, False) and reference types stay as
				' created; DBNull becomes Nothing; other values are converted.
				Dim iValueAttribut = GetValueMetaDataTable(resultMetaData, row("DPSGUIDChild").ToString(), SqlAttributeInfo.Name)
				Dim sTypeNameValueAttribut = GetTypeOfProperty(SqlAttributeInfo)

				If iValueAttribut Is Nothing Then
					If sTypeNameValueAttribut.IsValueType Then
						SqlAttributeInfo.SetValue(bomrow, Activator.CreateInstance(sTypeNameValueAttribut))
					End If
				ElseIf IsDBNull(iValueAttribut) Then
					SqlAttributeInfo.SetValue(bomrow, Nothing)
				Else
					' convert to valid .NET type (if using custom types, e.g. enumerations)
					SqlAttributeInfo.SetValue(bomrow, Convert.ChangeType(iValueAttribut, sTypeNameValueAttribut))
				End If
			Next

			' Assigned after the reflection loop, so the row index overrides any value a
			' same-named column put there.
			bomrow.row_no = CUInt(iBomEntries)

			Dim sSOLROTIAGuid = row("DPSGUIDChild").ToString()

			For Each cell In childTransactionsBom.bomheader
				Dim tmp = New xmlTransactionsTransactionBomBomrowBomcell()
				With tmp
					.col_no = cell.col_no

					Dim rowValue As DataRow() = Nothing
					' Metadata columns take precedence over parent-child columns; the first row
					' matching the child's id supplies the value, and no match leaves the cell
					' value unset.
					If resultMetaData.Columns.Contains(cell.name) Then
						rowValue =
							resultMetaData.Select("DPSGUID='" & sSOLROTIAGuid & "'")
					ElseIf resultBomEntries.Columns.Contains(cell.name) Then
						rowValue =
							resultBomEntries.Select("DPSGUIDChild='" & sSOLROTIAGuid & "'")
					End If

					If rowValue IsNot Nothing AndAlso rowValue.Count > 0 Then .value = rowValue(0)(cell.name).ToString()

				End With
				bomrow.bomcell.Add(tmp)
			Next

			childTransactionsBom.bomrow.Add(bomrow)
		Next


		Dim ex As Exception = Nothing
		' SaveToFile reports failure through its exception argument; that exception is rethrown
		' here and reaches Run's handler.
		xmlFile.SaveToFile(sFilePath, ex)
		If ex IsNot Nothing Then
			Throw ex
		Else
			context.Log(2, String.Format("XML gespeichert: {0}", sFilePath))
		End If

	End Sub

	''' <summary>
	''' Returns the type to convert to, so that Convert.ChangeType, which cannot target Nullable
	''' types, gets a usable target: Integer? gives Integer, String gives String, and a Nothing
	''' property gives Nothing.
	''' </summary>
	Private Function GetTypeOfProperty(prop As PropertyInfo) As Type
		Dim sType As Type = Nothing

		If prop IsNot Nothing Then
			' https://stackoverflow.com/questions/4963160/how-to-check-if-a-propertyinfo-is-a-nullable-type
			sType = Nullable.GetUnderlyingType(prop.PropertyType)

			sType = If(sType, prop.PropertyType)
		End If
		Return sType
	End Function

	''' <summary>
	''' Looks up the first row whose DPSGUID equals the given id. It returns Nothing when the column
	''' is absent or no row matches; the cell itself may be DBNull, which callers handle separately.
	''' </summary>
	Private Function GetValueMetaDataTable(resultMetaData As DataTable, sSolrotiaGuid As String, columnName As String) As Object

		Dim rowMetaData As DataRow() = resultMetaData.Select("DPSGUID='" & sSolrotiaGuid & "'")

		Select Case True
			Case Not resultMetaData.Columns.Contains(columnName)
				Return Nothing
			Case rowMetaData.Count < 1
				Return Nothing
			Case Else
				Return rowMetaData(0)(columnName)
		End Select

	End Function

	''' <summary>
	''' Doubles single quotes for use inside a quoted SQL literal, and turns Nothing into an empty
	''' string; for example, a'b becomes a''b.
	''' </summary>
	Private Shared Function EscapeSql(value As String) As String
		Return If(value, String.Empty).Replace("'", "''")
	End Function

	Public Enum EnumXml_Format As Integer
		<Description("EPDM_XML_TYPE_TABULARY")> tabulary = 10
		<Description("EPDM_XML_TYPE_STRUCTURED")> structured = 20
	End Enum

End Class
