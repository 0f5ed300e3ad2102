' Stand-in for SpreadsheetGear.Windows.Forms.WorkbookView: shows the active sheet of a workbook in a
' grid (row and column headings, sheet tabs below), each cell showing its calculated value; text
' typed into a cell is written as its formula, and locked cells of a protected sheet can't be edited.
Namespace SpreadsheetGear.Windows.Forms

    Public Class WorkbookView
        Inherits UserControl

        Private WithEvents Grid As New DataGridView With {.Dock = DockStyle.Fill, .VirtualMode = True, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
                                                          .AllowUserToResizeRows = False, .SelectionMode = DataGridViewSelectionMode.CellSelect, .RowHeadersWidth = 56}
        Private WithEvents Tabs As New TabControl With {.Dock = DockStyle.Bottom, .Height = 22, .Alignment = TabAlignment.Bottom}
        Private ReadOnly _lock As New Object()
        Private _workbook As IWorkbook
        Private _editing As Boolean
        Private _last As Point

        Public Event ShowError As EventHandler(Of ShowErrorEventArgs)
        Public Event ActiveTabChanged As EventHandler(Of ActiveTabChangedEventArgs)
        Public Event RangeSelectionChanging As EventHandler(Of RangeSelectionChangingEventArgs)

        ''' <summary>
        ''' These Allow flags, FormulaBar and WorkbookSetState are only stored in this stub and
        ''' nothing here reads them; SpreadsheetGear's view uses them to enable its explorers,
        ''' designer, edit commands and formula bar.
        ''' </summary>
        Public Property AllowChartExplorer As Boolean
        Public Property AllowEditCommands As Boolean = True
        Public Property AllowRangeExplorer As Boolean
        Public Property AllowShapeExplorer As Boolean
        Public Property AllowWorkbookDesigner As Boolean
        Public Property AllowWorkbookExplorer As Boolean
        Public Property FormulaBar As Control
        Public Property WorkbookSetState As String
        Public ReadOnly Property ActiveWorkbookWindowInfo As New WindowInfo()
        ''' <summary>
        ''' Here the worksheet window info is the very same object as the workbook window info, so
        ''' setting either one sets both; SpreadsheetGear keeps separate workbook and worksheet
        ''' window settings.
        ''' </summary>
        Public ReadOnly Property ActiveWorksheetWindowInfo As WindowInfo = ActiveWorkbookWindowInfo
        Public ReadOnly Property ActiveCommandManager As CommandManager

        Public Sub New()
            ActiveCommandManager = New CommandManager(Me)
            Controls.Add(Grid)
            Controls.Add(Tabs)
            AddHandler Grid.KeyDown, Sub(s, e) OnKeyDown(e)
            AddHandler Grid.GotFocus, Sub(s, e) OnGotFocus(e)
        End Sub

        Public Property ActiveWorkbook As IWorkbook
            Get
                Return _workbook
            End Get
            Set(value As IWorkbook)
                _workbook = value
                Tabs.TabPages.Clear()
                For i = 0 To value.Book.NumberOfSheets - 1
                    Tabs.TabPages.Add(value.Book.GetSheetName(i))
                Next
                Tabs.SelectedIndex = value.Book.ActiveSheetIndex
                ShowSheet()
            End Set
        End Property

        Public ReadOnly Property ActiveWorksheet As IWorksheet
            Get
                Return _workbook?.ActiveWorksheet
            End Get
        End Property

        ''' <summary>The selected cells of the active sheet.</summary>
        Public ReadOnly Property RangeSelection As IRange
            Get
                Dim cells = Grid.SelectedCells.Cast(Of DataGridViewCell)().DefaultIfEmpty(Grid.CurrentCell).Where(Function(c) c IsNot Nothing).ToList()
                If cells.Count = 0 Then Return ActiveWorksheet.Cells(0, 0)
                Return ActiveWorksheet.Cells(cells.Min(Function(c) c.RowIndex), cells.Min(Function(c) c.ColumnIndex), cells.Max(Function(c) c.RowIndex), cells.Max(Function(c) c.ColumnIndex))
            End Get
        End Property

        Public Sub GetLock()
            ' This lock belongs to this view alone, so code that locks the workbook set elsewhere
            ' is not held off; SpreadsheetGear's GetLock takes the workbook set's own lock.
            Threading.Monitor.Enter(_lock)
        End Sub

        ''' <summary>Releases the lock; what was changed meanwhile (window settings, cells) is shown.</summary>
        Public Sub ReleaseLock()
            Threading.Monitor.Exit(_lock)
            Grid.ScrollBars = If(ActiveWorkbookWindowInfo.DisplayHorizontalScrollBar, ScrollBars.Horizontal, ScrollBars.None) Or If(ActiveWorkbookWindowInfo.DisplayVerticalScrollBar, ScrollBars.Vertical, ScrollBars.None)
            Tabs.Visible = ActiveWorkbookWindowInfo.DisplayWorkbookTabs
            Grid.RowHeadersVisible = ActiveWorksheetWindowInfo.DisplayHeadings
            Grid.ColumnHeadersVisible = ActiveWorksheetWindowInfo.DisplayHeadings
            Grid.Invalidate()
        End Sub

        Public Sub EndEdit()
            Grid.EndEdit()
        End Sub

        ''' <summary>Lays out the used cells of the active sheet and some empty ones beyond them.</summary>
        Private Sub ShowSheet()
            Dim used = ActiveWorksheet.UsedRange
            Grid.Rows.Clear()
            Grid.Columns.Clear()
            ' Only the used range plus a margin is laid out, with at least 26 columns and 100
            ' rows: a used range of 120 rows gives 140 grid rows, and one of 10 rows gives 100.
            ' Cells beyond that can't be reached, unlike SpreadsheetGear's view, which scrolls
            ' over the whole sheet.
            For c = 0 To Math.Max(used.ColumnCount + 5, 26) - 1
                Grid.Columns.Add(New DataGridViewTextBoxColumn With {.HeaderText = NPOI.SS.Util.CellReference.ConvertNumToColString(c), .SortMode = DataGridViewColumnSortMode.NotSortable})
            Next
            Grid.RowCount = Math.Max(used.RowCount + 20, 100)
            For r = 0 To Grid.RowCount - 1
                Grid.Rows(r).HeaderCell.Value = (r + 1).ToString()
            Next
            Dim active = ActiveWorksheet.Sheet.ActiveCell
            If active IsNot Nothing AndAlso active.Row < Grid.RowCount AndAlso active.Column < Grid.ColumnCount Then Grid.CurrentCell = Grid(active.Column, active.Row)
            _last = Grid.CurrentCellAddress
        End Sub

        Private Sub Tabs_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Tabs.SelectedIndexChanged
            If _workbook Is Nothing OrElse Tabs.SelectedIndex < 0 OrElse Tabs.SelectedIndex = _workbook.Book.ActiveSheetIndex Then Return
            _workbook.Worksheets(Tabs.SelectedIndex).Select()
            ShowSheet()
            RaiseEvent ActiveTabChanged(Me, New ActiveTabChangedEventArgs())
        End Sub

        Private Sub Grid_CellValueNeeded(sender As Object, e As DataGridViewCellValueEventArgs) Handles Grid.CellValueNeeded
            Dim cell = ActiveWorksheet?.Cells(e.RowIndex, e.ColumnIndex)
            If cell Is Nothing Then Return
            If _editing AndAlso Grid.CurrentCellAddress = New Point(e.ColumnIndex, e.RowIndex) Then
                e.Value = cell.Formula
            Else
                e.Value = Convert.ToString(cell.Value, _workbook.Culture)
            End If
        End Sub

        Private Sub Grid_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles Grid.CellBeginEdit
            e.Cancel = ActiveWorksheet.ProtectContents AndAlso ActiveWorksheet.Cells(e.RowIndex, e.ColumnIndex).Locked
            _editing = Not e.Cancel
        End Sub

        Private Sub Grid_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles Grid.CellEndEdit
            _editing = False
            Grid.Invalidate()
        End Sub

        ''' <summary>Text entered into a cell becomes its formula; one that can't be read is reported through ShowError.</summary>
        Private Sub Grid_CellValuePushed(sender As Object, e As DataGridViewCellValueEventArgs) Handles Grid.CellValuePushed
            Try
                ActiveWorksheet.Cells(e.RowIndex, e.ColumnIndex).Formula = Convert.ToString(e.Value)
            Catch ex As Exception
                ReportError(ex.Message)
            End Try
            Grid.Invalidate()
        End Sub

        Friend Sub ReportError(message As String)
            Dim args As New ShowErrorEventArgs(message)
            RaiseEvent ShowError(Me, args)
            If Not args.Handled Then MessageBox.Show(Me, args.Message, args.Caption)
        End Sub

        ''' <summary>
        ''' A new current cell is offered to RangeSelectionChanging first; when it is cancelled the
        ''' selection goes to the cell the handler selected, else back to where it was.
        ''' </summary>
        Private Sub Grid_CurrentCellChanged(sender As Object, e As EventArgs) Handles Grid.CurrentCellChanged
            If _workbook Is Nothing OrElse Grid.CurrentCell Is Nothing OrElse Grid.CurrentCellAddress = _last Then Return
            Dim args As New RangeSelectionChangingEventArgs(ActiveWorksheet.Cells(Grid.CurrentCellAddress.Y, Grid.CurrentCellAddress.X))
            Dim before = ActiveWorksheet.Sheet.ActiveCell
            RaiseEvent RangeSelectionChanging(Me, args)
            If Not args.Cancel Then
                _last = Grid.CurrentCellAddress
                ActiveWorksheet.Sheet.ActiveCell = New NPOI.SS.Util.CellAddress(_last.Y, _last.X)
                Return
            End If
            Dim after = ActiveWorksheet.Sheet.ActiveCell
            Dim target = If(after IsNot Nothing AndAlso Not after.Equals(before), New Point(after.Column, after.Row), _last)
            BeginInvoke(New Action(Sub() If target.Y < Grid.RowCount AndAlso target.X < Grid.ColumnCount Then Grid.CurrentCell = Grid(target.X, target.Y)))
        End Sub

    End Class

    ''' <summary>What the window shows: scroll bars, sheet tabs, row and column headings.</summary>
    Public Class WindowInfo
        Public Property DisplayHorizontalScrollBar As Boolean = True
        Public Property DisplayVerticalScrollBar As Boolean = True
        Public Property DisplayWorkbookTabs As Boolean = True
        Public Property DisplayHeadings As Boolean = True
    End Class

    Public Class ShowErrorEventArgs
        Inherits EventArgs
        Public Property Caption As String = "SpreadsheetGear"
        Public ReadOnly Property Message As String
        Public Property Handled As Boolean
        Public Sub New(message As String)
            Me.Message = message
        End Sub
    End Class

    Public Class ActiveTabChangedEventArgs
        Inherits EventArgs
    End Class

    Public Class RangeSelectionChangingEventArgs
        Inherits ComponentModel.CancelEventArgs
        Public ReadOnly Property RangeSelection As IRange
        Public Sub New(rangeSelection As IRange)
            Me.RangeSelection = rangeSelection
        End Sub
    End Class

End Namespace
