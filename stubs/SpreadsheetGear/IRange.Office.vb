' Stand-in for SpreadsheetGear.IRange (members of the Office actions and the workbook view stand-in).
Imports NPOI.SS.UserModel

Namespace SpreadsheetGear

    Partial Public Class IRange
        Implements IEnumerable(Of IRange)

        ''' <summary>The top left cell as entered: "=" and its formula, else its constant as text ("" when empty).</summary>
        Private Function ReadFormula() As String
            Dim c As ICell = GetCell(Row1, Column1, False)
            If c Is Nothing Then Return ""
            Select Case c.CellType
                Case CellType.Formula : Return "=" & c.CellFormula
                Case CellType.Numeric : Return c.NumericCellValue.ToString(Worksheet.Workbook.Culture)
                Case CellType.Boolean : Return If(c.BooleanCellValue, "TRUE", "FALSE")
                Case CellType.String : Return c.StringCellValue
                Case Else : Return ""
            End Select
        End Function

        ''' <summary>True when every cell of the range is locked (a cell without a style of its own is).</summary>
        Public ReadOnly Property Locked As Boolean
            Get
                Return Me.All(Function(r) If(r.GetCell(r.Row1, r.Column1, False)?.CellStyle?.IsLocked, True))
            End Get
        End Property

        Public ReadOnly Property Cells As IRange
            Get
                Return Me
            End Get
        End Property

        ''' <summary>Zero-based row and column of the top left cell.</summary>
        Public ReadOnly Property Row As Integer
            Get
                Return Row1
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return Column1
            End Get
        End Property

        Public ReadOnly Property RowCount As Integer
            Get
                Return Row2 - Row1 + 1
            End Get
        End Property

        Public ReadOnly Property ColumnCount As Integer
            Get
                Return Column2 - Column1 + 1
            End Get
        End Property

        ''' <summary>Makes the top left cell the active cell and the sheet the active sheet.</summary>
        Public Sub [Select]()
            Worksheet.Sheet.ActiveCell = New NPOI.SS.Util.CellAddress(Row1, Column1)
            Worksheet.Select()
        End Sub

        ''' <summary>Each cell, row by row.</summary>
        Public Function GetEnumerator() As IEnumerator(Of IRange) Implements IEnumerable(Of IRange).GetEnumerator
            Return (From r In Enumerable.Range(Row1, RowCount) From c In Enumerable.Range(Column1, ColumnCount) Select New IRange(Worksheet, r, c, r, c)).GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

    End Class

End Namespace
