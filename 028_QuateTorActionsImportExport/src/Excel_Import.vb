' Imports every worksheet of an Excel workbook into two SQL tables under one GUID per run, exposed
' as a workflow action marked obsolete. Run resolves and validates its settings and confirms that
' neither table already holds rows for the new GUID. For each sheet it then uses GetLastUsedRow to
' find the used extent, reads that range into a DataTable and, when there is no header row,
' renames the columns to sheet letters through GetExcelColumnName. ImportSheetDataTables turns
' each sheet into one metadata row for the sheet plus one metadata row and one parent-child row
' per data row, and Run inserts both tables after each sheet.
Imports SpreadsheetGear
Imports QuateTor.Interfaces
Imports System.ComponentModel
Imports System.IO

<Obsolete("Use ExcelImport instead")>
<ActionAttribute("{BF4D3F25-9F23-4C71-99CF-65BE76425361}", Category:= "EXCEL_IMPORT_CATEGORY", Name:="Excel_Import", Description:="EXCEL_IMPORT_DESCRIPTION", Position:=2, Title:="EXCEL_IMPORT_TITLE", AllowSubAction:=false, UseTimeout:=true)> _
Public Class Excel_Import
Implements QuateTor.Interfaces.IAction
    ''' <summary>
    ''' Run reads each string setting through context.Variable.Resolve, and it validates the
    ''' resolved value rather than the raw property.
    ''' </summary>
    <System.ComponentModel.DisplayName("GLOBAL_XML_SQLSERVER"), System.ComponentModel.Description("GLOBAL_XML_SQLSERVER_DESCRIPTION"), PropertyOrder(1), CategoryOrder("Global_Category_Input_Sql", CategoryOrderAttribute.CategoryPosition.Input), Variable(false), Required> _
Public Property SQLServer As String = "(localdb)\MSSQLLocalDB"
    <System.ComponentModel.DisplayName("GLOBAL_XML_SQLDATABASE"), System.ComponentModel.Description("GLOBAL_XML_SQLDATABASE_DESCRIPTION"), PropertyOrder(2), CategoryOrder("Global_Category_Input_Sql", CategoryOrderAttribute.CategoryPosition.Input), Variable(false), Required> _
Public Property SQLDatabase As String = "SOLROTIATools"
    <System.ComponentModel.DisplayName("GLOBAL_XML_SQLINTEGRATEDSECURITY"), System.ComponentModel.Description("GLOBAL_XML_SQLINTEGRATEDSECURITY_DESCRIPTION"), PropertyOrder(3), CategoryOrder("Global_Category_Input_Sql", CategoryOrderAttribute.CategoryPosition.Input)> _
<DefaultValue(True)> _
Public Property IntegratedSecurity As Boolean = True
    ''' <summary>
    ''' SQLUser and SQLPwd are checked for blanks only when IntegratedSecurity is False, but they
    ''' are passed to SqlUtil either way.
    ''' </summary>
    <System.ComponentModel.DisplayName("GLOBAL_XML_SQLUSER"), System.ComponentModel.Description("GLOBAL_XML_SQLUSER_DESCRIPTION"), PropertyOrder(4), CategoryOrder("Global_Category_Input_Sql", CategoryOrderAttribute.CategoryPosition.Input), Variable(false)> _
Public Property SQLUser As String = ""
    <System.ComponentModel.DisplayName("GLOBAL_XML_SQLPASSWORD"), System.ComponentModel.Description("GLOBAL_XML_SQLPASSWORD_DESCIRPTION"), PropertyOrder(5), CategoryOrder("Global_Category_Input_Sql", CategoryOrderAttribute.CategoryPosition.Input), Variable(false), System.ComponentModel.PasswordPropertyText(True)> _
Public Property SQLPwd As String = ""
    <System.ComponentModel.DisplayName("EXCEL_IMPORT_FILE"), System.ComponentModel.Description("EXCEL_IMPORT_FILE_DESCRIPTION"), CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.MetaData), Variable(false), Required> _
Public Property ExcelFile As String = ""
    <System.ComponentModel.DisplayName("EPDM_XML_METADATA_TABLE"), System.ComponentModel.Description("EPDM_XML_METADATA_TABLE_DESCRIPTION"), CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.MetaData), Variable(false), Required> _
