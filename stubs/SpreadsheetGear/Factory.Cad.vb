' Stand-in for SpreadsheetGear.Factory (members of the Office and Test actions).
Namespace SpreadsheetGear

    Partial Public Class Factory

        ''' <summary>A new workbook with one empty sheet, in the current culture.</summary>
        Public Shared Function GetWorkbook() As IWorkbook
            Return GetWorkbook(Globalization.CultureInfo.CurrentCulture)
        End Function

    End Class

End Namespace
