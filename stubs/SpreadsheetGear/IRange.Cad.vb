' Stand-in for SpreadsheetGear.IRange (members of the Office and Test actions).
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util

Namespace SpreadsheetGear

    Partial Public Class IRange

        ''' <summary>A cell or block by its A1 address ("B2", "A1:C3", whole columns "A:B"), counted from this range.</summary>
        Default Public ReadOnly Property Item(address As String) As IRange
            Get
                Dim a = CellRangeAddress.ValueOf(address)
                If a.FirstRow < 0 Then a = New CellRangeAddress(0, IWorksheet.LastRow, a.FirstColumn, a.LastColumn)
                Return Me(a.FirstRow, a.FirstColumn, a.LastRow, a.LastColumn)
            End Get
        End Property

        ''' <summary>The columns of this range.</summary>
        Public ReadOnly Property Columns As IRange
            Get
                Return Me
            End Get
        End Property

        Public Sub AutoFit()
            For col = Column1 To Math.Min(Column2, 255)
                Worksheet.Sheet.AutoSizeColumn(col)
            Next
        End Sub

        ''' <summary>Writes the table from the top left cell: a row of column names unless NoColumnHeaders, then the rows.</summary>
        Public Sub CopyFromDataTable(table As DataTable, flags As Data.SetDataFlags)
            Dim row = Row1
            If (flags And Data.SetDataFlags.NoColumnHeaders) = 0 Then
                For c = 0 To table.Columns.Count - 1
                    GetCell(row, Column1 + c, True).SetCellValue(table.Columns(c).ColumnName)
                Next
                row += 1
            End If
            For Each r As DataRow In table.Rows
                For c = 0 To table.Columns.Count - 1
                    Dim cell = GetCell(row, Column1 + c, True)
                    If TypeOf r(c) Is Double OrElse TypeOf r(c) Is Integer OrElse TypeOf r(c) Is Decimal Then cell.SetCellValue(CDbl(r(c))) Else cell.SetCellValue(r(c).ToString())
                Next
                row += 1
            Next
        End Sub

    End Class

End Namespace
