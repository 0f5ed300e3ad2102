' Writes an export text file from the MetaData and ParentChild rows stored under one task id, with
' sections laid out as an OsdXml definition file describes. Run checks the inputs, reads both
' tables, then walks projects, their positions and each position's parts, calling ExportRow for
' every section in a fixed order. GetTeileList gathers a position's parts and nested subparts, and
' TeilSort orders them by output position. VersionOk filters both sections and parameters by the
' selected Version, so one definition file can yield S, XL or XXL output.
Imports System.ComponentModel
Imports QuateTor.Interfaces

Imports System.IO
Imports System.Text
Imports QuateTor.Actions.SWOOD.OsdXml

''' <summary>
''' Marked obsolete in favour of OsdPost; sub-actions and timeouts are switched off for it.
''' </summary>
<Interfaces.Action("{3958FB28-A3CF-4179-B2B3-10C5D6285A0F}", Name:="OsdPostprocessorOld", Title:="OsdPostprocessorOld_Title", Description:="OsdPostprocessor_Description", Category:="Global_Category_SwoodExportOld", Position:=4, AllowSubAction:=False, UseTimeout:=False), Obsolete("Use OsdPost instead")> _
Public Class OsdPostprocessor
	Implements IAction

	''' <summary>
	''' Pairs a MetaData row with the ParentChild row it was joined to, so parts can be sorted and
	''' exported as one item.
	''' </summary>
	Private Class MetaDataParentChild
		Private _md As DataRow = Nothing
		Private _pc As DataRow = Nothing
		Public ReadOnly Property md As DataRow
			Get
				Return _md
			End Get
		End Property
		Public ReadOnly Property pc As DataRow
			Get
				Return _pc
			End Get
		End Property

		Sub New(ByVal md As DataRow, ByVal pc As DataRow)
			_md = md
			_pc = pc
		End Sub
	End Class
	''' <summary>
	''' Orders parts by their PositionAusgabe text, read through the OsdXml column mapping.
	''' </summary>
	Private Class TeilSort
		Implements IComparer(Of MetaDataParentChild)
		Private _osd As OsdXml

		Sub New(ByVal osd As OsdXml)
			_osd = osd
		End Sub

		Public Function Compare(ByVal x As MetaDataParentChild, ByVal y As MetaDataParentChild) As Integer Implements System.Collections.Generic.IComparer(Of MetaDataParentChild).Compare
			' Null items sort before any non-null item.
			If x Is Nothing Then
				If y Is Nothing Then
					' If x is null and y is null, they're
					' equal. 
					Return 0
				Else
					' If x is null and y is not null, y
					' is greater.
					Return -1
				End If
			Else
				' If x is not null...
				If y Is Nothing Then
					' ...and y is null, x is greater.
					Return 1

				Else
					Return ToComparableString(CStr(x.pc(_osd.ParentChild.PositionAusgabe))).CompareTo(ToComparableString(CStr(y.pc(_osd.ParentChild.PositionAusgabe))))
				End If
			End If
		End Function
		''' <summary>
		''' Pads each dot-separated segment to five digits, so "2.9" becomes "00002.00009" and
		''' "2.10" becomes "00002.00010", and 2.9 sorts before 2.10. Longer segments are kept whole.
		''' </summary>
		Private Function ToComparableString(ByVal input As String) As String
			Return String.Join(".", input.Split("."c).Select(Function(x) x.PadLeft(5, "0"c)))
		End Function
	End Class

	''' <summary>
	''' Ordered S &lt; XL &lt; XXL. VersionOk treats each level as including every lower one.
	''' </summary>
	Public Enum VersionEnum
		<Description("S")>
		Version_7_3_2_S = 1
		<Description("XL")>
		Version_7_3_2_XL = 2
		<Description("XXL")>
		Version_7_3_2_XXL = 3
	End Enum

	' >>> Task inputs
	<CategoryOrder("Global_Category_Input", 1)>
	<DisplayName("Global_DpsTaksId_DisplayName")>
	<Description("Global_DpsTaksId_Import_Description")>
	<PropertyOrder(1)>
	<Required()>
	<VariableAttribute()>
	Public Property DpsTaskId As String = "%GUID%" 'needed to import Metadata and Parentchild table

	<CategoryOrder("Global_Category_Input", 1)>
	<DisplayName("OsdPreprocessor_XmlFile_DisplayName")>
	<Description("OsdPreprocessor_XmlFile_Description")>
	<PropertyOrder(2)>
	<Required()>
	<Interfaces.FileAttribute(Interfaces.FileAttribute.FileDialog.OpenFileDialog, "OsdPreprocessor_XmlFile_DialogTitle", "OsdPreprocessor_XmlFile_DialogFilter")>
	<VariableAttribute()>
	Public Property XmlFile As String = "OSD.xml"  ' xml file which is used for the export

	<CategoryOrder("Global_Category_Input", 1)>
	<DisplayName("OsdExport_Version_DisplayName")>
	<Description("OsdExport_Version_Description")>
	<PropertyOrder(3)>
	Public Property Version As VersionEnum = VersionEnum.Version_7_3_2_XXL
	' <<< Task input

	' >>> Task Datasource
	<CategoryOrder("Global_Category_Datasource", 2)>
	<DisplayName("Global_Datasource_DisplayName")>
	<Description("Global_Datasource_Description")>
	<DefaultValue("Global_Datasource_DefaultValue")>
	<PropertyOrder(1)>
	<Required()>
	<VariableAttribute(True)>
	Public Property Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue
	' <<< Task Datasource

	' >>> Task outputs
	<CategoryOrder("Global_Category_Output", 3)>
	<DisplayName("OsdPostprocessor_StkFile_DisplayName")>
	<Description("OsdPostprocessor_StkFile_Description")>
	<PropertyOrder(1)>
	<VariableAttribute()>
	<Required()>
	Public Property StkFile As String = ""
	' <<< Task outputs

	Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
		If String.IsNullOrEmpty(DpsTaskId) Then
			Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDpsTaksId)
		End If
		' The value is resolved as a variable first, then turned into a full path by the context.
		Dim resolvedXmlFile = context.PathCompletion(context.Variable.Resolve(XmlFile))
		If String.IsNullOrEmpty(XmlFile) Then
			Throw New ApplicationException(My.Resources.Language.OsdPreprocessor_Msg_XmlFileMustBeSubmitted)
		End If
		If String.IsNullOrEmpty(resolvedXmlFile) Then
			Throw New ApplicationException(My.Resources.Language.OsdPreprocessor_Msg_NoXmlFileInVariable)
		End If

		Dim exportFile = context.PathCompletion(context.Variable.Resolve(Me.StkFile))
		If String.IsNullOrEmpty(exportFile) Then
			Throw New ApplicationException(My.Resources.Language.Global_Msg_ExportFileMustBeSubmitted)
		End If
		Dim dbDatasource As Dictionary(Of String, Object) = Nothing
		' Datasource names a variable whose value must be a dictionary that
		' SqlUtil.CheckDatasource accepts; a value of another type makes CType throw.
		dbDatasource = CType(context.Variable.[Get](Datasource), Dictionary(Of String, Object))
		If dbDatasource Is Nothing OrElse Not SqlUtil.CheckDatasource(dbDatasource) Then
			Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Datasource))
		End If
		Dim db As New SqlUtil(dbDatasource)

		Dim osd As New OsdXml(resolvedXmlFile)

		Dim taskId As String = context.Variable.Resolve(DpsTaskId)
		' Doubling single quotes keeps the id inside the SQL literal, e.g. a'b becomes a''b; an id
		' that resolves to Nothing becomes empty.
		Dim sqlTaskId As String = If(taskId, "").Replace("'", "''")
		Dim dtMetaData As DataTable = db.Read(String.Format("SELECT * FROM MetaData WHERE GUID='{0}'", sqlTaskId), False)
		Dim dtParentChild As DataTable = db.Read(String.Format("SELECT * FROM ParentChild WHERE GUID='{0}'", sqlTaskId), False)
		osd.CheckColumnsExists(dtMetaData, dtParentChild)

		Dim dvMetaData As DataView = New DataView(dtMetaData)

		' Append is False, so an existing file is overwritten; the Finally block closes it even
		' when the export throws.
		Dim sw As New StreamWriter(exportFile, False, Encoding.Default) With {.NewLine = Nothing}
		Try
		' Header block: caption, key, then the selected level as text.
		sw.WriteLine("//Version//")
		sw.WriteLine("#version")
		Select Case Version
			Case VersionEnum.Version_7_3_2_XXL
				sw.WriteLine("XXL")
			Case VersionEnum.Version_7_3_2_XL
				sw.WriteLine("XL")
			Case VersionEnum.Version_7_3_2_S
				sw.WriteLine("S")
		End Select
		' Projects are ParentChild rows whose line type equals Projektdaten.TypeName, ignoring
		' case, joined to MetaData on GUID and DPSGUIDChild = DPSGUID; rows with no match on both
		' keys are dropped by the inner join.
		For Each projekt In (From pc As DataRow In dtParentChild.Rows
												 Join md As DataRow In dtMetaData.Rows
														 On pc("GUID") Equals md("GUID") And pc("DPSGUIDChild") Equals md("DPSGUID")
												 Select pc, md).Where(Function(a) a.pc(osd.ParentChild.Zeilentyp).ToString.Equals(osd.Projektdaten.TypeName, StringComparison.OrdinalIgnoreCase)).ToList
			' The caption is forced here, so each project opens with its section even when none of
			' its fields has a value.
			ExportRow(projekt.md, projekt.pc, osd.Projektdaten, "//Projektdaten//", sw, True)
			' Positions are the children of this project, ordered by Val of their position number:
			' "10" follows "9", "3a" reads as 3 and a non-numeric value as 0.
			For Each pos In (From pc As DataRow In dtParentChild.Rows
										 Join md As DataRow In dtMetaData.Rows
												 On pc("GUID") Equals md("GUID") And pc("DPSGUIDChild") Equals md("DPSGUID") _
										 Where pc(osd.ParentChild.Zeilentyp).ToString.Equals(osd.Positionsdaten.TypeName, StringComparison.OrdinalIgnoreCase) And
												pc("DPSGUIDParent").ToString.Equals(projekt.pc("DPSGUIDChild"))
										 Order By Val(pc(osd.ParentChild.PositionPosNr))
										 Select pc, md).ToList
				ExportRow(pos.md, pos.pc, osd.Positionsdaten, "//Positionsdaten//", sw)
				ExportRow(pos.md, pos.pc, osd.Belagsdaten, "//Belagsdaten//", sw)
				' The part list for this position includes subparts at every depth.
				Dim Teile As List(Of MetaDataParentChild) = GetTeileList(dtMetaData, dtParentChild, pos.pc("DPSGUIDChild").ToString, osd)
				' List.Sort is not stable, so parts with equal PositionAusgabe keys may come out
				' in any order.
				Teile.Sort(New TeilSort(osd))
				For Each Teil In Teile
					' Each part writes its sections in this fixed order, before the next part
					' starts.
					ExportRow(Teil.md, Teil.pc, osd.Teiledaten, "//Teiledaten//", sw)
					ExportRow(Teil.md, Teil.pc, osd.KantenskizzeKantelinks, "//Kantenskizze-Kantelinks//", sw)

					ExportRow(Teil.md, Teil.pc, osd.KantenskizzeKanterechts, "//Kantenskizze-Kanterechts//", sw)
					ExportRow(Teil.md, Teil.pc, osd.KantenskizzeKantevorne, "//Kantenskizze-Kantevorne//", sw)
					ExportRow(Teil.md, Teil.pc, osd.KantenskizzeKantehinten, "//Kantenskizze-Kantehinten//", sw)
					ExportRow(Teil.md, Teil.pc, osd.KantenskizzeKanteoben, "//Kantenskizze-Kanteoben//", sw)
					ExportRow(Teil.md, Teil.pc, osd.KantenskizzeKanteunten, "//Kantenskizze-Kanteunten//", sw)
					ExportRow(Teil.md, Teil.pc, osd.KantenskizzeFurnier, "//Kantenskizze-Furnier//", sw)
					ExportRow(Teil.md, Teil.pc, osd.KantenskizzeRichtung, "//Kantenskizze-Richtung//", sw)
					ExportRow(Teil.md, Teil.pc, osd.FreieFelder, "//Freie-Felder//", sw)
					ExportRow(Teil.md, Teil.pc, osd.NcDestination, "//NC-Destination//", sw)

					ExportRow(Teil.md, Teil.pc, osd.Arbeitsgaenge, "//Arbeitsgaenge//", sw)
				Next
				' These position sections follow all of the position's parts.
				ExportRow(pos.md, pos.pc, osd.Fremdleistung, "//Fremdleistung//", sw)
				ExportRow(pos.md, pos.pc, osd.Sollstunden, "//Sollstunden//", sw)
				ExportRow(pos.md, pos.pc, osd.Endberechnung, "//Endberechnung//", sw)
			Next
			' Project info closes each project, after all of its positions.
			ExportRow(projekt.md, projekt.pc, osd.Projektinfo, "//Projektinfo//", sw)
		Next

		sw.Flush()
		Finally
			sw.Close()
		End Try
	End Sub

	Private Function GetTeileList(ByVal dtMetaData As DataTable, ByVal dtParentChild As DataTable, ByVal guid As String, ByVal osd As OsdXml) As List(Of MetaDataParentChild)
		' Same join as in Run, limited to part rows whose parent is the given id.
		Dim teile = (From pc As DataRow In dtParentChild.Rows
								 Join md As DataRow In dtMetaData.Rows
										 On pc("GUID") Equals md("GUID") And pc("DPSGUIDChild") Equals md("DPSGUID") _
								 Where pc(osd.ParentChild.Zeilentyp).ToString.Equals(osd.Teiledaten.TypeName, StringComparison.OrdinalIgnoreCase) And
										pc("DPSGUIDParent").ToString.Equals(guid)
								 Select pc, md).ToList
		Dim l As New List(Of MetaDataParentChild)
		For Each teil In teile
			l.Add(New MetaDataParentChild(teil.md, teil.pc))
			' Depth first: each part is followed at once by its own subparts, then its next
			' sibling. The sort in Run later replaces this order.
			Dim l2 As List(Of MetaDataParentChild) = GetTeileList(dtMetaData, dtParentChild, CStr(teil.pc("DPSGUIDChild")), osd)
			If l2.Count > 0 Then
				l.AddRange(l2)
			End If
		Next
		Return l
	End Function
	''' <summary>
	''' Writes a section as a blank line and the caption, then one name line and one value line per
	''' filled parameter. The caption is written only once, before the first value, unless
	''' alwaysWriteCaption puts it first.
	''' </summary>
	Private Sub ExportRow(ByVal md As DataRow, ByVal pc As DataRow, ByVal osd As OsdXml.OsdXmlType, ByVal caption As String, ByVal sw As StreamWriter, Optional alwaysWriteCaption As Boolean = False)
		If VersionOk(osd.Version) Then
			Dim once As Boolean = True
			If alwaysWriteCaption Then
				sw.WriteLine("")
				sw.WriteLine(caption)
				once = False
			End If
			For Each p In osd.Parameter
				' A parameter is skipped when its version is above the selected level or when its
				' Table or Field is empty.
				If VersionOk(p.Version) AndAlso Not String.IsNullOrEmpty(p.Table) AndAlso Not String.IsNullOrEmpty(p.Field) Then
					Dim myDr As DataRow = Nothing
					' Table is matched ignoring case; any name other than the two tables leaves
					' myDr Nothing, and the parameter is skipped.
					Select Case p.Table.ToLower
						Case "metadata"
							myDr = md

						Case "parentchild"
							myDr = pc
					End Select
					If myDr IsNot Nothing AndAlso myDr.Table.Columns.Contains(p.Field) Then
						' Empty values and DBNull, whose ToString is empty, write nothing, so a
						' section with no filled field leaves no trace unless its caption is
						' forced.
						If Not String.IsNullOrEmpty(myDr(p.Field).ToString) Then
							If once Then
								sw.WriteLine("")
								sw.WriteLine(caption)
								once = False
							End If
							sw.WriteLine(p.Name)
							sw.WriteLine(myDr(p.Field).ToString)
						End If
					End If
				End If
			Next
		End If
	End Sub

	''' <summary>
	''' Example: with Version XL, an S or XL item passes and an XXL item is dropped; XXL passes
	''' every item.
	''' </summary>
	Private Function VersionOk(ByVal vers As VersionEnum) As Boolean
		Select Case Version
			Case VersionEnum.Version_7_3_2_S
				Return vers = VersionEnum.Version_7_3_2_S
			Case VersionEnum.Version_7_3_2_XL
				Return vers = VersionEnum.Version_7_3_2_S Or vers = VersionEnum.Version_7_3_2_XL
			Case VersionEnum.Version_7_3_2_XXL
				Return True
		End Select
		' Reached only when Version holds a value outside the three members.
		Return False
	End Function
End Class
