' Code-behind for a WPF window that shows the rows of a MetaDataParentChildData DataContext in a
' Telerik grid. Rows carry Visible, Origin and Order fields. A mouse-up on a Tree cell flips the
' collapsed state of the node found by the row's Order. A forward search walks every row and
' column, keeping the last hit in _lastFoundCell so that each repeated search resumes after it.
' Export writes the filtered view through SpreadsheetGear, and a check box swaps the view's row
' filter to hide ParentChild rows.
Option Explicit On
Option Strict On

Imports System.Data
Imports System.Windows
Imports Telerik.Windows.Controls
Imports System.Windows.Input
Imports Telerik.Windows.Controls.GridView

''' <summary>
''' Interaction Logic for WindowsMetaDataParentChild
''' </summary>
Partial Public Class WindowsMetaDataParentChild

    'needed for searching
    Private _lastFoundCell As GridViewCellInfo = Nothing

    ''' <summary>
    ''' The theme is set after InitializeComponent because DataGridCombined only exists once the
    ''' XAML has been loaded.
    ''' </summary>
    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Telerik.Windows.Controls.StyleManager.SetTheme(DataGridCombined, New Telerik.Windows.Controls.Office2019Theme())

    End Sub


    Private Sub DataGridCombined_AutoGeneratingColumn(sender As Object, e As GridViewAutoGeneratingColumnEventArgs)
        ' The Visible column only drives the row filter and is not shown.
        e.Cancel = (e.Column.UniqueName = "Visible")
    End Sub

    ''' <summary>
    ''' Header cells are skipped, so clicking a column header never toggles a node.
    ''' </summary>
    Private Sub DataGridCombined_CellLoaded(sender As Object, e As GridView.CellEventArgs)
        If Not TypeOf e.Cell Is GridViewHeaderCell Then
            Dim myCell As GridViewCell = TryCast(e.Cell, GridViewCell)

            If myCell IsNot Nothing Then
                ' The last argument True (handledEventsToo) makes the handler run even when the
                ' grid has already marked the mouse-up as handled.
                myCell.AddHandler(UIElement.MouseLeftButtonUpEvent, New MouseButtonEventHandler(AddressOf GridViewCell_MouseUp), True)
            End If
        End If
    End Sub

    Private Sub DataGridCombined_CellUnloaded(sender As Object, e As GridView.CellEventArgs)
        Dim myCell As GridViewCellBase = e.Cell
        ' A new delegate for the same method compares equal to the one added in CellLoaded, so
        ' this removes it. Without this, a cell that is loaded again would hold two handlers and
        ' toggle twice per click.
        myCell.RemoveHandler(UIElement.MouseLeftButtonUpEvent, New MouseButtonEventHandler(AddressOf GridViewCell_MouseUp))
    End Sub

    ''' <summary>
    ''' Only cells in the column whose UniqueName is "Tree" react; the row's DataRowView is passed
    ''' on to ToggleCollapsed.
    ''' </summary>
    Private Sub GridViewCell_MouseUp(sender As Object, mouseButtonEventArgs As MouseButtonEventArgs)
        Dim cell As GridViewCell = TryCast(sender, GridViewCell)
        If cell IsNot Nothing Then
            Dim column As GridViewColumn = cell.Column
            If column IsNot Nothing Then
                If column.UniqueName = "Tree" Then
                    ToggleCollapsed(TryCast(cell.DataContext, DataRowView))
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' The tooltip starts with the text the cell shows. For Attribute columns it adds a blank line
    ''' and then the header text that the data object gives for that column and the row's origin.
    ''' </summary>
    Private Sub GridViewCell_ToolTipOpening(sender As Object, e As Controls.ToolTipEventArgs)
        Dim cell As GridViewCell = TryCast(e.Source, GridViewCell)
        If cell IsNot Nothing Then
            Dim txt = ""

            Dim column = cell.Column
            Dim parentData = TryCast(DataContext, MetaDataParentChildData)

            Dim txtBlock = TryCast(cell.Content, Controls.TextBlock)
            If txtBlock IsNot Nothing Then
                txt = txtBlock.Text
            End If

            If column.UniqueName.StartsWith("Attribute", StringComparison.OrdinalIgnoreCase) AndAlso parentData IsNot Nothing Then
                ' The lookup uses All unless the row's Origin names one of the two known sources.
                Dim col = MetaDataParentChildData.GetColumnHeaderEnum.All
                Dim drv = TryCast(cell.DataContext, DataRowView)
                If drv IsNot Nothing Then
                    ' Both sides are lowercased, so the match ignores case: an Origin of
                    ' "PARENTCHILD" selects ParentChild, while any other value keeps All.
                    Select Case drv("Origin").ToString().ToLower()
                        Case "MetaData".ToLower
                            col = MetaDataParentChildData.GetColumnHeaderEnum.MetaData
                        Case "ParentChild".ToLower
                            col = MetaDataParentChildData.GetColumnHeaderEnum.ParentChild
                        Case Else
                    End Select
                End If
                Dim header = CStr(parentData.GetColumnHeader(column.UniqueName, col))
                If Not String.IsNullOrEmpty(header) Then
                    txt &= vbCrLf & vbCrLf & header
                End If
            End If

            cell.ToolTip = txt
        End If
    End Sub



    'Toggle collapse for selected row
    Private Sub ToggleCollapsed(drv As DataRowView)
        ' The row's Order value identifies the tree node. The node's Collapsed flag is negated and
        ' handed to SetNodeCollapsed. Nothing happens for a null row, a foreign DataContext or an
        ' unknown Order.
        Dim dc = TryCast(DataContext, MetaDataParentChildData)
        If dc IsNot Nothing AndAlso drv IsNot Nothing Then
            Dim order = CInt(drv("Order"))
            Dim node = dc.GetNodeFromOrder(order)
            If node IsNot Nothing Then
                Dim collapsed = Not node.Collapsed
                dc.SetNodeCollapsed(node, collapsed)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the column of the current cell is copied; cells in every other column are cancelled.
    ''' </summary>
    Private Sub DataGridCombined_CopyingCellClipboardContent(sender As Object, e As GridViewCellClipboardEventArgs)
        Try
            ' The value is cleared first so that a failure caught below leaves an empty string
            ' rather than the default content.
            e.Value = ""

            If e.Cell.Column.UniqueName = DataGridCombined.CurrentCell.Column.UniqueName Then
                Dim drv As DataRowView = TryCast(e.Cell.Item, DataRowView)
                If drv IsNot Nothing Then
                    ' The raw value is read from the underlying row by the column's UniqueName
                    ' instead of the displayed text.
                    e.Value = drv(e.Cell.Column.UniqueName).ToString()
                    e.Handled = True
                End If
            Else
                e.Cancel = True
            End If

        Catch ex As Exception
            'do nothing
        End Try
    End Sub

    'Search for value, enable complete word or case sensitive search
    Private Sub SearchValue(matchValue As String, caseSensitive As Boolean, completeWord As Boolean)
        ' With no previous hit the search matches from the first cell. Otherwise cells are skipped
        ' until the previous hit has been passed, so search resumes in row-then-column order.
        Dim searchCurrent As Boolean = (_lastFoundCell Is Nothing)
        'Is the definition of the comparison method
        Dim str As StringComparison = If(caseSensitive, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
        ' This code loops through all the data items from the GridView and tries to find
        'the one that should be currently selected. You can also make this search in a database.
        'Fetch data for searching
        Dim myData As MetaDataParentChildData = TryCast(DataContext, MetaDataParentChildData)

        If myData IsNot Nothing Then
            For Each rowView As DataRowView In myData.Data
                For Each myColumn As GridViewColumn In DataGridCombined.Columns
                    'cell that contains the currently iterated data
                    Dim cellInfo = New GridViewCellInfo(rowView, myColumn)

                    ' Cells are only compared once searchCurrent is true. Before that, each cell
                    ' is checked for equality with the last hit, and matching starts at the cell
                    ' after it.
                    If searchCurrent Then
                        'enables complete match
                        Dim match = False
                        ' Example with case-insensitive search for "abc": a cell "xABCy" matches
                        ' as a substring, but with completeWord on only a whole value of "abc" or
                        ' "ABC" matches.
                        If completeWord Then
                            ' The row value is taken at the column's DisplayIndex position.
                            match = rowView(myColumn.DisplayIndex).ToString().Equals(matchValue, str)
                        Else
                            match = (rowView(myColumn.DisplayIndex).ToString().IndexOf(matchValue, str) >= 0)
                        End If
                        If match Then
                            DataGridCombined.SelectedItem = rowView
                            DataGridCombined.ScrollIntoView(rowView, myColumn)
                            DataGridCombined.Focus()
                            DataGridCombined.CurrentCellInfo = cellInfo
                            _lastFoundCell = cellInfo
                            Return
                        End If
                    ElseIf cellInfo.Equals(_lastFoundCell) Then
                        'the next data item will be checked
                        searchCurrent = True
                    End If
                Next
            Next
        End If

        'if we are here, then no more items are found:
        If _lastFoundCell IsNot Nothing Then
            ' Reaching the end after an earlier hit shows this message and puts the current cell
            ' back on that hit.
            MsgBox("Kein weiteres Element gefunden.", MsgBoxStyle.Information, My.Resources.Language.ShowDatatableInGrid_Datatable_Title)
            DataGridCombined.Focus()

            'the last found value:
            DataGridCombined.CurrentCellInfo = _lastFoundCell
        Else
            MsgBox("Nichts gefunden.", MsgBoxStyle.Information, My.Resources.Language.ShowDatatableInGrid_Datatable_Title)
            DataGridCombined.Focus()
        End If
        ' Clearing the hit in both cases makes the next search start again from the first row.
        _lastFoundCell = Nothing
    End Sub


    ''' <summary>
    ''' New search text must not resume after a hit for the old text.
    ''' </summary>
    Private Sub TextSearch_TextChanged(sender As Object, e As Controls.TextChangedEventArgs)
        'This function will be called when you change the text in the search box:
        _lastFoundCell = Nothing
    End Sub

    'Call search
    Private Sub SearchCommand_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' Empty text is ignored here as well as in CanExecute.
        If Not String.IsNullOrEmpty(TextSearch.Text) Then
            SearchValue(TextSearch.Text, ToggleCaseSensitive.IsChecked.Value, ToggleCompleteWord.IsChecked.Value)
        End If
    End Sub

    'Check if it is possible to use the search.
    Private Sub SearchCommand_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = (Not String.IsNullOrEmpty(TextSearch.Text))
    End Sub


    ''' <summary>
    ''' Changing a search option restarts the search from the top.
    ''' </summary>
    Private Sub ToggleSearch_Click(sender As Object, e As RoutedEventArgs)
        _lastFoundCell = Nothing
    End Sub


    Private Sub SearchtextCommand_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        'If the search box is available, it should be set in focus:
        TextSearch.Focus()
    End Sub

    Private Sub SaveAsCommand_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim dc = TryCast(DataContext, MetaDataParentChildData)
        If dc IsNot Nothing Then
            Using dlgSave As New System.Windows.Forms.SaveFileDialog
                dlgSave.Filter = "Excel-Arbeitsmappe (*.xlsx)|*.xlsx|Excel-Arbeitsmappe mit Makros (*.xlsm)|*.xlsm|Excel 97-2003 (*.xls)|*.xls|CSV (*.csv)|*.csv|Text Datei (*.txt)|*.txt"
                dlgSave.OverwritePrompt = True
                If (dlgSave.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                    Dim fn = dlgSave.FileName

                    ' ToTable copies the rows of the view as they are filtered and sorted, so
                    ' hidden rows are not exported.
                    Dim dt = dc.Data.ToTable()

                    'https://www.spreadsheetgear.com/help/examples/net/CreateDataTable.aspx

                    ' First create an empty workbook.
                    Dim wb As SpreadsheetGear.IWorkbook = SpreadsheetGear.Factory.GetWorkbook()
                    Dim sheet As SpreadsheetGear.IWorksheet = wb.Worksheets(0)

                    ' With an empty title the sheet keeps its default name.
                    If Not String.IsNullOrEmpty(dc.Title) Then
                        Dim tt = dc.Title
                        ' The title is cut to 30 characters, and then each listed character
                        ' becomes a space, e.g. "A/B:C" becomes "A B C".
                        If tt.Length > 30 Then
                            tt = tt.Substring(0, 30)
                        End If
                        Dim invalid = New List(Of String) From {
                         "\", "/", ":", "*", "?", "<", ">", Chr(34), "|", "[", "]"
                    }
                        For Each k In invalid
                            tt = Replace(tt, k, " ")
                        Next
                        sheet.Name = tt
                    End If

                    ' Copy the data from the DataTable to a cell on the worksheet.
                    sheet.Cells("A1").CopyFromDataTable(dt, SpreadsheetGear.Data.SetDataFlags.None)

                    ' Autofit
                    Dim usedRange = sheet.UsedRange
                    usedRange.Columns.AutoFit()


                    ' OpenXMLWorkbook is the default, so an unlisted extension is saved in the
                    ' xlsx format.
                    Dim FF = SpreadsheetGear.FileFormat.OpenXMLWorkbook
                    ' The extension is lowercased, so ".XLSX" matches too.
                    Select Case System.IO.Path.GetExtension(fn).ToLower()
                        Case ".xls"
                            FF = SpreadsheetGear.FileFormat.Excel8
                        Case ".xlsx"
                            FF = SpreadsheetGear.FileFormat.OpenXMLWorkbook
                        Case ".xlsm"
                            FF = SpreadsheetGear.FileFormat.OpenXMLWorkbookMacroEnabled
                        Case ".txt"
                            FF = SpreadsheetGear.FileFormat.Text
                        Case ".csv"
                            FF = SpreadsheetGear.FileFormat.CSV
                        Case Else
                    End Select

                    ' Save errors are shown as a message, and the workbook is closed whether or
                    ' not the save worked.
                    Try
                        wb.SaveAs(fn, FF)
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Exclamation, My.Resources.Language.ShowDatatableInGrid_Datatable_Title)
                    Finally
                        wb.Close()
                    End Try

                End If
            End Using
        End If
    End Sub


    Private Sub HideParentChildCheckBox_Click(sender As Object, e As RoutedEventArgs)
        Dim cbx = DirectCast(sender, Controls.CheckBox)
        If cbx IsNot Nothing Then
            Dim myData As MetaDataParentChildData = TryCast(DataContext, MetaDataParentChildData)
            ' Both filters keep only rows with Visible=True; the checked state also drops rows
            ' whose Origin is ParentChild.
            If cbx.IsChecked.GetValueOrDefault() Then
                myData.Data.RowFilter = "Visible=True AND Origin<>'ParentChild'"
            Else
                myData.Data.RowFilter = "Visible=True"
            End If
        End If
    End Sub

    ''' <summary>
    ''' When the new data asks for ParentChild rows to be hidden, the box is checked and Click is
    ''' raised by hand, since setting IsChecked in code does not raise Click and the filter handler
    ''' would not run.
    ''' </summary>
    Private Sub WindowsMetaDataParentChild_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        Dim dc = TryCast(DataContext, MetaDataParentChildData)
        If dc IsNot Nothing AndAlso dc.HideParentChild Then
            HideParentChildCheckBox.IsChecked = True
            HideParentChildCheckBox.RaiseEvent(New RoutedEventArgs(System.Windows.Controls.Primitives.ButtonBase.ClickEvent))
        End If
    End Sub
End Class
