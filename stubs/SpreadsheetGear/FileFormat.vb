' Stand-in for SpreadsheetGear.FileFormat: the kinds of file a workbook is saved as.
Namespace SpreadsheetGear

    Public Enum FileFormat
        Excel8
        OpenXMLWorkbook
        OpenXMLWorkbookMacroEnabled
        CSV
        Text
        UnicodeText
    End Enum

End Namespace
