' Stand-in for SpreadsheetGear.IWorkbook (members of the Office and Test actions): saving through NPOI.
Imports System.IO
Imports NPOI.SS.UserModel

Namespace SpreadsheetGear

    Partial Public Class IWorkbook

        ''' <summary>Writes the workbook as .xls (Excel8), .xlsx/.xlsm, or the first sheet as comma/tab separated text.</summary>
        Public Sub SaveAs(fileName As String, format As FileFormat)
            ' Only the first sheet is written here, where SpreadsheetGear writes the active one.
            Select Case format
                Case FileFormat.CSV, FileFormat.Text, FileFormat.UnicodeText
                    Dim sheet = Book.GetSheetAt(0)
                    Dim formatter As New DataFormatter(Culture)
                    ' Only cells that exist are joined, and no field is quoted, so a blank cell
                    ' between written ones drops its field and later values shift left, unlike
                    ' SpreadsheetGear.
                    Dim lines = Enumerable.Range(0, sheet.LastRowNum + 1).Select(Function(r) If(sheet.GetRow(r) Is Nothing, "", String.Join(If(format = FileFormat.CSV, ",", vbTab), sheet.GetRow(r).Cells.Select(Function(c) formatter.FormatCellValue(c, Evaluator)))))
                    File.WriteAllLines(fileName, lines, If(format = FileFormat.UnicodeText, Text.Encoding.Unicode, Text.Encoding.UTF8))
                Case Else
                    Dim target = Book
                    If (format = FileFormat.Excel8) <> (TypeOf Book Is NPOI.HSSF.UserModel.HSSFWorkbook) Then target = CopyTo(If(format = FileFormat.Excel8, CType(New NPOI.HSSF.UserModel.HSSFWorkbook(), NPOI.SS.UserModel.IWorkbook), New NPOI.XSSF.UserModel.XSSFWorkbook()))
                    Using fs = File.Create(fileName)
                        target.Write(fs)
                    End Using
            End Select
        End Sub

        ''' <summary>The values and formulas of every sheet copied into a workbook of the other kind.</summary>
        Private Function CopyTo(target As NPOI.SS.UserModel.IWorkbook) As NPOI.SS.UserModel.IWorkbook
            For i = 0 To Book.NumberOfSheets - 1
                Dim src = Book.GetSheetAt(i)
                Dim dst = target.CreateSheet(src.SheetName)
                For Each r As IRow In src
                    Dim nr = dst.CreateRow(r.RowNum)
                    For Each c In r.Cells
                        Dim nc = nr.CreateCell(c.ColumnIndex)
                        Select Case c.CellType
                            Case CellType.Formula : nc.SetCellFormula(c.CellFormula)
                            Case CellType.Numeric : nc.SetCellValue(c.NumericCellValue)
                            Case CellType.Boolean : nc.SetCellValue(c.BooleanCellValue)
                            Case CellType.String : nc.SetCellValue(c.StringCellValue)
                        End Select
                    Next
                Next
            Next
            Return target
        End Function

    End Class

End Namespace
