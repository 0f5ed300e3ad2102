' Preprocesses one task's SWOOD bill-of-materials rows in a SQL datasource: Run reads the task's
' MetaData and ParentChild rows, rebuilds them in memory and writes them back in place of the
' stored ones. It finds the single root document and places it, or its children, under a synthetic
' project row. It appends temporary Col_Tmp_ columns to ParentChild and normalises list types and
' batch quantities along each row's path to the top. It then splits childless top-level positions
' into ".1" sub rows and derives output position numbers and cumulative quantities with
' GetStructureRows and the recursive QuantityCount, writing them into fields named by the
' StdXmlPre2 configuration. It post-processes the SWOOD-XML additional lines (deletion marks, edge
' order, corner codes, dimensions), then deletes the task's stored rows and inserts the rebuilt
' tables; every pass mutates the same two DataTables, so the order of the passes matters.
Imports System.ComponentModel

Imports DPS.FrameWork.Common

Imports QuateTor.Actions.SWOOD.Framework
Imports QuateTor.Interfaces

Namespace SWOODHelper

	''' <summary>
	''' The action takes no sub actions and runs without a timeout; all working state lives in
	''' locals of Run, so the three public properties are the only settings it keeps.
	''' </summary>
	<ActionAttribute("{3BF2D527-483B-4B00-A795-241EBBCB48A9}", Name:="StdPreprocessor2", Title:="StdPre2_Title", Description:="StdPre2_Description", Category:="Global_Category_SwoodExportPre2", Position:=1, AllowSubAction:=False, UseTimeout:=False)>
	Public Class StdPre2
		Implements IAction

		''' <summary>
		''' Run compares list types by size, so the order NotSet &lt; Projekt &lt; Position &lt;
		''' Komponente is part of the logic: on a path, a row may not carry a type lower than or
		''' equal to the one above it unless it is Komponente.
		''' </summary>
		Friend Enum StuecklistentypEnum
			NotSet = 0
			[Projekt] = 1
			[Position] = 2
			[Komponente] = 3
		End Enum

		''' <summary>
		''' Matches the numeric file type read with Val from the DateitypSWX field; for the main
		''' document anything other than 1 or 2 is rejected.
		''' </summary>
		Private Enum ModelType
			[Part] = 1
			[Assembly] = 2
		End Enum

		''' <summary>
		''' Selects which temporary column QuantityCount writes a parent's product into; the numbers
		''' are only identities and are never compared.
		''' </summary>
		Private Enum QuantityTypeEnum
			[TotalQuantity] = 1
			[SwxQuantity] = 3
			[StructuralQuantitySecondLevel] = 2
			[StructuralQuantityThirdLevel] = 4
		End Enum

		''' <summary>
		''' Used as bit flags: ProjektUndPosition (3) carries both the Projekt (1) and the Position
		''' (2) bit, which Run tests with And.
		''' </summary>
		Private Enum BMengeVonEnum
			[Projekt] = 1
			[Position] = 2
			[ProjektUndPosition] = 3
		End Enum

#Region "Private Classes"

		''' <summary>
		''' Holds the key column names and the names of the temporary columns Run appends to
		''' ParentChild; MengeSwxEbene, GesamtMengeEbene, Menge2teEbeneEbene and Menge3teEbeneEbene
		''' hold Long running products, Stuecklistentyp holds the enum, and the rest hold strings.
		''' </summary>
		Private Class ColumnDefinition

			Public ReadOnly Property [Guid] As String = "GUID"
			Public ReadOnly Property [DpsGuid] As String = "DPSGUID"
			Public ReadOnly Property [DpsGuidParent] As String = "DPSGUIDParent"
			Public ReadOnly Property [DpsGuidChild] As String = "DPSGUIDChild"

			Public ReadOnly Property [PosNr] As String = "Col_Tmp_PosNr"
			Public ReadOnly Property [PosNrDat] As String = "Col_Tmp_PosNrDat"
			Public ReadOnly Property [PosNrAusgabe] As String = "Col_Tmp_PosNrAusgabe"
			Public ReadOnly Property [PosNrAusgabePosNr] As String = "Col_Tmp_PosNrAusgabePosNr"
			Public ReadOnly Property [PosNrAusgabeLfdNr] As String = "Col_Tmp_PosNrAusgabeLfdNr"
			Public ReadOnly Property [Menge] As String = "Col_Tmp_Menge"
			Public ReadOnly Property [Stuecklistentyp] As String = "Col_Tmp_Stuecklistentyp"
			Public ReadOnly Property [BMenge] As String = "Col_Tmp_BMenge"

			Public ReadOnly Property [MengeSwxEbene] As String = "Col_Tmp_MengeSwxEbene"
			Public ReadOnly Property [MengeSwx] As String = "Col_Tmp_MengeSwxAusgabe"
			Public ReadOnly Property [GesamtMengeEbene] As String = "Col_Tmp_GesamtMengeEbene"
			Public ReadOnly Property [GesamtMenge] As String = "Col_Tmp_GesamtMenge"
			Public ReadOnly Property [Menge2teEbene] As String = "Col_Tmp_Menge2teEbene"
			Public ReadOnly Property [Menge2teEbeneEbene] As String = "Col_Tmp_Menge2teEbeneEbene"
			Public ReadOnly Property [Menge3teEbene] As String = "Col_Tmp_Menge3teEbene"
			Public ReadOnly Property [Menge3teEbeneEbene] As String = "Col_Tmp_Menge3teEbeneEbene"

		End Class

