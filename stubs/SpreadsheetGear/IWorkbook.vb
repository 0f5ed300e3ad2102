' Stand-in for SpreadsheetGear.IWorkbook (a class here, not an interface): an NPOI workbook with
' the culture it was opened with and one formula evaluator.
Imports System.Globalization

Namespace SpreadsheetGear

    Partial Public Class IWorkbook

        Friend ReadOnly Book As NPOI.SS.UserModel.IWorkbook
        Friend ReadOnly Culture As CultureInfo
        Friend ReadOnly Evaluator As NPOI.SS.UserModel.IFormulaEvaluator

        Friend Sub New(book As NPOI.SS.UserModel.IWorkbook, culture As CultureInfo)
            Me.Book = book
            Me.Culture = If(culture, CultureInfo.CurrentCulture)
            Evaluator = book.GetCreationHelper().CreateFormulaEvaluator()
        End Sub

        Public ReadOnly Property Worksheets As IWorksheets
            Get
                Return New IWorksheets(Me)
            End Get
        End Property

        Public Sub Close()
            Book.Close()
        End Sub

    End Class

End Namespace
