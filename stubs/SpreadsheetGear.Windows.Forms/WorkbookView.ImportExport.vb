' Stand-in for SpreadsheetGear.Windows.Forms.WorkbookView (members of the import/export actions'
' alias set editor): the workbook lock, the active cell, positions to cells, and the edit and
' scroll events.
Namespace SpreadsheetGear.Windows.Forms

    Partial Public Class WorkbookView

        ''' <summary>Raised before a cell is edited; Cancel refuses the edit.</summary>
        Public Event CellBeginEdit As EventHandler(Of CellBeginEditEventArgs)
        Public Event ScrollPositionChanged As EventHandler(Of ScrollPositionChangedEventArgs)

        Public ReadOnly Property ActiveWorkbookSet As IWorkbookSet
            Get
                Return ActiveWorkbook.WorkbookSet
            End Get
        End Property

        Public ReadOnly Property ActiveCell As IRange
            Get
                Dim a = Grid.CurrentCellAddress
                Return ActiveWorksheet.Cells(Math.Max(a.Y, 0), Math.Max(a.X, 0))
            End Get
        End Property

        ''' <summary>The row and column (zero-based, with the fraction of the cell) at a point of the view.</summary>
        Public Sub LocationToRange(x As Single, y As Single, ByRef row As Double, ByRef column As Double)
            Dim p = Grid.PointToClient(PointToScreen(New Point(CInt(x) - Left, CInt(y) - Top)))
            Dim headTop As Integer = If(Grid.ColumnHeadersVisible, Grid.ColumnHeadersHeight, 0)
            Dim height = If(Grid.RowCount > 0, Grid.Rows(0).Height, Grid.RowTemplate.Height)
            row = Math.Max(0, Grid.FirstDisplayedScrollingRowIndex) + Math.Max(0, p.Y - headTop) / height
            Dim lft As Integer = If(Grid.RowHeadersVisible, Grid.RowHeadersWidth, 0)
            Dim width = If(Grid.ColumnCount > 0, Grid.Columns(0).Width, 100)
            column = Math.Max(0, Grid.FirstDisplayedScrollingColumnIndex) + Math.Max(0, p.X - lft) / width
        End Sub

        Private Sub Grid_CellBeginEditEvent(sender As Object, e As DataGridViewCellCancelEventArgs) Handles Grid.CellBeginEdit
            If e.Cancel Then Return
            Dim args As New CellBeginEditEventArgs()
            RaiseEvent CellBeginEdit(Me, args)
            e.Cancel = args.Cancel
            _editing = Not e.Cancel
        End Sub

        Private Sub Grid_Scroll(sender As Object, e As ScrollEventArgs) Handles Grid.Scroll
            RaiseEvent ScrollPositionChanged(Me, New ScrollPositionChangedEventArgs())
        End Sub

    End Class

    Public Class CellBeginEditEventArgs
        Inherits ComponentModel.CancelEventArgs
    End Class

    Public Class ScrollPositionChangedEventArgs
        Inherits EventArgs
    End Class

End Namespace
