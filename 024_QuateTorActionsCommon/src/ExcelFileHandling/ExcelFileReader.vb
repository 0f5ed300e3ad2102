' Reads one worksheet of an Excel workbook into a DataTable and stores it in a run variable. Run
' first checks the path and sheet name, then resolves and completes them. It opens the workbook
' with SpreadsheetGear and finds the sheet by name. GetLastUsedRow then scans cells to find the
' used area, which is read from A1 as text. Columns are named from the first row or generated,
' depending on FirstRowColumnheaders.
Imports System.ComponentModel
Imports System.Data
Imports QuateTor.Interfaces
Imports QuateTor.Interfaces.ActionAttribute
Imports QuateTor.Interfaces.FileAttribute
Imports QuateTor.Interfaces.PropertyOrderAttribute
Imports QuateTor.Interfaces.RequiredAttribute
Imports QuateTor.Interfaces.VariableAttribute
Imports SpreadsheetGear

Namespace ExcelFileHandling
    ''' <summary>
    ''' Bereitstellung der Funktion zum Lesen von Excel-Daten
    ''' </summary>
    <Action("{3D995ADC-93F8-4662-83B6-C831D7CF063F}", Name:="ReadExcelFile", Title:="ExcelFileReader_Title", Description:="ExcelFileReader_Description", Category:="CommonOther_Category", Position:=2, AllowSubAction:=False)>
    Public Class ExcelFileReader
        Implements IAction

        ''' <summary>
        ''' Dialog filter in label|pattern pairs; the first entry matches both .xls and .xlsx.
        ''' </summary>
        Private Const ExcelFileFilter As String = "Excel (*.xls*)|*.xls*|Excel 97-2003 (*.xls)|*.xls|Excel 2003+ (*.xlsx)|*.xlsx"
        ''' <summary>
        ''' Pfad zur Excel Datei
        ''' </summary>
        <CategoryOrder("Global_Category_Input", 1), DisplayName("ExcelFileReader_ExcelFilepath_DisplayName"), Description("ExcelFileReader_ExcelFilepath_Description"), PropertyOrder(1)>
        <File(QuateTor.Interfaces.FileAttribute.FileDialog.Open, "ExcelFileReader_ExcelFilepath_DialogTitle", ExcelFileFilter), Required()>
        Public Property ExcelFilepath As String = String.Empty

        ''' <summary>
        ''' Sheetname im angegebenen Excel
        ''' </summary>
        <CategoryOrder("Global_Category_Input", 1), DisplayName("ExcelFileReader_Sheetname_DisplayName"), Description("ExcelFileReader_Sheetname_Description"), PropertyOrder(2)>
        <Required()>
        Public Property Sheetname As String = String.Empty

        ''' <summary>
        ''' Erste Zeile enthält die Spaltenüberschriften
        ''' </summary>
        <CategoryOrder("Global_Category_Input", 1), DisplayName("ExcelFileReader_FirstRowColumnheaders_DisplayName"), Description("ExcelFileReader_FirstRowColumnheaders_Description"), PropertyOrder(3)>
        <Required()>
        Private Property FirstRowColumnheaders As Boolean = False

        ''' <summary>
        ''' Holds the name of the variable that receives the table, not the table itself; the
        ''' default comes from the language resources.
        ''' </summary>
        <CategoryOrder("Global_Category_Output", 2), DisplayName("ExcelFileReader_Datatable_DisplayName"), Description("ExcelFileReader_Datatable_Description"), DefaultValue("ExcelFileReader_Datatable_DefaultValue")>
        <PropertyOrder(1), Variable(True), Required()>
        Public Property Datatable() As String = My.Resources.Language.ExcelFileReader_Datatable_DefaultValue

        Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run
            ' The raw property is checked before resolving, so an unset path fails before any
            ' variable lookup.
            If String.IsNullOrEmpty(Me.ExcelFilepath) Then
                Throw New ApplicationException("ExcelFileReader_ExcelFilepath_Error")
            End If

            If Me.Sheetname Is Nothing OrElse Me.Sheetname.Length = 0 Then
                Throw New ApplicationException("ExcelFileReader_Sheetname_NotSetError")
            End If

            ' Checked again after resolving, because a set property can still refer to a variable
            ' that resolves to an empty string.
            Dim filepath As String = context.Variable.Resolve(Me.ExcelFilepath)
            If String.IsNullOrEmpty(filepath) Then
                Throw New ApplicationException("ExcelFileReader_ExcelFilepath_Error")
            Else
                filepath = context.PathCompletion(filepath)
            End If

            ' The resolved sheet name is not checked for emptiness; an empty or unknown name fails
            ' at the worksheet lookup below.
            Dim resolvedSheetname As String = context.Variable.Resolve(Me.Sheetname)

            ' The workbook is opened with the fixed "de" culture, whatever culture the process
            ' uses.
            Dim workBook As IWorkbook = Factory.GetWorkbook(filepath, New System.Globalization.CultureInfo("de"))
            Dim sheet As IWorksheet = workBook.Worksheets.Item(resolvedSheetname)
            If sheet Is Nothing Then
                Throw New ApplicationException("ExcelFileReader_Sheetname_NotExistingError")
            End If

            Dim iFirstRowIndex As Integer = 0
            Dim iFirstColumnIndex As Integer = 0
            Dim iLastRowIndex As Integer
            Dim iLastColumnIndex As Integer
            ' The Integer locals are passed to Long ByRef parameters, so they get the widened
            ' values back when the call returns.
            GetLastUsedRow(sheet, iLastRowIndex, iLastColumnIndex)

            ' The range always starts at A1 (row 0, column 0). Leading empty rows and columns
            ' therefore become empty DataTable rows and columns.
            Dim range As IRange = sheet.Range(iFirstRowIndex, iFirstColumnIndex, iLastRowIndex, iLastColumnIndex)
            Dim dataFlags As SpreadsheetGear.Data.GetDataFlags
            If Me.FirstRowColumnheaders Then
                dataFlags = SpreadsheetGear.Data.GetDataFlags.None
            Else
                dataFlags = SpreadsheetGear.Data.GetDataFlags.NoColumnHeaders
            End If
            ' FormattedText is added in both cases, so cells are read as their formatted text
            ' rather than their raw values.
            dataFlags = dataFlags Or SpreadsheetGear.Data.GetDataFlags.FormattedText
            Dim table As DataTable = range.GetDataTable(dataFlags)

            context.Variable.Set(Me.Datatable, table)

            workBook.Close()
        End Sub

        ''' <summary>
        ''' Scans from A1 and stops a row after 51 empty cells in a row, and the sheet after 51
        ''' empty rows past the last used row. Example: data in A1:C10 stops each row at column 53
        ''' and stops after row 60, giving lastRow 9 and lastColumn 2. A cell beyond such a gap is
        ''' not found. An empty sheet leaves both at 0, so the range becomes just A1.
        ''' </summary>
        Private Sub GetLastUsedRow(sheet As IWorksheet, ByRef lastRowIndex As Long, ByRef lastColumnIndex As Long)
            Dim numEmptyRows As Integer
            Dim numEmptyCells As Integer

            For rowIndex As Long = 0 To 1048575
                numEmptyCells = 0
                For colIndex As Long = 0 To 16383
                    ' A non-empty cell raises the running maxima and resets both gap counters.
                    ' Data after a long gap in one row therefore still keeps later rows alive.
                    If sheet.Cells(CInt(rowIndex), CInt(colIndex)).Value IsNot Nothing Then
                        If lastColumnIndex <= colIndex Then
                            lastColumnIndex = colIndex
                        End If

                        If lastRowIndex <= rowIndex Then
                            lastRowIndex = rowIndex
                        End If

                        numEmptyCells = 0
                        numEmptyRows = 0
                    Else
                        numEmptyCells += 1
                    End If

                    ' Exit after 50 empty cells
                    If numEmptyCells > 50 Then
                        Exit For
                    End If
                Next

                ' A row counts as empty only if no cell in it raised lastRowIndex.
                If lastRowIndex < rowIndex Then
                    numEmptyRows += 1
                End If

                ' Exit after 50 empty rows
                If numEmptyRows > 50 Then
                    Exit For
                End If
            Next
        End Sub

    End Class
End Namespace