#End Region

		''' <summary>
		''' Path of the XML control file; Run resolves variables in it and completes the path
		''' through the run context before loading it with StdXmlPre2.
		''' </summary>
		<CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
		<DisplayName("Global_SwoodHelperXml_DisplayName")>
		<Description("Global_SwoodHelperXml_Description")>
		<PropertyOrder(1)>
		<Interfaces.Required>
		<[File](FileAttribute.FileDialog.Open, "Global_SwoodHelperXml_DialogTitle", "Global_SwoodHelperXml_DialogFilter")>
		<Variable(False)>
		<SyntaxEditor(SyntaxEditorAttribute.SyntaxType.None, SyntaxEditorAttribute.IoType.None Or SyntaxEditorAttribute.IoType.File, False, "Global_SwoodHelperXml_DisplayName", "Global_SwoodHelperXml_DialogTitle", "Global_SwoodHelperXml_DialogFilter")>
		Public Property XmlFile As String = "SWOODHelper.xml"

		''' <summary>
		''' Resolved at run time to the task GUID that selects the MetaData and ParentChild rows; an
		''' empty result stops the run.
		''' </summary>
		<CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
		<DisplayName("Global_DpsTaksId_DisplayName")>
		<Description("Global_DpsTaksId_Import_Description")>
		<PropertyOrder(2)>
		<Interfaces.Required>
		<Variable(False)>
		Public Property DpsTaskId As String = "%GUID%"

		''' <summary>
		''' Name of the variable whose value is the connection dictionary; Run fails unless
		''' SqlUtil.CheckDatasource accepts it.
		''' </summary>
		<CategoryOrder("Global_Category_Datasource", CategoryOrderAttribute.CategoryPosition.Third)>
		<DisplayName("Global_Datasource_DisplayName")>
		<Description("Global_Datasource_Description")>
		<DefaultValue("Global_Datasource_DefaultValue")>
		<PropertyOrder(1)>
		<Interfaces.Required>
		<Variable(True)>
		Public Property Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue

		''' <summary>
		''' Every ApplicationException thrown here is raised before the final delete and insert, so
		''' a rejected task leaves the stored rows untouched.
		''' </summary>
		Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
			Dim dpsGuid As String = context.Variable.Resolve(DpsTaskId)
			If String.IsNullOrEmpty(dpsGuid) Then
				Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDpsTaksId)
			End If
			' An empty setting gets the first message; a setting that resolves to an empty path
			' gets the second one, which names the setting.
			Dim xmlSrcFile As String = context.PathCompletion(context.Variable.Resolve(XmlFile))
			If String.IsNullOrEmpty(XmlFile) Then
				Throw New ApplicationException(My.Resources.Language.Global_Msg_XmlControlFileMustBeSubmitted)
			End If
			If String.IsNullOrEmpty(xmlSrcFile) Then
				Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoXmlControlFileInVariable, XmlFile))
			End If
			Dim data As Dictionary(Of String, Object) = Nothing
			data = context.Variable.[Get](Datasource)
			If data Is Nothing OrElse Not SqlUtil.CheckDatasource(data) Then
				Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Datasource))
			End If

			Dim sql As New SqlUtil(data)

			Dim xmlConfig As New StdXmlPre2(xmlSrcFile)

			Dim paramCol As New ColumnDefinition

			' Single quotes are doubled because the GUID is placed inside quoted SQL literals in
			' the reads and in the final deletes.
			Dim dpsGuidSql As String = dpsGuid.Replace("'", "''")

			Dim dtMetaData As DataTable
			Dim dtParentChild As DataTable
			' Both tables hold only this task's rows; all later joins, lookups and RowFilters work
			' on these in-memory copies.
			dtMetaData = sql.Read(String.Format("SELECT * FROM MetaData WHERE {0}='{1}'", paramCol.[Guid], dpsGuidSql), False)
			dtParentChild = sql.Read(String.Format("SELECT * FROM ParentChild WHERE {0}='{1}'", paramCol.[Guid], dpsGuidSql), False)

			Dim dtMetaDataResult As DataTable
			Dim dtParentChildResult As DataTable

			' WHERE 1=0 returns no rows but the full schema, giving empty tables that receive
			' copies of the rebuilt rows for the final insert.
			dtMetaDataResult = sql.Read("SELECT * FROM MetaData WHERE 1=0", False)
			dtParentChildResult = sql.Read("SELECT * FROM ParentChild WHERE 1=0", False)

			Dim dpsGuidMain As String

			Dim rowMainDoc As DataRow
			Dim rowMainDocList As List(Of Object)

			' The root document is a parent that never appears as a child and whose own row is not
			' a SWOOD-XML line; Distinct collapses the many rows sharing that parent, so exactly
			' one value must remain.
			rowMainDocList = (From r As DataRow In dtParentChild.Rows Where Not (From r2 As DataRow In dtParentChild.Rows Select r2(paramCol.DpsGuidChild)).Contains(r(paramCol.DpsGuidParent)) AndAlso Not r("Attribute01").ToString.Equals("<SWOOD-XML>") Select r(paramCol.DpsGuidParent)).Distinct().ToList()

			If rowMainDocList.Count = 0 Then
				Throw New ApplicationException("Kein Hauptdokument gefunden.")
			ElseIf rowMainDocList.Count > 1 Then
				Throw New ApplicationException("Mehr als ein Hauptdokument gefunden.")
			End If

			Dim dvMetaData As New DataView(dtMetaData)
			Dim dvParentChild As New DataView(dtParentChild)
			dvMetaData.RowFilter = String.Format("{0}='{1}'", paramCol.DpsGuid, rowMainDocList.First())
			' The root also needs a metadata row; that row supplies file name, configuration, cut
			' element, list type, batch quantity and position number for the whole run.
			If dvMetaData.Count = 0 Then
				Throw New ApplicationException("Hauptdokument in Metadaten nicht gefunden.")
			End If

			rowMainDoc = dvMetaData(0).Row

			' These three values are copied to the synthetic project row, and the file name is
			' later used to recognise rows that belong to the main file.
			Dim dateiname As String = rowMainDoc(xmlConfig.Documents.Dateiname.Field).ToString()
			Dim konfiguration As String = rowMainDoc(xmlConfig.Documents.Konfiguration.Field).ToString()
			Dim zuschnittselement As String = rowMainDoc(xmlConfig.Documents.Zuschnittselement.Field).ToString()
			dpsGuidMain = rowMainDoc(paramCol.DpsGuid).ToString()

			Dim parentRow As StdXml2.MetaDataParentChild2 = Nothing
			' RowProjekt is the project metadata row, rowProject the new ParentChild row that
			' points to it.
			Dim RowProjekt As DataRow
			Dim rowProject As DataRow
			' The project metadata row is the first one whose origin field equals the configured
			' Projekt value and that is not the child of any ParentChild row.
			RowProjekt = (From md As DataRow In dtMetaData.AsEnumerable Where md(xmlConfig.Documents.HerkunftZeile.Field).ToString.Equals(xmlConfig.HerkunftZeile.Projekt) AndAlso Not (From pc In dtParentChild.Rows Where pc(paramCol.DpsGuidChild).ToString.Equals(md(paramCol.DpsGuid).ToString)).Any Select md).FirstOrDefault
			If RowProjekt Is Nothing Then
				Throw New ApplicationException("Kein Produktionsauftrag gefunden.")
			End If

			' The new row has an empty parent and becomes the top of every path. Its GUID and
			' child match RowProjekt, so the joins behind rowsList and rowsComplete include it.
			rowProject = dtParentChild.NewRow()
			rowProject(paramCol.Guid) = dpsGuid
			rowProject(paramCol.DpsGuidParent) = ""
			rowProject(paramCol.DpsGuidChild) = RowProjekt(paramCol.DpsGuid)
			rowProject(xmlConfig.Preprocessor.Dateiname.Field) = dateiname
			rowProject(xmlConfig.Preprocessor.Konfigurationsname.Field) = konfiguration
			rowProject(xmlConfig.Preprocessor.Zuschnittselement.Field) = zuschnittselement
			rowProject(xmlConfig.Preprocessor.Zeilentyp.Field) = xmlConfig.Zeilentyp.Projektdaten
			dtParentChild.Rows.Add(rowProject)
			' parentRow wraps the project's metadata and ParentChild rows; its DpsGuid is the
			' parent value given to re-parented rows and the stop value passed to QuantityCount.
			parentRow = New StdXml2.MetaDataParentChild2(RowProjekt, rowProject, xmlConfig)

			Dim modelTypeSwx As ModelType
			' Val turns a non-numeric field into 0, which fails the range check further down; the
			' value already steers bmengevonTmp before that check.
			modelTypeSwx = CType(Val(rowMainDoc(xmlConfig.Documents.DateitypSWX.Field).ToString()), ModelType)
			' Menge der Hauptzeile, wenn eine andere Zeile, soll BMenge aus dieser Zeile eingetragen werden
			Dim bmenge As String = rowMainDoc(xmlConfig.Documents.BMenge.Field).ToString
			' An empty value or "0" becomes "1", and Komponente and Projekt list types force "1",
			' so only a Position main document keeps its own batch quantity. An unknown or empty
			' list type counts as Projekt here.
			If String.IsNullOrEmpty(bmenge) OrElse bmenge = "0" Then
				bmenge = "1"
			End If
			Dim stuecklistentyp As StuecklistentypEnum = GetStucklistenTyp(rowMainDoc(xmlConfig.Documents.Stuecklistentyp.Field).ToString(), StuecklistentypEnum.Projekt)
			If stuecklistentyp = StuecklistentypEnum.Komponente Then
				bmenge = "1"
			ElseIf stuecklistentyp = StuecklistentypEnum.Projekt Then
				bmenge = "1"
			End If

			' The flag is on only for the exact text "1"; below it decides whether output numbers
			' drop the main position prefix.
			Dim stuecklistenexplorer As Boolean = rowMainDoc(xmlConfig.Documents.Stuecklistenexplorer.Field).ToString.Equals("1")

			Dim bmengevonTmp As New BMengeVonEnum
			bmengevonTmp = BMengeVonEnum.Projekt
			' Read through the project row wrapper and compared after ToUpper; any other value,
			' empty included, keeps Projekt. An assembly with Position list type is reset to
			' Projekt only.
			Select Case parentRow(xmlConfig.Documents.BMengeVon, "").ToString.ToUpper()
				Case "PJ", "PA"
					bmengevonTmp = BMengeVonEnum.Projekt
				Case "P"
					bmengevonTmp = BMengeVonEnum.Position
				Case "PJP", "PAP"
					bmengevonTmp = BMengeVonEnum.ProjektUndPosition
			End Select
			If modelTypeSwx = ModelType.Assembly AndAlso stuecklistentyp = StuecklistentypEnum.Position Then
				bmengevonTmp = BMengeVonEnum.Projekt
			End If

			' Dots in the main position number are replaced by a placeholder, so the dot-based
			' level logic (Contains, Split, InStr) treats the whole number as one segment; the
			' placeholder is turned back into dots near the end.
			Dim posNr As String = rowMainDoc(xmlConfig.Documents.PNummer.Field).ToString().Trim().Replace(".", "{" & ChrW(1) & "}")
			If String.IsNullOrEmpty(posNr) Then
				posNr = "1"
			End If

			' Es wird nur ein Bauteil oder eine Baugruppe unterstützt
			If modelTypeSwx < ModelType.Part OrElse modelTypeSwx > ModelType.Assembly Then
				Throw New ApplicationException(String.Format("Dateityp SOLIDWORKS ({0}) ist nicht 1 oder 2", xmlConfig.Documents.DateitypSWX.Field))
			End If

			' Erste Spalten in die übergebene Tabelle eintragen, um doppelte Spaltennamen zu vermeiden und in die gesichteten Felder einfügen
			Dim mynewcols As New Dictionary(Of String, Type) From {
				{paramCol.PosNr, GetType(String)},
				{paramCol.PosNrDat, GetType(String)},
				{paramCol.PosNrAusgabe, GetType(String)},
				{paramCol.PosNrAusgabePosNr, GetType(String)},
				{paramCol.PosNrAusgabeLfdNr, GetType(String)},
				{paramCol.Menge, GetType(String)},
				{paramCol.MengeSwxEbene, GetType(Long)},
				{paramCol.MengeSwx, GetType(String)},
				{paramCol.Stuecklistentyp, GetType(StuecklistentypEnum)},
				{paramCol.BMenge, GetType(String)},
				{paramCol.GesamtMengeEbene, GetType(Long)},
				{paramCol.GesamtMenge, GetType(String)},
				{paramCol.Menge2teEbeneEbene, GetType(Long)},
				{paramCol.Menge2teEbene, GetType(String)},
				{paramCol.Menge3teEbeneEbene, GetType(Long)},
				{paramCol.Menge3teEbene, GetType(String)}
			}
			' Both tables get the same columns in the same order; the positional ItemArray copy
			' into dtParentChildResult at the end depends on this.
			For Each newcol In mynewcols
				dtParentChild.Columns.Add(newcol.Key, newcol.Value)
				dtParentChildResult.Columns.Add(newcol.Key, newcol.Value)
			Next

			' Temporäre Spalten füllen
			Dim rowsList = From pc As DataRow In dtParentChild.Rows
						   Join md As DataRow In dtMetaData.Rows On pc("GUID") Equals md("GUID") And pc("DPSGUIDChild") Equals md("DPSGUID")
						   Where Not pc("Attribute01").ToString.Equals("<SWOOD-XML>")
						   Select New StdXml2.MetaDataParentChild2(md, pc, xmlConfig)

			' rowsList (without SWOOD-XML lines) and rowsComplete (with them) are deferred
			' queries: each enumeration re-runs the join over the current rows, sees rows added
			' later and yields new wrapper objects. Only ParentChild rows whose child has a
			' metadata row of this task appear.
			Dim rowsComplete = From pc As DataRow In dtParentChild.Rows
							   Join md As DataRow In dtMetaData.Rows On pc("GUID") Equals md("GUID") And pc("DPSGUIDChild") Equals md("DPSGUID")
							   Select New StdXml2.MetaDataParentChild2(md, pc, xmlConfig)

			' Seeds the temporary columns from each row's own fields; the list type falls back to
			' Komponente here, and a non-numeric batch quantity becomes "1".
			For Each mdpc As StdXml2.MetaDataParentChild2 In rowsList
				mdpc.pc(paramCol.Menge) = mdpc.pc(xmlConfig.Documents.Menge.Field).ToString()
				mdpc.pc(paramCol.PosNr) = mdpc.pc(xmlConfig.Documents.Position.Field).ToString()
				mdpc.pc(paramCol.Stuecklistentyp) = StuecklistentypEnum.NotSet
				mdpc.pc(paramCol.Stuecklistentyp) = GetStucklistenTyp(mdpc.md(xmlConfig.Documents.Stuecklistentyp.Field).ToString, StuecklistentypEnum.Komponente)
				If IsNumeric(mdpc.md(xmlConfig.Documents.BMenge.Field).ToString()) Then
					mdpc.pc(paramCol.BMenge) = mdpc.md(xmlConfig.Documents.BMenge.Field).ToString()
				Else
					mdpc.pc(paramCol.BMenge) = "1"
				End If
			Next

			' Runs only when the Position bit is set. Example: if the row above is Projekt, a
			' Position row stays Position; a Position row under that one becomes Komponente, and
			' every row under a Komponente becomes Komponente too.
			If (bmengevonTmp And BMengeVonEnum.Position) > 0 Then
				' Stückzahlen und Stücklistentypen anpassen, Vorarbeit für Position
				For Each row As DataRow In dtParentChild.Rows.Cast(Of DataRow)().Where(Function(r) Not r("Attribute01").ToString.Equals("<SWOOD-XML>"))
					' newstucklistentyp starts at the main document's type and then holds the type
					' of the row just above; listRows runs from the row upward, so the reversed
					' loop walks top down and includes the project row first.
					Dim newstucklistentyp As StuecklistentypEnum = stuecklistentyp
					Dim listRows As List(Of DataRow)
					listRows = GetStructureRows(row, dtParentChild, paramCol)
					' Der Weg geht von unten nach oben. Es dürfen auf höheren Ebenen keine höheren Typen wie weiter unten stehen
					For i As Integer = listRows.Count - 1 To 0 Step -1
						Dim currentRow As DataRow = listRows(i)
						Dim currentStuecklistentyp As StuecklistentypEnum = CType(currentRow(paramCol.Stuecklistentyp), StuecklistentypEnum)
						If Not currentStuecklistentyp = StuecklistentypEnum.Komponente AndAlso currentStuecklistentyp <= newstucklistentyp Then
							currentStuecklistentyp = StuecklistentypEnum.Komponente
							currentRow(paramCol.Stuecklistentyp) = currentStuecklistentyp
						End If
						' Komponente rows get batch quantity "1"; other rows keep a numeric value
						' other than "0" or get "1".
						If currentStuecklistentyp = StuecklistentypEnum.Komponente Then
							currentRow(paramCol.BMenge) = "1"
						Else
							If Not IsNumeric(currentRow(paramCol.BMenge).ToString) OrElse currentRow(paramCol.BMenge).ToString.Equals("0") Then
								currentRow(paramCol.BMenge) = "1"
							End If
						End If
						newstucklistentyp = currentStuecklistentyp
					Next
				Next
			End If

			Dim newDpsGuidChild As String
			Dim rowParentChild As DataRow
			Dim rowMetaData As DataRow
			Select Case modelTypeSwx
				Case ModelType.[Part]
					' Parent der Zeilen unter dem Hauptdokument auf die Projektzeile setzen
					Dim rowsNoParent = From r As DataRow In dtParentChild.Rows Where r(paramCol.DpsGuidParent).ToString.Equals(dpsGuidMain) AndAlso Not r("Attribute01").ToString.Equals("<SWOOD-XML>")
					' Only direct children of the main document are moved under the project row;
					' its SWOOD-XML lines stay there and are removed with it at the end.
					For Each row1 As DataRow In rowsNoParent
						row1(paramCol.DpsGuidParent) = parentRow.DpsGuid
					Next

					' Top-level positions are rows with a non-empty PosNr without a dot. ToList
					' fixes the set before rows are added, so the new sub rows are not split
					' again.
					Dim rowList As List(Of DataRow) = (From pc As DataRow In dtParentChild.Rows Where Not String.IsNullOrEmpty(pc(paramCol.PosNr).ToString) AndAlso Not pc(paramCol.PosNr).ToString.Contains(".") AndAlso Not pc("Attribute01").ToString.Equals("<SWOOD-XML>") Select pc).ToList()

					' Teilzeile aufsplitten
					For Each row1 As DataRow In rowList
						' A top-level row without non-SWOOD-XML children gets one sub row numbered
						' PosNr & ".1" with quantity and batch 1, marked TeilzeileNeu, plus a copy
						' of its metadata under a new GUID. Example: position "12" with no
						' children gets child "12.1".
						dvParentChild.RowFilter = $"{paramCol.DpsGuidParent}='{row1(paramCol.DpsGuidChild)}' AND ISNULL({CParentChildSwoodXmlAttribute},'')<>'{CParentChildSwoodXmlValue}'"
						If dvParentChild.Count = 0 Then
							newDpsGuidChild = System.Guid.NewGuid.ToString
							rowParentChild = dtParentChild.NewRow()
							rowParentChild(paramCol.Guid) = dpsGuid
							rowParentChild(paramCol.DpsGuidParent) = row1(paramCol.DpsGuidChild).ToString
							rowParentChild(paramCol.DpsGuidChild) = newDpsGuidChild
							rowParentChild(xmlConfig.Preprocessor.Dateiname.Field) = row1(xmlConfig.Documents.Dateiname.Field)
							rowParentChild(xmlConfig.Preprocessor.Konfigurationsname.Field) = row1(xmlConfig.Documents.Konfiguration.Field)
							rowParentChild(xmlConfig.Preprocessor.Zuschnittselement.Field) = row1(xmlConfig.Documents.Zuschnittselement.Field)
							rowParentChild(paramCol.PosNr) = row1(paramCol.PosNr).ToString() & ".1"
							rowParentChild(paramCol.Menge) = "1"
							rowParentChild(paramCol.BMenge) = "1"
							rowParentChild(xmlConfig.Preprocessor.TeilzeileNeu.Field) = "1"
							dtParentChild.Rows.Add(rowParentChild)

							rowMetaData = dtMetaData.NewRow()
							' The copy takes every column of the top-level row's metadata and
							' replaces only DPSGUID, so the sub row carries the same part data.
							dvMetaData.RowFilter = $"{paramCol.DpsGuid}='{row1(paramCol.DpsGuidChild)}'"
							For Each col As DataColumn In dtMetaData.Columns
								rowMetaData(col.ColumnName) = dvMetaData(0).Item(col.ColumnName)
							Next
							rowMetaData(paramCol.DpsGuid) = newDpsGuidChild
							dtMetaData.Rows.Add(rowMetaData)

							' Moves only the top-level row's SWOOD-XML lines, so its edge and
							' other additional lines now hang under the new sub row.
							dvParentChild.RowFilter = $"{paramCol.DpsGuidParent}='{row1(paramCol.DpsGuidChild)}' AND {CParentChildSwoodXmlAttribute}='{CParentChildSwoodXmlValue}'"
							For Each drView As DataRowView In dvParentChild
								drView(paramCol.DpsGuidParent) = newDpsGuidChild
							Next

						End If
					Next
					' Every row gets the main position number as PosNrDat; rows from the main file
					' output it unchanged, others output PosNr alone when the explorer flag is
					' set, or main number and PosNr joined by a dot. Example: main "7" and row
					' PosNr "3" give "7.3".
					If stuecklistentyp = StuecklistentypEnum.Position Then
						Dim rowsPos = From r As DataRow In dtParentChild.Rows.Cast(Of DataRow)() Where Not r("Attribute01").ToString.Equals("<SWOOD-XML>")
						For Each row1 In rowsPos
							' Leere Positionsnummern in 1 abändern, da sonst ein Problem für die Reihenfolge
							If String.IsNullOrEmpty(row1(paramCol.PosNr).ToString()) Then
								row1(paramCol.PosNr) = "1"
							End If
							row1(paramCol.PosNrDat) = posNr
							If dateiname.Equals(row1.Item(xmlConfig.Documents.Dateiname.Field).ToString(), StringComparison.OrdinalIgnoreCase) Then
								row1(paramCol.PosNrAusgabe) = posNr
							Else
								If stuecklistenexplorer Then
									row1(paramCol.PosNrAusgabe) = row1(paramCol.PosNr).ToString()
								Else
									row1(paramCol.PosNrAusgabe) = posNr & "." & row1(paramCol.PosNr).ToString()
								End If
							End If
						Next
					End If
				Case ModelType.[Assembly]
					Select Case stuecklistentyp
						' Re-parents and splits as for a part, but the metadata copy comes from
						' the joined row captured in listEbene2, and the sub row keeps its
						' parent's list type with Zeilentyp Teiledaten.
						Case StuecklistentypEnum.Projekt, StuecklistentypEnum.Komponente
							Dim rowsNoParent = From r As DataRow In dtParentChild.Rows Where r(paramCol.DpsGuidParent).ToString.Equals(dpsGuidMain) AndAlso Not r("Attribute01").ToString.Equals("<SWOOD-XML>")
							For Each row1 As DataRow In rowsNoParent
								row1(paramCol.DpsGuidParent) = parentRow.DpsGuid
							Next
							' Captures everything the split needs before rows are added; ToList
							' keeps the loop from seeing the new sub rows. Unlike the part case,
							' rows with an empty PosNr qualify as well.
							Dim listEbene2 = (From pc As DataRow In dtParentChild.Rows
											  Join md As DataRow In dtMetaData.Rows On pc(paramCol.Guid) Equals md(paramCol.Guid) And pc(paramCol.DpsGuidChild) Equals md(paramCol.DpsGuid)
											  Where Not pc(paramCol.PosNr).ToString.Contains(".") AndAlso Not pc("Attribute01").ToString.Equals("<SWOOD-XML>")
											  Select New With {.dpsGuidChild = pc(paramCol.DpsGuidChild).ToString, .dateiname = pc(xmlConfig.Documents.Dateiname.Field).ToString, .konfiguration = pc(xmlConfig.Documents.Konfiguration.Field).ToString, .zuschnittselement = pc(xmlConfig.Documents.Zuschnittselement.Field).ToString, .position = pc(paramCol.PosNr).ToString, .BMengeTmp = pc(paramCol.BMenge).ToString, .StuecklistentypTmp = pc(paramCol.Stuecklistentyp).ToString, .metadata = md}).ToList()

							' dvPM is used only to move the additional lines, while dvParentChild
							' holds the filter for the child check.
							Dim dvPM As New DataView(dtParentChild)

							For Each row1 In listEbene2
								dvParentChild.RowFilter = $"{paramCol.DpsGuidParent}='{row1.dpsGuidChild}' AND ISNULL({CParentChildSwoodXmlAttribute},'')<>'{CParentChildSwoodXmlValue}'"
								If dvParentChild.Count = 0 Then
									newDpsGuidChild = System.Guid.NewGuid.ToString
									rowParentChild = dtParentChild.NewRow()
									rowParentChild(paramCol.Guid) = dpsGuid
									rowParentChild(paramCol.DpsGuidParent) = row1.dpsGuidChild
									rowParentChild(paramCol.DpsGuidChild) = newDpsGuidChild
									rowParentChild(xmlConfig.Preprocessor.Dateiname.Field) = row1.dateiname
									rowParentChild(xmlConfig.Preprocessor.Konfigurationsname.Field) = row1.konfiguration
									rowParentChild(xmlConfig.Preprocessor.Zuschnittselement.Field) = row1.zuschnittselement
									rowParentChild(paramCol.PosNr) = row1.position & ".1"
									rowParentChild(paramCol.Menge) = "1"
									rowParentChild(paramCol.BMenge) = "1"
									rowParentChild(xmlConfig.Preprocessor.Zeilentyp.Field) = xmlConfig.Zeilentyp.Teiledaten
									rowParentChild(paramCol.Stuecklistentyp) = row1.StuecklistentypTmp
									rowParentChild(xmlConfig.Preprocessor.TeilzeileNeu.Field) = "1"
									dtParentChild.Rows.Add(rowParentChild)

									rowMetaData = dtMetaData.NewRow()
									For Each col As DataColumn In dtMetaData.Columns
										rowMetaData(col.ColumnName) = row1.metadata(col.ColumnName)
									Next
									rowMetaData(paramCol.DpsGuid) = newDpsGuidChild
									dtMetaData.Rows.Add(rowMetaData)

									dvPM.RowFilter = $"{paramCol.DpsGuidParent}='{row1.dpsGuidChild}' AND {CParentChildSwoodXmlAttribute}='{CParentChildSwoodXmlValue}'"
									For Each drView As DataRowView In dvPM
										drView(paramCol.DpsGuidParent) = newDpsGuidChild
									Next

								End If

							Next

							' Rows directly under the project row take their own PNummer as
							' position source only when their list type is Position; deeper rows
							' take their PNummer in any case, with dots replaced by the
							' placeholder.
							For Each row1 In rowsList

								If row1.pc(paramCol.DpsGuidParent).ToString.Equals(parentRow.DpsGuid, StringComparison.OrdinalIgnoreCase) Then
									If row1.pc(paramCol.Stuecklistentyp) = StuecklistentypEnum.Position Then
										row1.pc(paramCol.PosNrDat) = row1.md(xmlConfig.Documents.PNummer.Field).ToString().Trim().Replace(".", "{" & ChrW(1) & "}")
									End If
								Else
									row1.pc(paramCol.PosNrDat) = row1.md(xmlConfig.Documents.PNummer.Field).ToString().Trim().Replace(".", "{" & ChrW(1) & "}")
								End If
							Next
						' The main document is not split here: a new row places it as a child of
						' the project row with Zeilentyp Positionsdaten, and its children keep
						' their parent. This row also keeps the main document from being removed
						' at the end.
						Case StuecklistentypEnum.Position
							rowParentChild = dtParentChild.NewRow()
							rowParentChild(paramCol.Guid) = dpsGuid
							rowParentChild(paramCol.DpsGuidParent) = parentRow.DpsGuid
							rowParentChild(paramCol.DpsGuidChild) = dpsGuidMain
							rowParentChild(xmlConfig.Preprocessor.Dateiname.Field) = dateiname
							rowParentChild(xmlConfig.Documents.Konfiguration.Field) = konfiguration
							rowParentChild(xmlConfig.Documents.Zuschnittselement.Field) = zuschnittselement
							rowParentChild(xmlConfig.Preprocessor.Zeilentyp.Field) = xmlConfig.Zeilentyp.Positionsdaten
							dtParentChild.Rows.Add(rowParentChild)

							' Numbering as for a part with Position list type; the new
							' main-document row has no PosNr, so it gets "1", and as it matches
							' the main file name its output is the main position number.
							Dim rowsPos = From r As DataRow In dtParentChild.Rows.Cast(Of DataRow)() Where Not r("Attribute01").ToString.Equals("<SWOOD-XML>") Select r
							For Each row1 In rowsPos
								If String.IsNullOrEmpty(row1(paramCol.PosNr).ToString()) Then
									row1(paramCol.PosNr) = "1"
								End If
								row1(paramCol.PosNrDat) = posNr
								If dateiname.Equals(row1.Item(xmlConfig.Documents.Dateiname.Field).ToString(), StringComparison.OrdinalIgnoreCase) Then
									row1(paramCol.PosNrAusgabe) = posNr
								Else
									If stuecklistenexplorer Then
										row1(paramCol.PosNrAusgabe) = row1(paramCol.PosNr).ToString()
									Else
										row1(paramCol.PosNrAusgabe) = posNr & "." & row1(paramCol.PosNr).ToString()
									End If
								End If
							Next
					End Select
			End Select

			' The project row carries no position and no quantity: with Menge empty QuantityCount
			' counts it as 1, and its empty output number leaves the Zeilentyp at Projektdaten.
			parentRow.pc(paramCol.PosNr) = DBNull.Value
			parentRow.pc(paramCol.PosNrDat) = DBNull.Value
			parentRow.pc(paramCol.PosNrAusgabe) = DBNull.Value
			parentRow.pc(paramCol.PosNrAusgabePosNr) = DBNull.Value
			parentRow.pc(paramCol.PosNrAusgabeLfdNr) = DBNull.Value
			parentRow.pc(paramCol.Menge) = DBNull.Value
			parentRow.pc(paramCol.MengeSwxEbene) = DBNull.Value
			parentRow.pc(paramCol.GesamtMengeEbene) = DBNull.Value
			parentRow.pc(paramCol.Menge2teEbeneEbene) = DBNull.Value
			parentRow.pc(paramCol.Menge3teEbeneEbene) = DBNull.Value

			Dim stuecklistentypTmp As String

			' Final pass over all non-SWOOD-XML rows: output number, row type, split number parts,
			' quantities and the output fields, in that order.
			For Each row As DataRow In dtParentChild.Rows.Cast(Of DataRow)().Where(Function(r) Not r("Attribute01").ToString.Equals("<SWOOD-XML>"))
				' This covers a part or an assembly whose list type is not Position. A document
				' with Position list type keeps the output numbers already set above.
				If (modelTypeSwx = ModelType.[Part] OrElse modelTypeSwx = ModelType.Assembly) AndAlso Not stuecklistentyp = StuecklistentypEnum.Position Then
					' For a dotted PosNr the loop climbs past ancestors whose PosNr is also dotted
					' and takes PosNrDat from the first undotted one; if no parent row is found,
					' the row's own PosNrDat stays.
					Dim posNrTmp As String = row(paramCol.PosNr).ToString
					Dim posNrDatTmp As String = row(paramCol.PosNrDat).ToString
					If posNrTmp.Contains(".") Then
						Dim parentGuid As String
						parentGuid = row(paramCol.DpsGuidParent).ToString
						While Not String.IsNullOrEmpty(parentGuid)
							dvParentChild.RowFilter = $"{paramCol.DpsGuidChild}='{parentGuid}' AND ISNULL({CParentChildSwoodXmlAttribute},'')<>'{CParentChildSwoodXmlValue}'"
							parentGuid = String.Empty
							If dvParentChild.Count > 0 Then
								If dvParentChild(0)(paramCol.PosNr).ToString.Contains(".") Then
									' Eine Baugruppe, erste Ebene wird hochgehopt
									parentGuid = dvParentChild(0)(paramCol.DpsGuidParent).ToString
								Else
									' Hier ist das erste Bauteil, auch dessen Position muss benutzt werden
									posNrDatTmp = dvParentChild(0)(paramCol.PosNrDat).ToString
								End If
							End If
						End While
					End If
					' The part before the first dot is replaced by the position source. Example:
					' PosNr "3.2" with ancestor PosNrDat "A7" gives "A7.2"; an undotted PosNr
					' takes PosNrDat whole, and without PosNrDat the PosNr is used unchanged.
					If String.IsNullOrEmpty(posNrDatTmp) Then
						row(paramCol.PosNrAusgabe) = posNrTmp
					Else
						If posNrTmp.Contains(".") Then
							posNrTmp = posNrDatTmp & Mid(posNrTmp, InStr(posNrTmp, "."))
						Else
							posNrTmp = posNrDatTmp
						End If
						row(paramCol.PosNrAusgabe) = posNrTmp
					End If
				End If

				' stuecklistentypTmp holds the output position number here; dotted numbers mark
				' Teiledaten, undotted ones Positionsdaten, and an empty one keeps the type set
				' earlier.
				stuecklistentypTmp = row(paramCol.PosNrAusgabe).ToString

				If Not String.IsNullOrEmpty(stuecklistentypTmp) Then
					If stuecklistentypTmp.Contains(".") Then
						row(xmlConfig.Preprocessor.Zeilentyp.Field) = xmlConfig.Zeilentyp.Teiledaten
					Else
						row(xmlConfig.Preprocessor.Zeilentyp.Field) = xmlConfig.Zeilentyp.Positionsdaten
					End If
				End If
				' Splits at the first dot only. Example: "7.3.1" gives PosNr "7" and LfdNr "3.1";
				' an undotted number sets only PosNrAusgabePosNr.
				If InStr(stuecklistentypTmp, ".") > 0 Then
					row(paramCol.PosNrAusgabePosNr) = stuecklistentypTmp.Split("."c)(0)
					row(paramCol.PosNrAusgabeLfdNr) = Mid(stuecklistentypTmp, InStr(stuecklistentypTmp, ".") + 1)
				Else
					row(paramCol.PosNrAusgabePosNr) = stuecklistentypTmp
				End If

				' Products are computed only while still empty. For TotalQuantity, QuantityCount
				' writes each ancestor's GesamtMengeEbene itself, so ancestors reached later skip
				' the recursion.
				If IsDBNull(row(paramCol.MengeSwxEbene)) Then row(paramCol.MengeSwxEbene) = QuantityCount(dtParentChild, row, QuantityTypeEnum.SwxQuantity, parentRow.DpsGuid, paramCol)
				If IsDBNull(row(paramCol.GesamtMengeEbene)) Then row(paramCol.GesamtMengeEbene) = QuantityCount(dtParentChild, row, QuantityTypeEnum.TotalQuantity, parentRow.DpsGuid, paramCol)
				If IsDBNull(row(paramCol.Menge2teEbeneEbene)) Then row(paramCol.Menge2teEbeneEbene) = QuantityCount(dtParentChild, row, QuantityTypeEnum.StructuralQuantitySecondLevel, parentRow.DpsGuid, paramCol)
				If IsDBNull(row(paramCol.Menge3teEbeneEbene)) Then row(paramCol.Menge3teEbeneEbene) = QuantityCount(dtParentChild, row, QuantityTypeEnum.StructuralQuantityThirdLevel, parentRow.DpsGuid, paramCol)

				' The four output quantities are rebuilt from the products on each row; the
				' Projektdaten row matches none of the branches below and keeps all four empty.
				row(paramCol.MengeSwx) = DBNull.Value
				row(paramCol.GesamtMenge) = DBNull.Value
				row(paramCol.Menge2teEbene) = DBNull.Value
				row(paramCol.Menge3teEbene) = DBNull.Value
				If Not IsDBNull(row(paramCol.MengeSwxEbene)) OrElse Not IsDBNull(row(paramCol.GesamtMengeEbene)) _
					OrElse Not IsDBNull(row(paramCol.Menge2teEbeneEbene)) OrElse Not IsDBNull(row(paramCol.Menge3teEbeneEbene)) Then
					Dim batchMultiplier As Long = 1
					' This is the batch multiplier. With the Projekt flag it starts at the main
					' document's BMenge. With the Position flag it is further multiplied by the
					' BMenge of every row on the path to the root, the row itself included.
					' Example: bmenge 5, flags 3 and path BMenge 2, 1, 1 give 10. CLng rounds
					' decimals to even, so 2.5 becomes 2.
					If (bmengevonTmp And BMengeVonEnum.Projekt) > 0 AndAlso IsNumeric(bmenge) Then
						batchMultiplier = CLng(bmenge)
					End If
					If (bmengevonTmp And BMengeVonEnum.Position) > 0 Then
						Dim listRows As List(Of DataRow)
						listRows = GetStructureRows(row, dtParentChild, paramCol)
						For Each row1 As DataRow In listRows
							If IsNumeric(row1(paramCol.BMenge).ToString()) Then
								batchMultiplier = batchMultiplier * CLng(row1(paramCol.BMenge).ToString())
							End If
						Next
					End If

					' MengeSwx uses the row's own Menge, not the cumulative product, and the
					' Projektdaten row gets none. Example: Menge 3, cumulative 6 and batchMultiplier 5 give
					' MengeSwx 15 and GesamtMenge 30.
					If Not IsDBNull(row(paramCol.MengeSwxEbene)) AndAlso Not row(xmlConfig.Preprocessor.Zeilentyp.Field).ToString.Equals(xmlConfig.Zeilentyp.Projektdaten) Then
						If Not IsNumeric(row(paramCol.Menge).ToString()) Then
							row(paramCol.Menge) = "1"
						End If
						row(paramCol.MengeSwx) = (row(paramCol.Menge) * batchMultiplier).ToString()
					End If

					If Not IsDBNull(row(paramCol.GesamtMengeEbene)) AndAlso Not row(xmlConfig.Preprocessor.Zeilentyp.Field).ToString.Equals(xmlConfig.Zeilentyp.Projektdaten) Then
						row(paramCol.GesamtMenge) = (row(paramCol.GesamtMengeEbene) * batchMultiplier).ToString()
					End If

					If Not IsDBNull(row(paramCol.Menge2teEbeneEbene)) Then
						Select Case row(xmlConfig.Preprocessor.Zeilentyp.Field).ToString
							Case xmlConfig.Zeilentyp.Positionsdaten
								If Not IsNumeric(row(paramCol.Menge).ToString()) Then
									row(paramCol.Menge) = "1"
								End If
								row(paramCol.Menge2teEbene) = (row(paramCol.Menge) * batchMultiplier).ToString()
							Case xmlConfig.Zeilentyp.Teiledaten
								' Teiledaten rows with more than two number segments, such as
								' 12.2.1, take the cumulative product without batchMultiplier. Shallower ones,
								' such as 12.2, take their own Menge, also without batchMultiplier.
								' Positionsdaten rows take Menge times batchMultiplier.
								If row(paramCol.PosNrAusgabe).ToString.Split("."c).Count > 2 Then
									row(paramCol.Menge2teEbene) = row(paramCol.Menge2teEbeneEbene).ToString()
								Else
									If Not IsNumeric(row(paramCol.Menge).ToString()) Then
										row(paramCol.Menge) = "1"
									End If
									row(paramCol.Menge2teEbene) = row(paramCol.Menge)
								End If
						End Select
					End If

					If Not IsDBNull(row(paramCol.Menge3teEbeneEbene)) Then
						Select Case row(xmlConfig.Preprocessor.Zeilentyp.Field).ToString
							Case xmlConfig.Zeilentyp.Positionsdaten
								If Not IsNumeric(row(paramCol.Menge).ToString()) Then
									row(paramCol.Menge) = "1"
								End If
								row(paramCol.Menge3teEbene) = (row(paramCol.Menge) * batchMultiplier).ToString()
							Case xmlConfig.Zeilentyp.Teiledaten
								If row(paramCol.PosNrAusgabe).ToString.Split("."c).Count > 3 Then
									row(paramCol.Menge3teEbene) = row(paramCol.Menge3teEbeneEbene).ToString()
								Else
									If Not IsNumeric(row(paramCol.Menge).ToString()) Then
										row(paramCol.Menge) = "1"
									End If
									row(paramCol.Menge3teEbene) = row(paramCol.Menge)
								End If
						End Select
					End If
				End If

				' Copies the temporary results into the fields named by the configuration; the two
				' level quantities are written only when their field names are set.
				row(xmlConfig.Preprocessor.PositionAusgabe.Field) = row(paramCol.PosNrAusgabe)
				row(xmlConfig.Preprocessor.MengeAusgabe.Field) = row(paramCol.MengeSwx)
				row(xmlConfig.Preprocessor.GesamtMenge.Field) = row(paramCol.GesamtMenge)
				If Not String.IsNullOrEmpty(xmlConfig.Preprocessor.Menge2teEbene.Field) Then row(xmlConfig.Preprocessor.Menge2teEbene.Field) = row(paramCol.Menge2teEbene)
				If Not String.IsNullOrEmpty(xmlConfig.Preprocessor.Menge3teEbene.Field) Then row(xmlConfig.Preprocessor.Menge3teEbene.Field) = row(paramCol.Menge3teEbene)

				row(xmlConfig.Preprocessor.PositionPosNr.Field) = row(paramCol.PosNrAusgabePosNr)
				row(xmlConfig.Preprocessor.PositionLfdNr.Field) = row(paramCol.PosNrAusgabeLfdNr)

			Next

			' SWOOD-XML lines to drop are only collected here; they are removed after the edge and
			' dimension passes, which still reach them through rowsComplete.
			Dim rowsDelete As New List(Of StdXml2.MetaDataParentChild2)

			' Each additional line takes its row type from its metadata; lines of the listed types
			' without an article, and program lines without a machine, are marked for deletion,
			' while other types are kept.
			For Each row1 In rowsComplete.Where(Function(item) item.pc("Attribute01").ToString.Equals("<SWOOD-XML>"))
				row1.pc(xmlConfig.Preprocessor.Zeilentyp.Field) = row1.md(xmlConfig.AdditionalLines.Zeilentyp.Field)
				Dim teiletyp As String = row1(xmlConfig.Preprocessor.Zeilentyp, "").ToString
				Select Case teiletyp
					Case xmlConfig.Zeilentyp.TeiledatenKanten
						If String.IsNullOrEmpty(row1(xmlConfig.AdditionalLines.Artikel, "")) Then
							rowsDelete.Add(row1)
						End If
					Case xmlConfig.Zeilentyp.TeiledatenOberflaechen
						If String.IsNullOrEmpty(row1(xmlConfig.AdditionalLines.Artikel, "")) Then
							rowsDelete.Add(row1)
						End If
					Case xmlConfig.Zeilentyp.TeiledatenBelaege
						If String.IsNullOrEmpty(row1(xmlConfig.AdditionalLines.Artikel, "")) Then
							rowsDelete.Add(row1)
						End If
					Case xmlConfig.Zeilentyp.TeiledatenTraeger
						If String.IsNullOrEmpty(row1(xmlConfig.AdditionalLines.Artikel, "")) Then
							rowsDelete.Add(row1)
						End If
					Case xmlConfig.Zeilentyp.TeiledatenLayer
						If String.IsNullOrEmpty(row1(xmlConfig.AdditionalLines.Artikel, "")) Then
							rowsDelete.Add(row1)
						End If
					Case xmlConfig.Zeilentyp.TeiledatenProgramme
						If String.IsNullOrEmpty(row1(xmlConfig.AdditionalLines.Programme_Maschine, "")) Then
							rowsDelete.Add(row1)
						End If
				End Select

			Next

			' Reihenfolge der Kanten bestimmen

			For Each row1 In rowsList.Where(Function(item) {xmlConfig.Zeilentyp.Positionsdaten, xmlConfig.Zeilentyp.Teiledaten, xmlConfig.Zeilentyp.Projektdaten}.ToList().Contains(item.pc(xmlConfig.Preprocessor.Zeilentyp.Field).ToString()))
				' Only main rows of types Positionsdaten, Teiledaten and Projektdaten are handled
				' here; an empty description takes the file name.
				If String.IsNullOrEmpty(row1(xmlConfig.Documents.Beschreibung, "")) Then
					row1(xmlConfig.Documents.Beschreibung, "") = row1(xmlConfig.Documents.Dateiname, "")
				End If

				' Each corner code becomes 0 to 5. A value containing G1 becomes 5 only if edge
				' lines with both ZeilentypIDs of that corner exist; otherwise the leading digit
				' decides, and anything else becomes 0. For VL, 1 and 2 and 3 and 4 are swapped.
				' Example: VL "1G1" without both edges gives "2".
				Dim myKanten As String
				myKanten = row1(xmlConfig.Documents.KantenEckeVL, "")
				Dim VonTmp As String = "F"
				Dim NachTmp As String = "L"
				Select Case True
					Case myKanten Like "*G1*" AndAlso GetChildRows(xmlConfig, rowsComplete.ToList(), row1, xmlConfig.Zeilentyp.TeiledatenKanten, paramCol, VonTmp).Any _
			AndAlso GetChildRows(xmlConfig, rowsComplete.ToList(), row1, xmlConfig.Zeilentyp.TeiledatenKanten, paramCol, NachTmp).Any
						myKanten = "5"
					Case myKanten Like "0*"
						myKanten = "0"
					Case myKanten Like "2*"
						myKanten = "1"
					Case myKanten Like "1*"
						myKanten = "2"
					Case myKanten Like "4*"
						myKanten = "3"
					Case myKanten Like "3*"
						myKanten = "4"
					Case Else
						myKanten = "0"
				End Select
				row1(xmlConfig.Documents.KantenEckeVL, "") = myKanten

				' VR checks edge IDs F and R and keeps the leading digit.
				myKanten = row1(xmlConfig.Documents.KantenEckeVR, "")
				VonTmp = "F"
				NachTmp = "R"
				Select Case True
					Case myKanten Like "*G1*" AndAlso GetChildRows(xmlConfig, rowsComplete.ToList(), row1, xmlConfig.Zeilentyp.TeiledatenKanten, paramCol, VonTmp).Any _
			AndAlso GetChildRows(xmlConfig, rowsComplete.ToList(), row1, xmlConfig.Zeilentyp.TeiledatenKanten, paramCol, NachTmp).Any
						myKanten = "5"
					Case myKanten Like "0*"
						myKanten = "0"
					Case myKanten Like "1*"
						myKanten = "1"
					Case myKanten Like "2*"
						myKanten = "2"
					Case myKanten Like "3*"
						myKanten = "3"
					Case myKanten Like "4*"
						myKanten = "4"
					Case Else
						myKanten = "0"
				End Select
				row1(xmlConfig.Documents.KantenEckeVR, "") = myKanten

				' HL checks edge IDs B and L and keeps the leading digit.
				myKanten = row1(xmlConfig.Documents.KantenEckeHL, "")
				VonTmp = "B"
				NachTmp = "L"
				Select Case True
					Case myKanten Like "*G1*" AndAlso GetChildRows(xmlConfig, rowsComplete.ToList(), row1, xmlConfig.Zeilentyp.TeiledatenKanten, paramCol, VonTmp).Any _
			AndAlso GetChildRows(xmlConfig, rowsComplete.ToList(), row1, xmlConfig.Zeilentyp.TeiledatenKanten, paramCol, NachTmp).Any
						myKanten = "5"
					Case myKanten Like "0*"
						myKanten = "0"
					Case myKanten Like "1*"
						myKanten = "1"
					Case myKanten Like "2*"
						myKanten = "2"
					Case myKanten Like "3*"
						myKanten = "3"
					Case myKanten Like "4*"
						myKanten = "4"
					Case Else
						myKanten = "0"
				End Select
				row1(xmlConfig.Documents.KantenEckeHL, "") = myKanten

				' HR checks edge IDs B and R and swaps digits the way VL does.
				myKanten = row1(xmlConfig.Documents.KantenEckeHR, "")
				VonTmp = "B"
				NachTmp = "R"
				Select Case True
					Case myKanten Like "*G1*" AndAlso GetChildRows(xmlConfig, rowsComplete.ToList(), row1, xmlConfig.Zeilentyp.TeiledatenKanten, paramCol, VonTmp).Any _
			AndAlso GetChildRows(xmlConfig, rowsComplete.ToList(), row1, xmlConfig.Zeilentyp.TeiledatenKanten, paramCol, NachTmp).Any
						myKanten = "5"
					Case myKanten Like "0*"
						myKanten = "0"
					Case myKanten Like "2*"
						myKanten = "1"
					Case myKanten Like "1*"
						myKanten = "2"
					Case myKanten Like "4*"
						myKanten = "3"
					Case myKanten Like "3*"
						myKanten = "4"
					Case Else
						myKanten = "0"
				End Select
				row1(xmlConfig.Documents.KantenEckeHR, "") = myKanten

				' The row's edge lines are sorted by their numeric order value and renumbered from
				' the count down, which reverses the sequence: orders 1, 2, 3 become 3, 2, 1.
				' Empty or non-numeric values sort as 0 under Val. An empty edge reference takes
				' the article.
				Dim tmpOrderByList As List(Of StdXml2.MetaDataParentChild2) = (From item As StdXml2.MetaDataParentChild2 In rowsComplete Where item(xmlConfig.AdditionalLines.Zeilentyp, "").ToString.Equals(xmlConfig.Zeilentyp.TeiledatenKanten, StringComparison.OrdinalIgnoreCase) AndAlso item.DpsGuidParent.Equals(row1.DpsGuid) Select item Order By Val(item(xmlConfig.AdditionalLines.Kanten_Reihenfolge, ""))).ToList()
				If tmpOrderByList.Count > 0 Then
					Dim orderNumber As Integer = tmpOrderByList.Count
					For Each rowKante In tmpOrderByList
						rowKante(xmlConfig.AdditionalLines.Kanten_Reihenfolge, "") = orderNumber.ToString
						orderNumber = orderNumber - 1
						If String.IsNullOrEmpty(rowKante(xmlConfig.AdditionalLines.Kanten_Referenz, "")) Then
							rowKante(xmlConfig.AdditionalLines.Kanten_Referenz, "") = rowKante(xmlConfig.AdditionalLines.Artikel, "")
						End If
					Next
				End If

				' Restores the dots hidden by the placeholder now that the dot-based level logic
				' has run.
				row1(xmlConfig.Documents.Position, "") = row1(xmlConfig.Documents.Position, "").Replace("{" & ChrW(1) & "}", ".")
				row1(xmlConfig.Preprocessor.PositionAusgabe, "") = row1(xmlConfig.Preprocessor.PositionAusgabe, "").Replace("{" & ChrW(1) & "}", ".")
				row1(xmlConfig.Preprocessor.PositionPosNr, "") = row1(xmlConfig.Preprocessor.PositionPosNr, "").Replace("{" & ChrW(1) & "}", ".")
				row1(xmlConfig.Preprocessor.PositionLfdNr, "") = row1(xmlConfig.Preprocessor.PositionLfdNr, "").Replace("{" & ChrW(1) & "}", ".")
			Next

			' Artikelnummern aus Maße übertragen
			For Each row1 In rowsList.Where(Function(item) {"1", "2", "3"}.ToList().Contains(item(xmlConfig.Documents.DateitypSWX, "").ToString()))
				' Rows with file type 1, 2 or 3 get missing dimensions filled; type 3 is neither
				' Part nor Assembly and so takes the non-assembly branch.
				Dim dateitypSWX As ModelType = CType(Val(row1(xmlConfig.Documents.DateitypSWX, "")), ModelType)
				Dim breiteLaenge As String = row1(xmlConfig.Documents.BreiteLaenge, "")
				Dim tiefeBreite As String = row1(xmlConfig.Documents.TiefeBreite, "")
				Dim hoeheDicke As String = row1(xmlConfig.Documents.HoeheDicke, "")

				If String.IsNullOrEmpty(breiteLaenge) OrElse String.IsNullOrEmpty(tiefeBreite) OrElse String.IsNullOrEmpty(hoeheDicke) Then
					' Wenn eines nicht gefüllt ist, dann muss einmal gekuckt werden
					If dateitypSWX = ModelType.Assembly Then
						If String.IsNullOrEmpty(breiteLaenge) Then
							breiteLaenge = row1(xmlConfig.Documents.Breite, "")
						End If
						If String.IsNullOrEmpty(tiefeBreite) Then
							tiefeBreite = row1(xmlConfig.Documents.Tiefe, "")
						End If
						If String.IsNullOrEmpty(hoeheDicke) Then
							hoeheDicke = row1(xmlConfig.Documents.Hoehe, "")
						End If
					Else
						' For non-assemblies a Traeger additional line, if present, supplies the
						' finished dimensions; otherwise the row's own Laenge, Breite and Dicke
						' are used.
						Dim rowsKanteFSK = GetChildRows(xmlConfig, rowsComplete.ToList, row1, xmlConfig.Zeilentyp.TeiledatenTraeger, paramCol).FirstOrDefault
						If rowsKanteFSK Is Nothing Then
							' Hier muss der Teil her
							If String.IsNullOrEmpty(breiteLaenge) Then
								breiteLaenge = row1(xmlConfig.Documents.Laenge, "")
							End If
							If String.IsNullOrEmpty(tiefeBreite) Then
								tiefeBreite = row1(xmlConfig.Documents.Breite, "")
							End If
							If String.IsNullOrEmpty(hoeheDicke) Then
								hoeheDicke = row1(xmlConfig.Documents.Dicke, "")
							End If
						Else
							If String.IsNullOrEmpty(breiteLaenge) Then
								breiteLaenge = rowsKanteFSK(xmlConfig.AdditionalLines.FertigLaenge, "")
							End If
							If String.IsNullOrEmpty(tiefeBreite) Then
								tiefeBreite = rowsKanteFSK(xmlConfig.AdditionalLines.FertigBreite, "")
							End If
							If String.IsNullOrEmpty(hoeheDicke) Then
								hoeheDicke = rowsKanteFSK(xmlConfig.AdditionalLines.FertigDicke, "")
							End If

						End If
					End If

					' Both clean-ups run only when at least one dimension was missing: an article
					' number of "-x-" is cleared, and an empty KantenVorBelag becomes "0" when the
					' row has edge lines.
					If row1(xmlConfig.Documents.Artikelnummer, "").Trim.Equals("-x-") Then
						row1(xmlConfig.Documents.Artikelnummer, "") = String.Empty
					End If

					If String.IsNullOrEmpty(row1(xmlConfig.Documents.KantenVorBelag, "")) Then
						If GetChildRows(xmlConfig, rowsComplete.ToList(), row1, xmlConfig.Zeilentyp.TeiledatenKanten, paramCol).Any Then
							row1(xmlConfig.Documents.KantenVorBelag, "") = "0"
						End If
					End If

				End If

				' A dimension that is not numeric, or is exactly the text "0", is written back
				' empty.
				If breiteLaenge.Length > 0 Then
					If Not IsNumeric(breiteLaenge) OrElse breiteLaenge.Equals("0") Then
						breiteLaenge = ""
					End If
				End If

				If tiefeBreite.Length > 0 Then
					If Not IsNumeric(tiefeBreite) OrElse tiefeBreite.Equals("0") Then
						tiefeBreite = ""
					End If
				End If

				If hoeheDicke.Length > 0 Then
					If Not IsNumeric(hoeheDicke) OrElse hoeheDicke.Equals("0") Then
						hoeheDicke = ""
					End If
				End If

				row1(xmlConfig.Documents.BreiteLaenge, "") = breiteLaenge
				row1(xmlConfig.Documents.TiefeBreite, "") = tiefeBreite
				row1(xmlConfig.Documents.HoeheDicke, "") = hoeheDicke

			Next

			' Removes the marked additional lines from both tables; a line without a metadata row
			' loses only its ParentChild row.
			For Each deleteRow In rowsDelete
				If deleteRow.md IsNot Nothing Then
					dtMetaData.Rows.Remove(deleteRow.md)
				End If
				dtParentChild.Rows.Remove(deleteRow.pc)
			Next

			' If no row has the main document as child, as in every case but the Position
			' assembly, its metadata row is removed together with the rows still under it, such as
			' its SWOOD-XML lines, and their metadata.
			Dim rowsMainCount = From r As DataRow In dtParentChild.Rows Where r(paramCol.DpsGuidChild).ToString.Equals(rowMainDoc(paramCol.DpsGuid))
			If rowsMainCount.Any = False Then
				dtMetaData.Rows.Remove(rowMainDoc)
				Dim rowsDeleteMainDoc = From r As DataRow In dtParentChild.Rows Where r(paramCol.DpsGuidParent).ToString.Equals(dpsGuidMain)
				For Each rowDelPC As DataRow In rowsDeleteMainDoc.ToList()
					Dim rowDelMD As DataRow = (From r As DataRow In dtMetaData.Rows Where r(paramCol.DpsGuid).ToString.Equals(rowDelPC(paramCol.DpsGuidChild).ToString)).FirstOrDefault
					If rowDelMD IsNot Nothing Then
						dtMetaData.Rows.Remove(rowDelMD)
					End If
					dtParentChild.Rows.Remove(rowDelPC)
				Next
			End If

			' The task's stored rows are deleted before the insert, so the rebuilt set replaces
			' them rather than adding to them.
			sql.Execute($"DELETE FROM MetaData WHERE {paramCol.Guid}='{dpsGuidSql}'")
			sql.Execute($"Delete FROM ParentChild WHERE {paramCol.Guid}='{dpsGuidSql}'")

			' ItemArray copies values by position, so source and result tables must keep the same
			' column order.
			For Each r As DataRow In dtMetaData.Rows : dtMetaDataResult.Rows.Add(r.ItemArray) : Next
			For Each r As DataRow In dtParentChild.Rows : dtParentChildResult.Rows.Add(r.ItemArray) : Next

			sql.Insert(dtMetaDataResult)
			sql.Insert(dtParentChildResult)
		End Sub

		''' <summary>
		''' Returns the product of Menge along the row's path up to, but not including, the project
		''' row; a non-numeric Menge counts as 1. On the way it stores each parent's own product in
		''' the column chosen by qt; level only grows with each call. Example: Menge 3 under a
		''' parent with Menge 2 that sits under the project row gives 6, and the parent gets 2.
		''' </summary>
		Private Function QuantityCount(dtParentChild As DataTable, row As DataRow, qt As QuantityTypeEnum, projectDpsGuid As String, col As ColumnDefinition, Optional level As Integer = 0) As Long
			Dim result As Long = 1

			If IsNumeric(row(col.Menge).ToString()) Then
				result = CLng(row(col.Menge).ToString())
			End If

			' Recursion stops at a row whose parent is the project row, compared
			' case-insensitively, or when no non-SWOOD-XML parent row exists.
			If Not row(col.DpsGuidParent).ToString.Equals(projectDpsGuid, StringComparison.OrdinalIgnoreCase) Then
				Dim r = (From r1 As Object In dtParentChild.Rows.Cast(Of Object) Where r1(col.DpsGuidChild).ToString.Equals(row(col.DpsGuidParent).ToString, StringComparison.OrdinalIgnoreCase) AndAlso Not r1("Attribute01").ToString.Equals("<SWOOD-XML>")).FirstOrDefault

				If r IsNot Nothing Then
					Dim quantityColumn As String = String.Empty
					Select Case qt
						Case QuantityTypeEnum.SwxQuantity
							quantityColumn = col.MengeSwx
						Case QuantityTypeEnum.TotalQuantity
							quantityColumn = col.GesamtMengeEbene
						Case QuantityTypeEnum.StructuralQuantitySecondLevel
							quantityColumn = col.Menge2teEbene
						Case QuantityTypeEnum.StructuralQuantityThirdLevel
							quantityColumn = col.Menge3teEbene
					End Select
					If Not String.IsNullOrEmpty(quantityColumn) Then
						r(quantityColumn) = QuantityCount(dtParentChild, r, qt, projectDpsGuid, col, level + 1)
					End If
					result = result * r(quantityColumn)
				End If
			End If

			QuantityCount = result
		End Function

		''' <summary>
		''' Maps the text case-insensitively: "position" and "komponente" select those types,
		''' anything else, including "Projekt" or empty, gives defaultValue. Example: "POSITION"
		''' gives Position, while "Projekt" with default Komponente gives Komponente.
		''' </summary>
		Friend Shared Function GetStucklistenTyp(valueMetaData As String, defaultValue As StuecklistentypEnum) As StuecklistentypEnum
			Dim stucklistenTmp As New StuecklistentypEnum
			stucklistenTmp = defaultValue

			'Export nur Komponente und Position in die Tabelle
			Select Case valueMetaData.ToLower
				Case "Position".ToLower
					stucklistenTmp = StuecklistentypEnum.Position
				Case "Komponente".ToLower
					stucklistenTmp = StuecklistentypEnum.Komponente
			End Select

			GetStucklistenTyp = stucklistenTmp

		End Function

		''' <summary>
		''' Returns the row followed by its ancestors, nearest first and topmost last, following
		''' DPSGUIDParent to the first non-SWOOD-XML row with that child GUID, compared
		''' case-insensitively; the walk ends when no such row is found.
		''' </summary>
		Private Function GetStructureRows(pc As DataRow, dtParentChild As DataTable, col As ColumnDefinition) As List(Of DataRow)
			Dim result As New List(Of DataRow)
			Dim actChild As DataRow

			actChild = pc
			While True
				result.Add(actChild)
				Dim parentRow = dtParentChild.Rows.Cast(Of Object).Where(Function(r) r(col.DpsGuidChild).ToString.Equals(actChild(col.DpsGuidParent).ToString, StringComparison.OrdinalIgnoreCase) AndAlso Not r("Attribute01").ToString.Equals("<SWOOD-XML>")).FirstOrDefault
				If parentRow Is Nothing Then
					Exit While
				Else
					actChild = parentRow
				End If
			End While
			Return result
		End Function

		''' <summary>
		''' Returns the additional lines of type zeilentyp, compared case-insensitively, whose
		''' parent equals the given row's DPSGUIDChild; a zeilentypId other than Nothing also
		''' requires a matching ZeilentypID. The parent comparison is case-sensitive.
		''' </summary>
		Private Function GetChildRows(erp As IStdXml2, mdpcList As List(Of StdXml2.MetaDataParentChild2),
			mdpc As StdXml2.MetaDataParentChild2, zeilentyp As String, col As ColumnDefinition, Optional zeilentypId As String = Nothing) As List(Of StdXml2.MetaDataParentChild2)

			Dim dpsGuid As String = mdpc.pc(col.DpsGuidChild).ToString()

			Return (From item As StdXml2.MetaDataParentChild2 In mdpcList Where item(erp.AdditionalLines.Zeilentyp, "").ToString.Equals(zeilentyp, StringComparison.OrdinalIgnoreCase) AndAlso (zeilentypId Is Nothing OrElse item(erp.AdditionalLines.ZeilentypID, "").ToString.Equals(zeilentypId, StringComparison.OrdinalIgnoreCase)) AndAlso item.DpsGuidParent.Equals(dpsGuid) Select item).ToList()
		End Function

	End Class

End Namespace
