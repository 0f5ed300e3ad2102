' Stand-in for Excel's workbook, worksheet and range (Microsoft.Office.Interop.Excel): a workbook of
' the Excel stand-in, held as a SpreadsheetGear stand-in workbook; rows, columns and sheets count from 1.
Imports System.IO

Public Interface _Workbook
    Sub Close(Optional SaveChanges As Object = Nothing, Optional Filename As Object = Nothing, Optional RouteWorkbook As Object = Nothing)
End Interface

Public Delegate Sub WorkbookEvents_BeforeCloseEventHandler(ByRef Cancel As Boolean)

Public Class Workbook
    Implements _Workbook

    Friend ReadOnly Book As SpreadsheetGear.IWorkbook
    Public ReadOnly Property Application As Application
    Public ReadOnly Property FullName As String

    ''' <summary>Raised when the workbook is to be closed, by Close or by the user; Cancel keeps it open.</summary>
    Public Event BeforeClose As WorkbookEvents_BeforeCloseEventHandler

    Friend Sub New(application As Application, book As SpreadsheetGear.IWorkbook, fullName As String)
        Me.Application = application
        Me.Book = book
        Me.FullName = fullName
    End Sub

    ''' <summary>A sheet by its position (from 1) or its name; an unknown one throws.</summary>
    Public ReadOnly Property Worksheets(Index As Object) As Object
        Get
            Dim ws = If(TypeOf Index Is String, Book.Worksheets(CStr(Index)), Book.Worksheets(CInt(Index) - 1))
            If ws Is Nothing Then Throw New ArgumentException("Unknown sheet: " & CStr(Index))
            Return New Worksheet(ws)
        End Get
    End Property

    Public Sub Save()
        SaveAs(FullName, If(FullName.EndsWith(".xls", StringComparison.OrdinalIgnoreCase), XlFileFormat.xlExcel8, XlFileFormat.xlOpenXMLWorkbook))
    End Sub

    ''' <summary>Writes the workbook in the format asked; the text formats and SYLK write the first sheet.</summary>
    Public Sub SaveAs(Optional Filename As Object = Nothing, Optional FileFormat As Object = Nothing, Optional Password As Object = Nothing, Optional WriteResPassword As Object = Nothing,
                      Optional ReadOnlyRecommended As Object = Nothing, Optional CreateBackup As Object = Nothing, Optional AccessMode As XlSaveAsAccessMode = XlSaveAsAccessMode.xlNoChange,
                      Optional ConflictResolution As Object = Nothing, Optional AddToMru As Object = Nothing, Optional TextCodepage As Object = Nothing, Optional TextVisualLayout As Object = Nothing, Optional Local As Object = Nothing)
        Dim target As String = CStr(Filename)
        Select Case CType(FileFormat, XlFileFormat)
            Case XlFileFormat.xlExcel8 : Book.SaveAs(target, SpreadsheetGear.FileFormat.Excel8)
            Case XlFileFormat.xlOpenXMLWorkbookMacroEnabled : Book.SaveAs(target, SpreadsheetGear.FileFormat.OpenXMLWorkbookMacroEnabled)
            Case XlFileFormat.xlCSV : Book.SaveAs(target, SpreadsheetGear.FileFormat.CSV)
            Case XlFileFormat.xlUnicodeText : Book.SaveAs(target, SpreadsheetGear.FileFormat.UnicodeText)
            Case XlFileFormat.xlSYLK
                Dim used = Book.Worksheets(0).UsedRange
                Dim lines As New List(Of String) From {"ID;PWXL"}
                For Each c As SpreadsheetGear.IRange In used
                    Dim v = c.Value
                    If v IsNot Nothing Then lines.Add($"C;Y{c.Row + 1};X{c.Column + 1};K" & If(TypeOf v Is String, """" & CStr(v) & """", Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)))
                Next
                lines.Add("E")
                File.WriteAllLines(target, lines)
            Case Else : Book.SaveAs(target, SpreadsheetGear.FileFormat.OpenXMLWorkbook)
        End Select
    End Sub

    ''' <summary>Closes the workbook unless a BeforeClose handler cancels; SaveChanges True saves it first.</summary>
    Public Sub Close(Optional SaveChanges As Object = Nothing, Optional Filename As Object = Nothing, Optional RouteWorkbook As Object = Nothing) Implements _Workbook.Close
        Dim cancel As Boolean = False
        RaiseEvent BeforeClose(cancel)
        If cancel Then Return
        If TypeOf SaveChanges Is Boolean AndAlso CBool(SaveChanges) Then Save()
        Application.Workbooks.Items.Remove(Me)
        Book.Close()
    End Sub

End Class

Public Class Worksheet

    Friend ReadOnly Sheet As SpreadsheetGear.IWorksheet

    Friend Sub New(sheet As SpreadsheetGear.IWorksheet)
        Me.Sheet = sheet
    End Sub

    ''' <summary>Cells(row, column): row from 1, column from 1 or as letters ("B").</summary>
    Public ReadOnly Property Cells(RowIndex As Object, ColumnIndex As Object) As Object
        Get
            Dim col As Integer
            If Integer.TryParse(CStr(ColumnIndex), col) Then Return New Range(Sheet.Cells(CInt(RowIndex) - 1, col - 1))
            Return New Range(Sheet.Cells(CStr(ColumnIndex) & CInt(RowIndex).ToString()))
        End Get
    End Property

    Public Sub [Select](Optional Replace As Object = Nothing)
        Sheet.Select()
    End Sub

End Class

Public Class Range

    Private ReadOnly _cell As SpreadsheetGear.IRange

    Friend Sub New(cell As SpreadsheetGear.IRange)
        _cell = cell
    End Sub

    ''' <summary>As entered: "=" and a formula, or a constant (a number where it reads as one).</summary>
    Public Property Formula As Object
        Get
            Return _cell.Formula
        End Get
        Set(value As Object)
            _cell.Formula = Convert.ToString(value)
        End Set
    End Property

    ''' <summary>The calculated value: Double, String, Boolean, or Nothing when empty.</summary>
    Public ReadOnly Property Value(Optional RangeValueDataType As Object = Nothing) As Object
        Get
            Return _cell.Value
        End Get
    End Property

End Class

Public Enum XlFileFormat
    xlSYLK = 2
    xlCSV = 6
    xlUnicodeText = 42
    xlOpenXMLWorkbook = 51
    xlOpenXMLWorkbookMacroEnabled = 52
    xlExcel8 = 56
End Enum

Public Enum XlSaveAsAccessMode
    xlNoChange = 1
    xlShared = 2
    xlExclusive = 3
End Enum
