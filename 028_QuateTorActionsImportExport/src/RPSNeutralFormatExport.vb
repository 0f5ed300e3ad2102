' Export action that writes the MetaData rows of one task as an XML file in the neutral FileList
' format. Run first checks its inputs in order: task id, datasource variable, then output file
' name. It then obtains an alias set from AliasSetsUtil, reads every MetaData row whose GUID
' equals the task id, and turns each row into an RPS.FileType through FillElementFromDataRow. The
' rows are collected in an RPS.FileListType and saved with its default UTF-8 Save. If no row
' matches, a warning is logged and no file is written.
Imports System.Collections.Generic
Imports System.IO
Imports System.Data
Imports System.Xml.Serialization

Imports QuateTor.Actions
Imports QuateTor.Interfaces
Imports Microsoft.VisualBasic

<QuateTor.Interfaces.ActionAttribute("{7ACD6CF5-B030-4392-9FEE-EFF9F3F248D8}", _
 Name:="RPSNeutralformatExport", _
 Title:="RPSNeutralformatExport_Title", _
 Description:="RPSNeutralformatExport_Description", _
 Category:="Global_Category_XmlExport", _
 Position:=12, _
 AllowSubAction:=False, _
 UseTimeout:=False)> _
Public Class RPSNeutralformatExport
	Implements IAction

	''' <summary>
	''' Default alias text: the eleven attribute names of RPS.FileType, one per line and separated
	''' by CRLF. The Value text property is not among them.
	''' </summary>
	Private Const CMetaDataAliasList As String = "FileName" & ControlChars.CrLf & _
										   "Description" & ControlChars.CrLf & _
										   "Path" & ControlChars.CrLf & _
										   "Version" & ControlChars.CrLf & _
										   "RepositoryTarget" & ControlChars.CrLf & _
										   "CategoryTarget" & ControlChars.CrLf & _
										   "EntityType" & ControlChars.CrLf & _
										   "CodEntity" & ControlChars.CrLf & _
										   "ParentCode" & ControlChars.CrLf & _
										   "ParentVersion" & ControlChars.CrLf & _
										   "ParentTask"