Public Property MetaDataTable As String = "MetaData"
    <System.ComponentModel.DisplayName("EPDM_XML_PARENTCHILD_TABLE"), System.ComponentModel.Description("EPDM_XML_PARENTCHILD_TABLE_DESCRIPTION"), CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.MetaData), Variable(false), Required> _
Public Property ParentChild As String = "ParentChild"
    ''' <summary>
    ''' Decides whether sheet row 1 supplies column names or is read as data; when False, the
    ''' columns are named A, B, C and so on, so only target columns with those names receive values.
    ''' </summary>
    <System.ComponentModel.DisplayName("EXCEL_IMPORT_FIRSTLINEISHEADER"), System.ComponentModel.Description("EXCEL_IMPORT_FIRSTLINEISHEADER_DESCRIPTION"), CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.MetaData)> _
<DefaultValue(True)> _
Public Property FirstLineAreColumnHeaders As Boolean = True
    ''' <summary>
    ''' Passed to context.Variable.Set together with the batch GUID, which happens before any sheet
    ''' is read.
    ''' </summary>
    <System.ComponentModel.DisplayName("Global_SolrotiaTaskId_DisplayName"), System.ComponentModel.Description("Global_SolrotiaTaskId_Description"), CategoryOrder("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Output), Variable(true)> Public Property Guid As String = ""

Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
    ' A fresh GUID per run tags every row written to both tables, so the rows of one run can be
    ' selected together.
    Dim uniquebatchImportGuid = System.Guid.NewGuid.ToString
    ' These are declared Integer but passed to the ByRef Long parameters of GetLastUsedRow, so VB
    ' copies the values in and back out through temporaries.
    Dim lastRow As Integer
    Dim lastColumn As Integer
   
    Try
        Dim fileName = context.Variable.Resolve(ExcelFile)
        Dim sqlSrv = context.Variable.Resolve(SQLServer)
        Dim sqlDb = context.Variable.Resolve(SQLDatabase)
        Dim sqlUsr = context.Variable.Resolve(SQLUser)
        Dim sqlPwd = context.Variable.Resolve(Me.SQLPwd)
        Dim metaDataTbl = context.Variable.Resolve(MetaDataTable)
        Dim parentChildTbl = context.Variable.Resolve(ParentChild)

        ' All checks run before any database access or workbook load, so a bad setting fails
        ' without side effects.
        If System.IO.File.Exists(fileName) = False Then Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_FileDoesNotExisit, fileName))
        If sqlSrv.Trim = String.Empty Then Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_SERVER_NOT_DEFINED)
        If sqlDb.Trim = String.Empty Then Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_DATABASE_NOT_DEFINED)
        If IntegratedSecurity = False Then
            If sqlUsr.Trim = String.Empty Then Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_USER_NOT_DEFINED)
            If sqlPwd.Trim = String.Empty Then Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_PASSWORD_NOT_DEFINED)
        End If
        If metaDataTbl.Trim = String.Empty Then Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_METADATA_TABLE_NOT_DEFINED)
        If parentChildTbl.Trim = String.Empty Then Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_METADATA_TABLE_NOT_DEFINED)


        ' Check SQL for GUID
        Dim cn = New SqlUtil(sqlSrv, sqlDb, sqlUsr, sqlPwd, IntegratedSecurity)
        ' Doubling ] keeps a table name that contains ] inside a single bracketed identifier.
        ' Because the GUID was just generated, a hit here means a table already holds that exact
        ' value.
        Dim metadatadt As DataTable = cn.Read("Select Top(1) * FROM [" & metaDataTbl.Replace("]", "]]") & "] where [GUID]='" & uniquebatchImportGuid & "'", False)
        If metadatadt.Rows.Count > 0 Then Throw New ApplicationException(My.Resources.Language.EPDM_XML_IMPORT_SOLROTIATaksID_ALLREADY_USED)
        Dim parentChilddt As DataTable = cn.Read("select Top(1) * FROM [" & parentChildTbl.Replace("]", "]]") & "] where [GUID]='" & uniquebatchImportGuid & "'", False)
        If parentChilddt.Rows.Count > 0 Then Throw New ApplicationException(My.Resources.Language.EPDM_XML_IMPORT_SOLROTIATaksID_ALLREADY_USED)


        Dim workbook = SpreadsheetGear.Factory.GetWorkbook(fileName)

            'Reading the entire workbook;step by step.
        context.Variable.Set(Guid, uniquebatchImportGuid)
        ' Each sheet's rows are inserted before the next sheet is read.
        For i = 0 To workbook.Worksheets.Count - 1

            Dim ws As IWorksheet = workbook.Worksheets(i)
            If (ws Is Nothing) Then Throw New ApplicationException("ExcelFileReader_Sheetname_NotExistingError")
            Dim _startRowIndex As Integer = 0
            Dim _startColIndex As Integer = 0
            lastRow = 0
            lastColumn = 0
            ' Both indexes are 0-based; an empty sheet leaves them at 0, so the range is just cell
            ' A1.
            GetLastUsedRow(ws, lastRow, lastColumn)
            ' Defines the EXCEL RANGE to be read
            Dim range As IRange = ws.Range(_startRowIndex, _startColIndex, lastRow, lastColumn)
            Dim dt As DataTable
            If FirstLineAreColumnHeaders Then
                dt = range.GetDataTable(SpreadsheetGear.Data.GetDataFlags.None)
            Else
                dt = range.GetDataTable(SpreadsheetGear.Data.GetDataFlags.NoColumnHeaders)
                InsertColumnNamesToDataTable(dt)
            End If


            ' Filtering on this run's GUID returns no rows for the first sheet, which gives tables
            ' carrying only the target column schema; for later sheets it can also return rows
            ' written by earlier iterations.
            Dim _targetMetaData As DataTable = cn.Read("Select * from [" & metaDataTbl.Replace("]", "]]") & "] where GUID='" & uniquebatchImportGuid & "'", False)
            Dim _targetParentChild As DataTable = cn.Read("Select * from [" & parentChildTbl.Replace("]", "]]") & "] where GUID='" & uniquebatchImportGuid & "'", False)
            ' The sheet name is passed as the parent key, so it becomes the DPSGUID of the sheet's
            ' own metadata row.
            ImportSheetDataTables(dt, _targetMetaData, _targetParentChild, uniquebatchImportGuid, ws.Name)
            cn.Insert(_targetMetaData)
            cn.Insert(_targetParentChild)

        Next
        workbook.Close()
    Catch ex As Exception
        ' Only the message is kept; the original exception type and stack trace are not carried
        ' into the new ApplicationException.
        Throw New ApplicationException(ex.Message)
    End Try
