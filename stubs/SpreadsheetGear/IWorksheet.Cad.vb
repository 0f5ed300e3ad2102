' Stand-in for SpreadsheetGear.IWorksheet (members of the Office and Test actions).
Namespace SpreadsheetGear

    Partial Public Class IWorksheet

        Public Property Name As String
            Get
                Return Sheet.SheetName
            End Get
            Set(value As String)
                Workbook.Book.SetSheetName(Workbook.Book.GetSheetIndex(Sheet), value)
            End Set
        End Property

        ''' <summary>From A1 to the last written row and column.</summary>
        Public ReadOnly Property UsedRange As IRange
            Get
                Dim lastCol = Enumerable.Range(0, Sheet.LastRowNum + 1).Select(Function(r) If(Sheet.GetRow(r)?.LastCellNum, 0)).DefaultIfEmpty(0).Max()
                Return New IRange(Me, 0, 0, Sheet.LastRowNum, Math.Max(lastCol - 1, 0))
            End Get
        End Property

    End Class

End Namespace
