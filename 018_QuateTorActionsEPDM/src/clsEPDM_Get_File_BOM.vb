' Reads a bill of materials (BOM) for one vault file and stores it as a DataTable in a run-context
' variable. Run resolves the vault object and the file path from context variables and looks up
' the file ID. Format then picks one of three sources: a derived BOM whose name contains ':
' Stückliste', a BOM computed from a layout and configuration, or a derived BOM whose name ends in
' '.BOM'. Each branch builds the table columns from the BOM view's captions, then adds one row per
' BOM cell, keeping only top-level rows when FirstLevel is chosen. Any error leaves Run as an
' ApplicationException that carries the message text.
#Region " IMPORTS "

Imports System.ComponentModel
Imports EPDM.Interop.epdm
Imports QuateTor.Interfaces

#End Region ' IMPORTS

<[Action]("{B146D644-F00A-4D92-B567-BEF443B3F820}", Name:="EPDM_AddFile", Title:="FILE_GET_BOM_TITLE", Description:="FILE_GET_BOM_DESCRIPTION", Category:="Global_Category_File", Position:=1, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsEPDM_Get_File_BOM
	Implements IAction


#Region " ENUMS "

	Public Enum eCADFormat
		<Description("FILE_GET_BOM_FORMAT_CAD")> CAD = 10
		<Description("FILE_GET_BOM_FORMAT_COMPUTED")> computed = 20
		<Description("FILE_GET_BOM_FORMAT_SAVED")> saved = 30
	End Enum

	Public Enum eBOMType
		<Description("FILE_GET_BOM_TYPE_FULL")> Full = 10
		<Description("FILE_GET_BOM_TYPE_FIRST_LEVEL")> FirstLevel = 20
	End Enum

#End Region

#Region " PROPERTIES "

	''' <summary>
	''' Holds the name of the context variable that contains the vault object, not the vault itself.
	''' Run rejects an empty name before it looks the variable up.
	''' </summary>
	<CategoryOrder("Global_Category_Input", 1)>
	<DisplayName("Global_EPDM_DefaultValue")>
	<Description("Global_EPDM_Description")>
	<DefaultValue("PDMP")>
	<PropertyOrder(0)>
	<Required>
	<Variable(True)>
	Public Property EPDM As String = "PDMP"

	''' <summary>
	''' Path of the file whose BOM is read. It may contain variable expressions, because Run
	''' resolves it before the vault lookup.
	''' </summary>
	<CategoryOrder("Global_Category_Input", 1)>
	<DisplayName("FILE_GET_BOM_FILEPATH_TITLE")>
	<Description("FILE_GET_BOM_FILEPATH_DESCRIPTION")>
	<PropertyOrder(1)>
	<Required>
	<Variable(False)>
	Public Property ID As String = String.Empty

	''' <summary>
	''' Passed unchanged to GetView and GetComputedBOM. The folder ID that GetIDsFromPath puts
	''' into lngFolderID is never used for the BOM.
	''' </summary>
	<CategoryOrder("Global_Category_Input", 1)>
	<DisplayName("FILE_GET_BOM_VERSION_TITLE")>
	<Description("FILE_GET_BOM_VERSION_DESCRIPTION")>
	<DefaultValue("0")>
	<PropertyOrder(2)>
	<Required>
	Public Property Version As Long

	<CategoryOrder("Global_Category_Input", 1)>
	<DisplayName("FILE_GET_BOM_FORMAT_TITLE")>
	<Description("FILE_GET_BOM_FORMAT_DESCRIPTION")>
	<DefaultValue(eCADFormat.computed)>
	<PropertyOrder(3)>
	<Required>
	Public Property Format As eCADFormat = eCADFormat.computed

	''' <summary>
	''' Layout name used only by the computed branch. It is resolved through the context before
	''' GetComputedBOM.
	''' </summary>
	<CategoryOrder("Global_Category_Input", 1)>
	<DisplayName("FILE_GET_BOM_LAYOUT_TITLE")>
	<Description("FILE_GET_BOM_LAYOUT_DESCRIPTION")>
	<PropertyOrder(4)>
	<Variable(False)>
	Public Property BOMLayout As String = String.Empty

	''' <summary>
	''' Used only by the computed branch; both derived-BOM branches ignore it.
	''' </summary>
	<CategoryOrder("Global_Category_Input", 1)>
	<DisplayName("FILE_GET_BOM_CONFIGURATION_TITLE")>
	<Description("FILE_GET_BOM_CONFIGURATION_DESCRIPTION")>
	<PropertyOrder(5)>
	<Variable(False)>
	Public Property Configuration As String = String.Empty

	''' <summary>
	''' Only the computed branch reads this. True passes EdmBf_AsBuilt to GetComputedBOM, and False
	''' passes no flag.
	''' </summary>
	<CategoryOrder("Global_Category_Options", 2)>
	<DisplayName("FILE_GET_BOM_ASBUILD_TITLE")>
	<Description("FILE_GET_BOM_ASBUILD_DESCRIPTION")>
	<DefaultValue(True)>
	<PropertyOrder(0)>
	Public Property AsBuild As Boolean = True

	''' <summary>
	''' FirstLevel keeps rows at tree level 0 in the CAD and saved branches but at level 1 in the
	''' computed branch. Full keeps every row.
	''' </summary>
	<CategoryOrder("Global_Category_Options", 2)>
	<DisplayName("FILE_GET_BOM_TYPE_TITLE")>
	<Description("FILE_GET_BOM_TYPE_DESCRIPTION")>
	<DefaultValue(eBOMType.Full)>
	<PropertyOrder(1)>
	Public Property BOMType As eBOMType = eBOMType.Full

	''' <summary>
	''' Name of the output variable that receives the table. Run's local DataTable has the same name
	''' and shadows this property, so the final Set uses Me.ResultTable as the key and the local
	''' table as the value.
	''' </summary>
	<CategoryOrder("Global_Category_Output", 3)>
	<DisplayName("FILE_GET_BOM_RESULT_TITLE")>
	<Description("FILE_GET_BOM_RESULT_DESCRIPTION")>
	<PropertyOrder(0)>
	<Variable(True)>
	Public Property ResultTable As String


#End Region ' PROPERTIES

	''' <summary>
	''' The table starts empty. A Format value outside the three enum members matches no Case, so an
	''' empty table with no columns is still stored.
	''' </summary>
	Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

		Dim VaultApp As IEdmVault5
		Dim FileID As Long = 0
		Dim FileObject As IEdmFile7

		' BOM
		Dim ResultTable As New DataTable
		Dim strFilepath As String
		Dim strConfiguration As String
		Dim strLayout As String
		Dim lngFolderID As Long
		Dim ex1 As Exception

		Try

			'-----------------------------------------------------------------------------
			' read in action properties, these are now populated with correct values.
			'-----------------------------------------------------------------------------

			If Me.EPDM Is Nothing OrElse Me.EPDM.Length = 0 Then
				Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMMissing)
			End If
			VaultApp = context.Variable.Get(Me.EPDM)

			' Resolve derived variables ($ExpressoinsVariables). 
			' QuateTor only solves immediate input (synchronously) variables. All others are derived from the respective class property
			strFilepath = context.Variable.Resolve(ID)
			strConfiguration = context.Variable.Resolve(Configuration)
			strLayout = context.Variable.Resolve(BOMLayout)


			'-----------------------------------------------------------------------------
			' Logic
			'-----------------------------------------------------------------------------

			If VaultApp Is Nothing Then
				Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMObjectError)
			End If

			lngFolderID = 0
			' strFilepath was already resolved from ID and is resolved once more here. The Boolean
			' result is not checked, so an unknown path leaves FileID at 0 for the GetObject call
			' below.
			basFunction.GetIDsFromPath(context.Variable.Resolve(strFilepath), VaultApp, FileID, lngFolderID)

			' Any exception from GetObject is replaced by the invalid-file-path message, and the
			' outer Catch wraps that message once more.
			Try
				FileObject = VaultApp.GetObject(EdmObjectType.EdmObject_File, FileID)
			Catch ex As Exception
				ex1 = ex
				Throw New ApplicationException(My.Resources.Language.Global_Msg_InvalidFilePath)
			End Try

			Select Case Format

				Case eCADFormat.CAD

					Dim AllBOMStruct As EdmBomInfo() = Nothing
					Dim CurrentBOMStruct As EdmBomInfo = Nothing
					Dim BOMColumns As EdmBomColumn() = Nothing
					Dim BOMCells As Object() = Nothing
					Dim strCADString As String = String.Empty
					Dim BOMView As IEdmBomView = Nothing

					' Fills AllBOMStruct with the BOMs derived from the file, which the loop below
					' searches.
					FileObject.GetDerivedBOMs(AllBOMStruct)

					' Searches from the last entry to the first, so a later matching BOM wins. The
					' first match whose view has at least one row ends the loop, with BOMView and
					' BOMCells still holding that view. Example: if index 2 matches but has no
					' rows and index 1 matches with rows, index 1 is used.
					For i As Integer = AllBOMStruct.Length - 1 To 0 Step -1

						CurrentBOMStruct = AllBOMStruct(i)

						If CurrentBOMStruct.mbsBomName.Contains(": Stückliste") Then

							BOMView = CType(VaultApp.GetObject(EdmObjectType.EdmObject_Bom, CurrentBOMStruct.mlBomID), IEdmBom).GetView(Version)
							BOMView.GetRows(BOMCells)
							If BOMCells.Count > 0 Then
								Exit For
							Else
								' Zeroing the ID marks this candidate as rejected. If the loop
								' ends without Exit For, the last candidate seen (index 0) has ID
								' 0, so the check after the loop is false and the table stays
								' empty.
								CurrentBOMStruct.mlBomID = 0
							End If

						Else
							CurrentBOMStruct.mlBomID = 0
						End If


					Next

					' A nonzero ID counts as True, which happens only when the loop left through
					' Exit For.
					If CurrentBOMStruct.mlBomID Then

						BOMView.GetColumns(BOMColumns)

						For Each BOMColumn As EdmBomColumn In BOMColumns
							' Columns are named by caption, so two BOM columns with the same
							' caption make Columns.Add throw, and the outer Catch ends the run.
							ResultTable.Columns.Add(BOMColumn.mbsCaption)
						Next

						If BOMCells.Length > 0 Then

							For Each BOMRow As IEdmBomCell In BOMCells

								' RowArray has one slot per table column. WritePosition walks it
								' in the same order as BOMColumns, so each value lands under the
								' column built from the same BOMColumn.
								Dim RowArray(ResultTable.Columns.Count - 1) As String
								Dim WritePosition As Integer = 0

								If BOMType = eBOMType.Full Or BOMRow.GetTreeLevel = 0 Then

									' Collecting cell values from IEdmBomView
									For Each BOMColumn In BOMColumns

										' Collecting cell values from IEdmBomView
										BOMRow.GetVar(BOMColumn.mlVariableID, BOMColumn.meType, "", strCADString, "", False)

										' Writing row values into result array
										RowArray(WritePosition) = strCADString
										WritePosition += 1

									Next

									' Converting array to datatable row
									ResultTable.Rows.Add(RowArray)

								End If

							Next

						End If

					End If

				' The vault builds this BOM from the layout, Version and configuration instead of
				' reading a stored BOM, so no search loop is needed.
				Case eCADFormat.computed

					Dim BOMColumns As EdmBomColumn() = Nothing
					Dim BOMCells As Object() = Nothing
					Dim strComputedString As String = String.Empty
					Dim BOMView As IEdmBomView2

					If AsBuild Then
						BOMView = FileObject.GetComputedBOM(strLayout, Version, strConfiguration, EdmBomFlag.EdmBf_AsBuilt)
					Else
						BOMView = FileObject.GetComputedBOM(strLayout, Version, strConfiguration, Nothing)
					End If

					' Columns are added before rows are read, so RowArray below can be sized from
					' the column count.
					BOMView.GetColumns(BOMColumns)

					For Each BOMColumn As EdmBomColumn In BOMColumns
						ResultTable.Columns.Add(BOMColumn.mbsCaption)
					Next

					BOMView.GetRows(BOMCells)

					If BOMCells.Length > 0 Then

						For Each BOMRow As IEdmBomCell In BOMCells

							Dim RowArray(ResultTable.Columns.Count - 1) As String
							Dim WritePosition As Integer = 0

							If BOMType = eBOMType.Full Or BOMRow.GetTreeLevel = 1 Then

								' Collecting cell values from IEdmBomView
								For Each BOMColumn In BOMColumns

									' Collecting cell values from IEdmBomView
									BOMRow.GetVar(BOMColumn.mlVariableID, BOMColumn.meType, "", strComputedString, "", False)

									' Writing row values into result array
									RowArray(WritePosition) = strComputedString
									WritePosition += 1

								Next

								' Converting array to datatable row
								ResultTable.Rows.Add(RowArray)

							End If

						Next

					End If

				' Uses the same search as the CAD branch, but a candidate is any name ending in
				' '.BOM' (a case-sensitive EndsWith). An empty AllBOMStruct skips the whole search
				' and leaves an empty table.
				Case eCADFormat.saved

					Dim AllBOMStruct As EdmBomInfo() = Nothing
					Dim CurrentBOMStruct As EdmBomInfo = Nothing
					Dim BOMView As IEdmBomView = Nothing
					Dim BOMColumns As EdmBomColumn() = Nothing
					Dim BOMCells As Object() = Nothing
					Dim strSavedString As String = String.Empty

					FileObject.GetDerivedBOMs(AllBOMStruct)

					If AllBOMStruct.Length > 0 Then

						For i As Integer = AllBOMStruct.Length - 1 To 0 Step -1

							CurrentBOMStruct = AllBOMStruct(i)

							If CurrentBOMStruct.mbsBomName.EndsWith(".BOM") Then

								BOMView = CType(VaultApp.GetObject(EdmObjectType.EdmObject_Bom, CurrentBOMStruct.mlBomID), IEdmBom).GetView(Version)
								BOMView.GetRows(BOMCells)
								If BOMCells.Count > 0 Then
									Exit For
								Else
									CurrentBOMStruct.mlBomID = 0
								End If

							Else
								CurrentBOMStruct.mlBomID = 0
							End If

						Next

						' Same rule as the CAD branch: the ID is nonzero only if the loop found a
						' '.BOM' view with rows.
						If CurrentBOMStruct.mlBomID Then

							BOMView.GetColumns(BOMColumns)

							For Each BOMColumn As EdmBomColumn In BOMColumns
								ResultTable.Columns.Add(BOMColumn.mbsCaption)
							Next

							If BOMCells.Length > 0 Then

								For Each BOMRow As IEdmBomCell In BOMCells

									Dim RowArray(ResultTable.Columns.Count - 1) As String
									Dim WritePosition As Integer = 0

									If BOMType = eBOMType.Full Or BOMRow.GetTreeLevel = 0 Then

										' Collecting cell values from IEdmBomView
										For Each BOMColumn In BOMColumns

											' Collecting cell values from IEdmBomView
											BOMRow.GetVar(BOMColumn.mlVariableID, BOMColumn.meType, "", strSavedString, "", False)

											' Writing row values into result array
											RowArray(WritePosition) = strSavedString
											WritePosition += 1

										Next

										' Converting array to datatable row
										ResultTable.Rows.Add(RowArray)

									End If

								Next

							End If

						End If
					End If

			End Select

			'-----------------------------------------------------------------------------
			' store action result in runcontext
			'-----------------------------------------------------------------------------
			context.Variable.Set(Me.ResultTable, ResultTable)

		Catch ex As Exception
			' Only the message text is kept, so callers see an ApplicationException whatever the
			' original exception type was.
			Throw New ApplicationException(ex.Message)

		End Try

	End Sub

End Class
