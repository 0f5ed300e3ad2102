' Stand-in for SpreadsheetGear (members of the import/export actions): the sheet count, a workbook
' as a DataSet, and comma separated files opened as a one-sheet workbook.
Imports System.Globalization
Imports System.IO

Namespace SpreadsheetGear

    Partial Public Class IWorksheets

        Public ReadOnly Property Count As Integer
            Get
                Return Workbook.Book.NumberOfSheets
            End Get
        End Property

    End Class

    Partial Public Class IWorkbook

        ''' <summary>One table per sheet (its used range, named like the sheet).</summary>
        Public Function GetDataSet(flags As Data.GetDataFlags) As DataSet
            Dim ds As New DataSet()
            For i = 0 To Worksheets.Count - 1
                Dim table = Worksheets(i).UsedRange.GetDataTable(flags)
                table.TableName = Worksheets(i).Name
                ds.Tables.Add(table)
            Next
            Return ds
        End Function

    End Class

    Partial Public Class Factory

        ''' <summary>A .csv file as a workbook of one sheet: each field a text cell ("" quotes a field).</summary>
        Friend Shared Function OpenCsv(fileName As String, culture As CultureInfo) As IWorkbook
            Dim book As New NPOI.XSSF.UserModel.XSSFWorkbook()
            Dim sheet = book.CreateSheet(Path.GetFileNameWithoutExtension(fileName))
            Dim lines = File.ReadAllLines(fileName)
            For r = 0 To lines.Length - 1
                Dim row = sheet.CreateRow(r), col = 0, field As New Text.StringBuilder, quoted = False
                Dim line = lines(r) & ","
                For i = 0 To line.Length - 1
                    Dim ch = line(i)
                    If quoted Then
                        If ch = """"c AndAlso i + 1 < line.Length AndAlso line(i + 1) = """"c Then
                            field.Append(ch) : i += 1
                        ElseIf ch = """"c Then
                            quoted = False
                        Else
                            field.Append(ch)
                        End If
                    ElseIf ch = """"c Then
                        quoted = True
                    ElseIf ch = ","c Then
                        If field.Length > 0 Then row.CreateCell(col).SetCellValue(field.ToString())
                        field.Clear() : col += 1
                    Else
                        field.Append(ch)
                    End If
                Next
            Next
            Return New IWorkbook(book, culture)
        End Function

    End Class

End Namespace
