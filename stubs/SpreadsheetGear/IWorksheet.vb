' Stand-in for SpreadsheetGear.IWorksheet (a class here): one sheet of a workbook.
Namespace SpreadsheetGear

    Partial Public Class IWorksheet

        Friend Const LastRow As Integer = 1048575
        Friend Const LastColumn As Integer = 16383

        Friend ReadOnly Workbook As IWorkbook
        Friend ReadOnly Sheet As NPOI.SS.UserModel.ISheet

        Friend Sub New(workbook As IWorkbook, sheet As NPOI.SS.UserModel.ISheet)
            Me.Workbook = workbook
            Me.Sheet = sheet
        End Sub

        ''' <summary>All cells of the sheet; Cells(row, column) picks one, zero-based.</summary>
        Public ReadOnly Property Cells As IRange
            Get
                Return New IRange(Me, 0, 0, LastRow, LastColumn)
            End Get
        End Property

        ''' <summary>All cells of the sheet; Range(row1, column1, row2, column2) picks a block.</summary>
        Public ReadOnly Property Range As IRange
            Get
                Return Cells
            End Get
        End Property

    End Class

End Namespace
