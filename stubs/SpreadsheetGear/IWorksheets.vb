' Stand-in for SpreadsheetGear.IWorksheets (a class here): the sheets of a workbook.
Namespace SpreadsheetGear

    Partial Public Class IWorksheets

        Friend ReadOnly Workbook As IWorkbook

        Friend Sub New(workbook As IWorkbook)
            Me.Workbook = workbook
        End Sub

        ''' <summary>The sheet at a zero-based index.</summary>
        Default Public ReadOnly Property Item(index As Integer) As IWorksheet
            Get
                Return New IWorksheet(Workbook, Workbook.Book.GetSheetAt(index))
            End Get
        End Property

        ''' <summary>The sheet of that name, or Nothing if there is none.</summary>
        Default Public ReadOnly Property Item(name As String) As IWorksheet
            Get
                Dim sheet = Workbook.Book.GetSheet(name)
                Return If(sheet Is Nothing, Nothing, New IWorksheet(Workbook, sheet))
            End Get
        End Property

    End Class

End Namespace
