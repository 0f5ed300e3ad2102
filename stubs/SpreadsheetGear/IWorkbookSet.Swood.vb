' Stand-in for SpreadsheetGear's workbook set and formula evaluation (IWorkbookSet.Workbooks,
' ISheet.EvaluateValue), the members the SWOOD actions call: a formula is calculated by NPOI.
Imports System.Globalization

Namespace SpreadsheetGear

    Partial Public Class Factory
        Public Shared Function GetWorkbookSet(culture As CultureInfo) As IWorkbookSet
            Return New IWorkbookSet With {.Culture = culture}
        End Function
    End Class

    Partial Public Class IWorkbookSet
        Implements IDisposable

        Friend Culture As CultureInfo

        Public ReadOnly Property Workbooks As IWorkbooks
            Get
                Return New IWorkbooks(Me)
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class IWorkbooks
        Private ReadOnly _set As IWorkbookSet
        Friend Sub New(workbookSet As IWorkbookSet)
            _set = workbookSet
        End Sub

        ''' <summary>A new workbook with one empty sheet.</summary>
        Public Function Add() As IWorkbook
            Return Factory.GetWorkbook(_set.Culture)
        End Function
    End Class

    Public Interface ISheet
        Function EvaluateValue(formula As String) As Object
    End Interface

    Partial Public Class IWorksheet
        Implements ISheet

        ''' <summary>The value of a formula (without "="), calculated in a spare cell of this sheet
        ''' that is removed again: Double, String, Boolean or a ValueError.</summary>
        Public Function EvaluateValue(formula As String) As Object Implements ISheet.EvaluateValue
            Dim cell = Cells(LastRow, LastColumn)
            Try
                cell.Formula = "=" & formula
                Return cell.Value
            Finally
                Dim r = Sheet.GetRow(LastRow)
                If r IsNot Nothing Then Sheet.RemoveRow(r)
            End Try
        End Function
    End Class

End Namespace
