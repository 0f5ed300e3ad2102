' Stand-in for SpreadsheetGear.Factory (members of the Office actions).
Namespace SpreadsheetGear

    Partial Public Class Factory

        ''' <summary>Opens an .xls or .xlsx file in the current culture; the workbook keeps its path as FullName.</summary>
        Public Shared Function GetWorkbook(fileName As String) As IWorkbook
            Dim book = GetWorkbook(fileName, Globalization.CultureInfo.CurrentCulture)
            book.FullName = fileName
            Return book
        End Function

    End Class

End Namespace