#Region " Properties "

	''' <summary>
	''' Resolved through the run context at run time; the result must not be empty and is matched
	''' against the GUID column of MetaData.
	''' </summary>
	Private _DpsTaskId As String = ""
	<QuateTor.Interfaces.CategoryOrderAttribute("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
	<System.ComponentModel.DisplayName("Global_DpsTaskId_DisplayName"), System.ComponentModel.Description("Global_DpsTaskId_Description")>
	<QuateTor.Interfaces.PropertyOrderAttribute(1), QuateTor.Interfaces.Variable(False), Required()>
	Public Property DpsTaskId() As String
		Get
			Return Me._DpsTaskId
		End Get
		Set(ByVal Value As String)
			Me._DpsTaskId = Value
		End Set
	End Property

	''' <summary>
	''' Passed straight to AliasSetsUtil.GetAliasSet together with MetaDataAlias; this class does
	''' not read it anywhere else.
	''' </summary>
	Private _UseAliasSets As Boolean = False
	<QuateTor.Interfaces.CategoryOrderAttribute("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
	<System.ComponentModel.DisplayName("Global_UseAliasSets_DisplayName"), System.ComponentModel.Description("Global_UseAliasSets_Description")>
	<QuateTor.Interfaces.PropertyOrderAttribute(2)>
	Public Property UseAliasSets() As Boolean
		Get
			Return Me._UseAliasSets
		End Get
		Set(ByVal value As Boolean)
			Me._UseAliasSets = value
		End Set
	End Property

	Private _MetaDataAlias As String = CMetaDataAliasList
	<QuateTor.Interfaces.CategoryOrderAttribute("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
	<System.ComponentModel.DisplayName("Global_MetaDataAlias_DisplayName"), System.ComponentModel.Description("Global_MetaDataAlias_Description")>
	<System.ComponentModel.Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor))>
	<QuateTor.Interfaces.PropertyOrderAttribute(3), QuateTor.Interfaces.Variable(False)>
	Public Property MetaDataAlias() As String
		Get
			Return Me._MetaDataAlias
		End Get
		Set(ByVal Value As String)
			Me._MetaDataAlias = Value
		End Set
	End Property

	''' <summary>
	''' Name of a context variable, not a connection string: at run time that variable must hold a
	''' Dictionary(Of String, Object) that SqlUtil.CheckDatasource accepts.
	''' </summary>
	Private _Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue
	<QuateTor.Interfaces.CategoryOrderAttribute("Global_Category_Datasource", CategoryOrderAttribute.CategoryPosition.Second)>
	<System.ComponentModel.DisplayName("Global_Datasource_DisplayName"), System.ComponentModel.Description("Global_Datasource_Description")>
	<System.ComponentModel.DefaultValue("Global_Datasource_DefaultValue")>
	<QuateTor.Interfaces.PropertyOrderAttribute(1), QuateTor.Interfaces.Variable(True), Required()>
	Public Property Datasource() As String
		Get
			Return Me._Datasource
		End Get
		Set(ByVal Value As String)
			Me._Datasource = Value
		End Set
	End Property

	''' <summary>
	''' Resolved through the context before use; the file at the resolved path is overwritten when
	''' at least one row is found.
	''' </summary>
	Private _Filename As String = String.Empty
	<QuateTor.Interfaces.CategoryOrderAttribute("Global_Category_FileOutput", CategoryOrderAttribute.CategoryPosition.Third)>
	<System.ComponentModel.DisplayName("Global_XmlFile_DisplayName"), System.ComponentModel.Description("Global_XmlFile_Description")>
	<QuateTor.Interfaces.PropertyOrderAttribute(1), Required(), Variable(False)>
	Public Property Filename() As String
		Get
			Return Me._Filename
		End Get
		Set(ByVal Value As String)
			Me._Filename = Value
		End Set
	End Property

#End Region

	Public Sub Run(context As QuateTor.Interfaces.IRunContext, options As QuateTor.Interfaces.IRunOptions) Implements QuateTor.Interfaces.IAction.Run

		' These input checks run before the Try block, so their messages reach the caller without
		' the Global_Msg_Error wrapping used below.
		Dim taskId As String = context.Variable.Resolve(Me.DpsTaskId)
		If String.IsNullOrEmpty(taskId) Then
			Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDpsTaskId)
		End If

		' DirectCast throws InvalidCastException if the variable holds any other type; a missing
		' value gives Nothing, which is reported below.
		Dim params As Dictionary(Of String, Object) = DirectCast(context.Variable.Get(Me.Datasource), Dictionary(Of String, Object))
		If params Is Nothing OrElse _
		 Not SqlUtil.CheckDatasource(params) Then

			Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Me.Datasource))

		End If

		' filename
		Dim xmlFilename As String = context.Variable.Resolve(Me.Filename)
		If String.IsNullOrEmpty(xmlFilename) Then
			Throw New ApplicationException(My.Resources.Language.AbasExport_Msg_MissingAttributeForFilename)
		End If

		Try

			Dim dbUtil As New SqlUtil(params)

			' read aliases
			Dim aliasSet As AliasSetsUtil.AliasSet = Nothing
			' if asking to use alias sets, obtain list of available QuerySet entities to choose from
			Dim aliasSetResult As AliasSetsUtil.Result = AliasSetsUtil.GetAliasSet(context, UseAliasSets, MetaDataAlias, aliasSet)
			' Only a result other than the three failures listed here goes on to read and export
			' the data.
			Select Case aliasSetResult
				Case AliasSetsUtil.Result.NoAliasSet
					Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)
				Case AliasSetsUtil.Result.NoAlias
					Throw New ApplicationException(My.Resources.Language.Global_Msg_AliasSetNotFoundForMetaData)
				Case AliasSetsUtil.Result.AliasSetNotFound
					' The message names only the first line of MetaDataAlias; with the default
					' text that is FileName.
					Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_AliasSetNameNotFoundForMetaData, Split(MetaDataAlias, vbCrLf).First()))
				Case Else

					' read task data
					Dim table As DataTable = dbUtil.Read(String.Format("SELECT * FROM MetaData WHERE {0}='{1}'", "GUID", taskId.Replace("'", "''")), False)

					' A task with no matching rows is not an error: it only logs a warning, and
					' any file already at xmlFilename is left as it was.
					If table.Rows.Count = 0 Then

						context.Log(IRunContext.LogLevel.Warning, My.Resources.Language.Global_Msg_NoData)

					Else

						' fill objects from the datatable
						Dim businessFile As New RPS.FileListType
						' One File element is produced per row, in the order the table returns
						' them.
						For Each row As DataRow In table.Rows

							' element
							Dim rpsobject As New RPS.FileType
							FillElementFromDataRow(rpsobject, row, aliasSet, Nothing, Nothing, False)
							businessFile.File.Add(rpsobject)

						Next

						' save the file
						businessFile.Save(xmlFilename)

					End If
			End Select

		Catch ex As Exception

			' Every failure inside the Try, including the alias-set errors thrown above, is
			' rethrown as an ApplicationException that carries only the original message.
			Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_Error, ex.Message))

		End Try

	End Sub

End Class
