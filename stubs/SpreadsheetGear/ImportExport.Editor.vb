' Stand-in for SpreadsheetGear (members of the import/export actions' alias set editor): what the
' editor does to its sheet (insert/delete columns, styles, column widths, frozen panes, the lock).
Imports System.IO
Imports NPOI.SS.UserModel

Namespace SpreadsheetGear

    Public Enum HAlign
        General
        Left
        Center
        Right
    End Enum

    Public Enum VAlign
        Top
        Center
        Bottom
    End Enum

    Public Enum PasteType
        All
        Values
    End Enum

    Public Enum PasteOperation
        None
    End Enum

    Public Structure Color
        Public ReadOnly Argb As Integer
        Private Sub New(argb As Integer)
            Me.Argb = argb
        End Sub
        Public Shared Function FromArgb(argb As Integer) As Color
            Return New Color(argb)
        End Function
    End Structure

    ''' <summary>The workbooks' lock (one for all sets here): one thread at a time changes them.</summary>
    Public Class IWorkbookSet
        Private Shared ReadOnly _lock As New Object()
        Public Sub GetLock()
            Threading.Monitor.Enter(_lock)
        End Sub
        Public Sub ReleaseLock()
            Threading.Monitor.Exit(_lock)
        End Sub
    End Class

    Public Class IPane
        Private ReadOnly _sheet As IWorksheet
        Friend Sub New(sheet As IWorksheet)
            _sheet = sheet
        End Sub
        ''' <summary>The top visible row.</summary>
        Public ReadOnly Property ScrollRow As Integer
            Get
                Return _sheet.Sheet.TopRow
            End Get
        End Property
    End Class

    Public Class IWorksheetWindowInfo
        Private ReadOnly _sheet As IWorksheet
        Friend Sub New(sheet As IWorksheet)
            _sheet = sheet
        End Sub
        ''' <summary>Freezes the rows above and the columns left of the active cell (at A1 nothing is frozen).</summary>
        Public WriteOnly Property FreezePanes As Boolean
            Set(value As Boolean)
                Dim a = If(_sheet.Sheet.ActiveCell, New NPOI.SS.Util.CellAddress(0, 0))
                If a.Row = 0 AndAlso a.Column = 0 AndAlso _sheet.Sheet.PaneInformation Is Nothing Then Return
                If value Then _sheet.Sheet.CreateFreezePane(a.Column, a.Row) Else _sheet.Sheet.CreateFreezePane(0, 0)
            End Set
        End Property
        Public ReadOnly Property ActivePane As IPane
            Get
                Return New IPane(_sheet)
            End Get
        End Property
    End Class

    Partial Public Class IWorkbook
        ''' <summary>
        ''' Each workbook gets a set of its own here, even one added through IWorkbookSet.Workbooks,
        ''' where SpreadsheetGear returns the set that holds the workbook.
        ''' </summary>
        Public ReadOnly Property WorkbookSet As New IWorkbookSet()
    End Class

    Partial Public Class IWorksheet

        Public ReadOnly Property WindowInfo As IWorksheetWindowInfo
            Get
                Return New IWorksheetWindowInfo(Me)
            End Get
        End Property

        ''' <summary>The sheet's shown values as a file of that format, in memory.</summary>
        Public Function SaveToMemory(format As FileFormat) As Byte()
            Dim file = Path.GetTempFileName()
            Try
                Dim copy As New IWorkbook(New NPOI.XSSF.UserModel.XSSFWorkbook(), Workbook.Culture)
                Dim target = copy.Book.CreateSheet(Name)
                Dim formatter As New DataFormatter(Workbook.Culture)
                For Each r As IRow In Sheet
                    Dim nr = target.CreateRow(r.RowNum)
                    For Each c In r.Cells
                        nr.CreateCell(c.ColumnIndex).SetCellValue(formatter.FormatCellValue(c, Workbook.Evaluator))
                    Next
                Next
                copy.SaveAs(file, format)
                Return IO.File.ReadAllBytes(file)
            Finally
                IO.File.Delete(file)
            End Try
        End Function

    End Class

    Public Class IFont
        Private ReadOnly _range As IRange
        Friend Sub New(range As IRange)
            _range = range
        End Sub
        Public WriteOnly Property Bold As Boolean
            Set(value As Boolean)
                _range.SetStyle(Sub(s, b)
                                    ' A fresh default font replaces the cell's font, so its name,
                                    ' size and other settings are lost; SpreadsheetGear changes
                                    ' only the bold setting.
                                    Dim f = b.CreateFont()
                                    f.IsBold = value
                                    s.SetFont(f)
                                End Sub)
            End Set
        End Property
    End Class

    Public Class IInterior
        Private ReadOnly _range As IRange
        Friend Sub New(range As IRange)
            _range = range
        End Sub
        Public WriteOnly Property Color As Color
            Set(value As Color)
                _range.SetStyle(Sub(s, b)
                                    Dim rgb = BitConverter.GetBytes(value.Argb)
                                    ' Only .xlsx styles take the colour here; an .xls workbook
                                    ' gets a solid fill with no colour set, unlike
                                    ' SpreadsheetGear, which colours both.
                                    Dim xs = TryCast(s, NPOI.XSSF.UserModel.XSSFCellStyle)
                                    If xs IsNot Nothing Then xs.SetFillForegroundColor(New NPOI.XSSF.UserModel.XSSFColor(New Byte() {rgb(2), rgb(1), rgb(0)}))
                                    s.FillPattern = FillPattern.SolidForeground
                                End Sub)
            End Set
        End Property
    End Class

    Partial Public Class IRange

        Private ReadOnly Property WholeColumns As Boolean
            Get
                Return Row1 = 0 AndAlso Row2 = IWorksheet.LastRow
            End Get
        End Property

        Private ReadOnly Property WholeRows As Boolean
            Get
                Return Column1 = 0 AndAlso Column2 = IWorksheet.LastColumn
            End Get
        End Property

        ''' <summary>The top left cell as shown ("" when empty).</summary>
        Public ReadOnly Property Text As String
            Get
                Dim c As ICell = GetCell(Row1, Column1, False)
                Return If(c Is Nothing, "", New DataFormatter(Worksheet.Workbook.Culture).FormatCellValue(c, Worksheet.Workbook.Evaluator))
            End Get
        End Property

        Public ReadOnly Property EntireColumn As IRange
            Get
                Return New IRange(Worksheet, 0, Column1, IWorksheet.LastRow, Column2)
            End Get
        End Property

        Public ReadOnly Property EntireRow As IRange
            Get
                Return New IRange(Worksheet, Row1, 0, Row2, IWorksheet.LastColumn)
            End Get
        End Property

        ''' <summary>The last cell going up from the top left cell (as Ctrl+Up does).</summary>
        Public ReadOnly Property EndUp As IRange
            Get
                Dim filled = Function(row As Integer) New IRange(Worksheet, row, Column1, row, Column1).Value IsNot Nothing
                Dim r = Row1
                If r > 0 AndAlso filled(r) AndAlso filled(r - 1) Then
                    While r > 0 AndAlso filled(r - 1) : r -= 1 : End While
                ElseIf r > 0 Then
                    r -= 1
                    While r > 0 AndAlso Not filled(r) : r -= 1 : End While
                End If
                Return New IRange(Worksheet, r, Column1, r, Column1)
            End Get
        End Property

        Public ReadOnly Property Font As IFont
            Get
                Return New IFont(Me)
            End Get
        End Property

        Public ReadOnly Property Interior As IInterior
            Get
                Return New IInterior(Me)
            End Get
        End Property

        Public WriteOnly Property ColumnWidth As Double
            Set(value As Double)
                For c = Column1 To Column2
                    Worksheet.Sheet.SetColumnWidth(c, CInt(value * 256))
                Next
            End Set
        End Property

        Public WriteOnly Property HorizontalAlignment As HAlign
            Set(value As HAlign)
                SetStyle(Sub(s, b) s.Alignment = CType([Enum].Parse(GetType(NPOI.SS.UserModel.HorizontalAlignment), value.ToString()), NPOI.SS.UserModel.HorizontalAlignment))
            End Set
        End Property

        Public WriteOnly Property VerticalAlignment As VAlign
            Set(value As VAlign)
                SetStyle(Sub(s, b) s.VerticalAlignment = CType([Enum].Parse(GetType(NPOI.SS.UserModel.VerticalAlignment), value.ToString()), NPOI.SS.UserModel.VerticalAlignment))
            End Set
        End Property

        Public WriteOnly Property NumberFormat As String
            Set(value As String)
                SetStyle(Sub(s, b) s.DataFormat = b.CreateDataFormat().GetFormat(value))
            End Set
        End Property

        ''' <summary>
        ''' Changes a copy of the style of each column (whole columns) or row (whole rows), and of
        ''' each written cell of the range.
        ''' </summary>
        Friend Sub SetStyle(change As Action(Of ICellStyle, NPOI.SS.UserModel.IWorkbook))
            Dim book = Worksheet.Workbook.Book, sheet = Worksheet.Sheet
            Dim restyle = Function(old As ICellStyle) As ICellStyle
                              Dim s = book.CreateCellStyle()
                              If old IsNot Nothing Then s.CloneStyleFrom(old)
                              change(s, book)
                              Return s
                          End Function
            ' When the range is the whole sheet, neither branch runs and only written cells are
            ' restyled, where SpreadsheetGear formats the sheet as a whole.
            If WholeColumns AndAlso Not WholeRows Then
                For c = Column1 To Column2
                    sheet.SetDefaultColumnStyle(c, restyle(sheet.GetColumnStyle(c)))
                Next
            ElseIf WholeRows AndAlso Not WholeColumns Then
                For r = Row1 To Row2
                    Dim row = If(sheet.GetRow(r), sheet.CreateRow(r))
                    row.RowStyle = restyle(row.RowStyle)
                Next
            End If
            ' Cells never written inside a partial range do not take the change, so a value
            ' written there later lacks it, unlike SpreadsheetGear.
            For r = Row1 To Math.Min(Row2, sheet.LastRowNum)
                Dim row = sheet.GetRow(r)
                If row Is Nothing Then Continue For
                For Each c In row.Cells.Where(Function(x) x.ColumnIndex >= Column1 AndAlso x.ColumnIndex <= Column2).ToList()
                    c.CellStyle = restyle(c.CellStyle)
                Next
            Next
        End Sub

        Public Sub Activate()
            [Select]()
        End Sub

        ''' <summary>Inserts empty columns (whole columns) or rows where the range stands; the rest moves right or down.</summary>
        Public Sub Insert()
            ' A range that is not whole columns moves whole rows down here, where SpreadsheetGear
            ' shifts only the cells of a partial block.
            If WholeColumns Then
                ShiftColumns(Column1, ColumnCount)
            ElseIf Row1 <= Worksheet.Sheet.LastRowNum Then
                Worksheet.Sheet.ShiftRows(Row1, Worksheet.Sheet.LastRowNum, RowCount)
            End If
        End Sub

        ''' <summary>Removes the range's columns (whole columns) or rows; the rest moves left or up.</summary>
        Public Sub Delete()
            If WholeColumns Then
                ShiftColumns(Column2 + 1, -ColumnCount)
                Return
            End If
            For r = Row1 To Math.Min(Row2, Worksheet.Sheet.LastRowNum)
                Dim row = Worksheet.Sheet.GetRow(r)
                If row IsNot Nothing Then Worksheet.Sheet.RemoveRow(row)
            Next
            If Row2 < Worksheet.Sheet.LastRowNum Then Worksheet.Sheet.ShiftRows(Row2 + 1, Worksheet.Sheet.LastRowNum, -RowCount)
        End Sub

        ''' <summary>Moves the cells from column 'first' on by n columns; cells moved onto are replaced.</summary>
        Private Sub ShiftColumns(first As Integer, n As Integer)
            For Each row As IRow In Worksheet.Sheet
                If n < 0 Then
                    For Each gone In row.Cells.Where(Function(c) c.ColumnIndex >= first + n AndAlso c.ColumnIndex < first).ToList()
                        row.RemoveCell(gone)
                    Next
                End If
                Dim moving = row.Cells.Where(Function(c) c.ColumnIndex >= first).OrderBy(Function(c) If(n > 0, -c.ColumnIndex, c.ColumnIndex)).ToList()
                For Each c In moving
                    Dim nc = row.CreateCell(c.ColumnIndex + n)
                    nc.CellStyle = c.CellStyle
                    Select Case c.CellType
                        ' Formula text is copied unchanged, so its references are not adjusted for
                        ' the moved columns, as SpreadsheetGear adjusts them.
                        Case CellType.Formula : nc.SetCellFormula(c.CellFormula)
                        Case CellType.Numeric : nc.SetCellValue(c.NumericCellValue)
                        Case CellType.Boolean : nc.SetCellValue(c.BooleanCellValue)
                        Case CellType.String : nc.SetCellValue(c.StringCellValue)
                    End Select
                    row.RemoveCell(c)
                Next
            Next
            Worksheet.Workbook.Evaluator.ClearAllCachedResultValues()
        End Sub

    End Class

End Namespace

Namespace SpreadsheetGear

    Partial Public Class IRange

        ''' <summary>Writes the top left cell: a number as a number, other values as text, Nothing empties it.</summary>
        Private Sub SetValue(value As Object)
            If value Is Nothing Then
                ' Removing the cell also drops its style, where SpreadsheetGear clears only the
                ' value and keeps the formatting.
                Dim c As ICell = GetCell(Row1, Column1, False)
                If c IsNot Nothing Then c.Row.RemoveCell(c)
            ElseIf TypeOf value Is Double OrElse TypeOf value Is Integer OrElse TypeOf value Is Decimal Then
                GetCell(Row1, Column1, True).SetCellValue(CDbl(value))
            ElseIf TypeOf value Is Boolean Then
                GetCell(Row1, Column1, True).SetCellValue(CBool(value))
            Else
                ' A DateTime is stored as its text here; SpreadsheetGear stores it as a date
                ' serial number.
                GetCell(Row1, Column1, True).SetCellValue(value.ToString())
            End If
            Worksheet.Workbook.Evaluator.ClearAllCachedResultValues()
        End Sub

    End Class

End Namespace