End Sub
    ''' <summary>
    ''' For example, a sheet named Parts with three data rows adds four metadata rows (one with
    ''' DPSGUID Parts, and three with new GUIDs and SOLROTIARow 1 to 3) plus three parent-child
    ''' rows, each linking Parts to one child.
    ''' </summary>
    Private Sub ImportSheetDataTables(excelValuesDataTable As DataTable, ByRef targetMetaDataTable As DataTable , ByRef targetParentChildTable As DataTable, importGuid As string, parentguid As string)
        ' This first row stands for the sheet itself and gets no parent-child row of its own.
        Dim newMetaData = targetMetaDataTable.NewRow
        newMetaData("GUID") = importGuid
        newMetaData("DPSGUID") = parentguid
        targetMetaDataTable.Rows.Add(newMetaData)
        For i As Integer = 0 To excelValuesDataTable.Rows.Count - 1
            Dim srcrow As DataRow = excelValuesDataTable.Rows(i)
            newMetaData = targetMetaDataTable.NewRow
            newMetaData("GUID") = importGuid
            ' Each data row gets its own random DPSGUID, which the parent-child row below reuses
            ' as its child key.
            newMetaData("DPSGUID") = System.Guid.NewGuid.ToString
            ' SOLROTIARow counts DataTable rows from 1, so with a header row the first data row,
            ' which is sheet row 2, gets 1.
            If targetMetaDataTable.Columns.Contains("SOLROTIARow") Then newMetaData("SOLROTIARow") = i + 1
            Dim newParentChildData = targetParentChildTable.NewRow
            newParentChildData("GUID") = importGuid
            newParentChildData("DPSGUIDParent") = parentguid
            newParentChildData("DPSGUIDChild") = newMetaData("DPSGUID")
            ' Copying runs after the fixed fields are set, so a sheet column named GUID, DPSGUID,
            ' SOLROTIARow, DPSGUIDParent or DPSGUIDChild overwrites them. DataColumnCollection
            ' lookups ignore case when no exact match exists.
            For Each column As DataColumn In excelValuesDataTable.Columns
                If targetMetaDataTable.Columns.Contains(column.ColumnName) Then newMetaData(column.ColumnName) = srcrow(column.ColumnName)
                If targetParentChildTable.Columns.Contains(column.ColumnName) Then newParentChildData(column.ColumnName) = srcrow(column.ColumnName)
            Next
            targetMetaDataTable.Rows.Add(newMetaData)
            targetParentChildTable.Rows.Add(newParentChildData)
        Next
    End Sub
    'Modify the table column names as EXCEL Column Names(A,B,C...AA,AB,etc..)
    Private Sub InsertColumnNamesToDataTable(ByRef dataTbl As DataTable)
        ' Columns are renamed by position, and i + 1 is used because GetExcelColumnName takes
        ' 1-based numbers.
        For i As Integer = 0 To dataTbl.Columns.Count - 1
            dataTbl.Columns(i).ColumnName = GetExcelColumnName(i + 1)
        Next
    End Sub
    ''' <summary>
    ''' Converts a 1-based column number to letters in bijective base 26. For 28, modulo 1 gives B
    ''' and leaves dividend 1, then modulo 0 gives A, producing AB. For 26, modulo 25 gives Z and
    ''' the dividend becomes (26 - 25) \ 26 = 0, producing Z. Zero or negative input returns an
    ''' empty string.
    ''' </summary>
    Private Function GetExcelColumnName(columnNumber As Integer) As String
        Dim dividend As Integer = columnNumber
        Dim columnName As String = String.Empty
        Dim modulo As Integer

        While (dividend > 0)
            ' Subtracting 1 first maps 1..26 onto 0..25, because the letters have no zero digit.
            modulo = (dividend - 1) Mod 26
            columnName = Convert.ToChar(65 + modulo).ToString() & columnName
            dividend = (dividend - modulo) \ 26
        End While
        Return columnName
    End Function

    ''' <summary>
    ''' Scans from A1 for the last row and column that hold a value and writes their 0-based indexes
    ''' into the ByRef arguments; the results never fall below the values passed in.
    ''' </summary>
    Private Sub GetLastUsedRow(ByVal sheet As IWorksheet, ByRef lastRowIndex As Long, ByRef lastColumnIndex As Long)
        ' The bounds 16383 and 1048575 are the last column and row indexes of a sheet in the
        ' current Excel format.
        Dim row As Long = 0

        Dim maxRowCount As Integer = 0

        ' Rows
        Do
            'Columns
            Dim columnCellCount As Integer = 0
            Dim column As Long = 0
            Do
                Dim cell As IRange = sheet.Cells(CInt(row), CInt(column))
                ' A cell counts as used when its Value is not Nothing.
                If cell.Value IsNot Nothing Then
                    If lastColumnIndex <= column Then lastColumnIndex = column

                    If lastRowIndex <= row Then lastRowIndex = row
                    columnCellCount = 0
                    ' Finding a value also restarts the count of empty rows.
                    maxRowCount = 0
                Else
                    columnCellCount += 1
                End If

                ' Check for more than 50 empty cells in this row
                ' If yes break Do Loop and process next row
                If columnCellCount > 50 Then
                    ' After 51 consecutive empty cells the rest of the row is skipped, so a value
                    ' beyond such a gap is not seen.
                    Exit Do
                End If
                column += 1
            Loop While column <= 16383
            ' Only rows past the last used row so far count as empty, and row 0 never counts. With
            ' data ending at row index 9, rows 10 to 60 bring the count to 51 and the scan stops.
            If lastRowIndex < row Then maxRowCount += 1
            ' Check for more than 50 empty rows

            If maxRowCount > 50 Then
                Exit Do
            End If
            row += 1
        Loop While row <= 1048575
    End Sub
End Class
