' Stand-in for SpreadsheetGear.Factory: creates and opens workbooks, handing on to NPOI.
Imports System.Globalization
Imports System.IO

Namespace SpreadsheetGear

    Partial Public Class Factory

        ''' <summary>A new workbook with one empty sheet.</summary>
        Public Shared Function GetWorkbook(culture As CultureInfo) As IWorkbook
            Dim book As New NPOI.XSSF.UserModel.XSSFWorkbook()
            book.CreateSheet("Sheet1")
            Return New IWorkbook(book, culture)
        End Function

        ''' <summary>Opens an .xls or .xlsx file; the file is read into memory and not kept open.</summary>
        Public Shared Function GetWorkbook(fileName As String, culture As CultureInfo) As IWorkbook
            If Path.GetExtension(fileName).Equals(".csv", StringComparison.OrdinalIgnoreCase) Then Return OpenCsv(fileName, culture)
            Using stream As New MemoryStream(File.ReadAllBytes(fileName))
                Return New IWorkbook(NPOI.SS.UserModel.WorkbookFactory.Create(stream), culture)
            End Using
        End Function

    End Class

End Namespace
