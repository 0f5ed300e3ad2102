''' <summary>
''' A dialog form that shows a SpreadsheetGear workbook in its view, with OK/Cancel buttons below
''' it. Callers set WorkBook and the display options before the form loads, and Load applies them to
''' the view under its lock. The context menu runs cut, copy, paste and cell commands on the current
''' selection. On a protected sheet, a selection that would land on a locked cell is cancelled and
''' moved to the next or previous unlocked cell instead. KeyDown records the direction and whether
''' Tab or Enter was used, and only Tab or Enter lets that scan hand focus to the buttons and later
''' resume at the sheet's edge.
''' </summary>
Public Class SpreadsheetGearWorkbook
    Property WorkBook As SpreadsheetGear.IWorkbook
    Property Titel As String = "Excel"
    Property ShowScrollBars As Boolean = True
    Property ShowWorkBookTabs As Boolean = True
    Property ShowHeader As Boolean = True
    Property AutoScaleForm As Boolean = False
    ''' <summary>
    ''' Read only in Load, so it must be set before the form is shown.
    ''' </summary>
    Public DialogButton As ShowExcel.DialogButtons = ShowExcel.DialogButtons.OkCancel

    ''' <summary>
    ''' Set when a scan moves focus to a button; GotFocus consumes it to restart the scan at the
    ''' sheet edge.
    ''' </summary>
    Dim _tabbedToButtons As Boolean = False
    ''' <summary>
    ''' Direction of the last key: true for Shift+Tab, Shift+Enter, Left or Up. It is cleared once
    ''' used by a redirect or by GotFocus, so the default is forward.
    ''' </summary>
    Dim _prev As Boolean = False
    ''' <summary>
    ''' True only after Tab or Enter; only then may a scan leave the grid for the buttons. It is
    ''' reset after each redirect.
    ''' </summary>
    Dim _tab As Boolean = False

    Private Sub ExcelWorkbook_Load(sender As Object, e As EventArgs) Handles Me.Load

        Me.Text = Me.Titel

        Select Case DialogButton
            Case ShowExcel.DialogButtons.None
                Button1.Enabled = False
                Button1.Visible = False
                Button2.Enabled = False
                Button2.Visible = False

                ' Collapses the button row of the layout so hidden buttons take no space.
                Me.TableLayoutPanelDialog.RowStyles(1).Height = 0
            Case ShowExcel.DialogButtons.OkOnly
                ' With OkOnly, Button2 becomes the lone OK button and no CancelButton is assigned.
                Button1.Enabled = False
                Button1.Visible = False

                Button2.Text = "OK"
                Button2.DialogResult = DialogResult.OK
                Me.AcceptButton = Button2
            Case ShowExcel.DialogButtons.OkCancel
                Button1.Text = "OK"
                Button1.DialogResult = DialogResult.OK
                Me.AcceptButton = Button1

                Button2.Text = "Abbrechen"
                Button2.DialogResult = DialogResult.Cancel
                Me.CancelButton = Button2
        End Select

        activeWorkbook.AllowChartExplorer = False
        activeWorkbook.AllowEditCommands = True
        activeWorkbook.AllowRangeExplorer = False
        activeWorkbook.AllowShapeExplorer = False
        activeWorkbook.AllowWorkbookDesigner = False
        activeWorkbook.AllowWorkbookExplorer = False

        activeWorkbook.ContextMenuStrip = cmsExcel
        ' ActiveWorkbookWindowInfo describes the workbook just assigned, so the display settings
        ' below must follow this assignment.
        activeWorkbook.ActiveWorkbook = WorkBook

        ' Window info is changed while holding the view's lock, paired with ReleaseLock in the
        ' same method.
        activeWorkbook.GetLock()

        activeWorkbook.ActiveWorkbookWindowInfo.DisplayHorizontalScrollBar = ShowScrollBars
        activeWorkbook.ActiveWorkbookWindowInfo.DisplayVerticalScrollBar = ShowScrollBars
        activeWorkbook.ActiveWorkbookWindowInfo.DisplayWorkbookTabs = ShowWorkBookTabs
        activeWorkbook.ActiveWorksheetWindowInfo.DisplayHeadings = ShowHeader

        activeWorkbook.ReleaseLock()

        If AutoScaleForm Then
            Using g As Graphics = Me.CreateGraphics()
                ' At 144 DPI the factor is 144 / 96 = 1.5, so the form and its controls grow by
                ' half; at 96 DPI the factor is 1 and nothing changes.
                Me.Scale(New SizeF(g.DpiX / 96.0!, g.DpiY / 96.0!))
            End Using
        End If

    End Sub

    Private Sub tsmi_Click(sender As Object, e As EventArgs) _
            Handles tsmiCut.Click, tsmiCopy.Click, tsmiPaste.Click, tsmiPasteSpecial.Click, tsmiInsertCells.Click,
            tsmiDeleteCells.Click, tsmiClearContens.Click, tsmiGoTo.Click, tsmiFindAndReplace.Click

        activeWorkbook.GetLock()

        ' Select Case True runs the first branch whose menu item is the sender; each command acts
        ' on the view's current RangeSelection.
        Select Case True
            Case sender Is tsmiCut
                activeWorkbook.ActiveCommandManager.Execute(activeWorkbook.ActiveCommandManager.CreateCommandCut(activeWorkbook.RangeSelection))
            Case sender Is tsmiCopy
                activeWorkbook.ActiveCommandManager.Execute(activeWorkbook.ActiveCommandManager.CreateCommandCopy(activeWorkbook.RangeSelection))
            Case sender Is tsmiPaste
                activeWorkbook.ActiveCommandManager.Execute(activeWorkbook.ActiveCommandManager.CreateCommandPaste(activeWorkbook.RangeSelection))
            Case sender Is tsmiPasteSpecial
                activeWorkbook.ActiveCommandManager.Execute(activeWorkbook.ActiveCommandManager.CreateCommandPasteSpecial(activeWorkbook.RangeSelection, 8, 0, False, True))
            Case sender Is tsmiInsertCells
                activeWorkbook.ActiveCommandManager.Execute(activeWorkbook.ActiveCommandManager.CreateCommandInsert(activeWorkbook.RangeSelection))
            Case sender Is tsmiDeleteCells
                activeWorkbook.ActiveCommandManager.Execute(activeWorkbook.ActiveCommandManager.CreateCommandDelete(activeWorkbook.RangeSelection))
            Case sender Is tsmiClearContens
                activeWorkbook.ActiveCommandManager.Execute(activeWorkbook.ActiveCommandManager.CreateCommandClearContents(activeWorkbook.RangeSelection))
            Case sender Is tsmiGoTo
            Case sender Is tsmiFindAndReplace
        End Select

        activeWorkbook.ReleaseLock()

    End Sub

    Private Sub activeWorkbook_ShowError(sender As Object, e As SpreadsheetGear.Windows.Forms.ShowErrorEventArgs) Handles activeWorkbook.ShowError
        ' Need to handle the show erro message here because it contains OK Cancel dialog buttons.
        e.Caption = Me.Titel
        ' The form is the owner and only OK is offered, and setting Handled stops the view from
        ' showing its own dialog as well.
        MessageBox.Show(Me, e.Message, e.Caption, MessageBoxButtons.OK, MessageBoxIcon.Error)
        e.Handled = True
    End Sub

    Private Sub activeWorkbook_ActiveTabChanged(sender As Object, e As SpreadsheetGear.Windows.Forms.ActiveTabChangedEventArgs) Handles activeWorkbook.ActiveTabChanged
        ' Disable these commands if the content cannot be changed on the active sheet because 
        ' they have any chance of throwing exceptions.
        Me.tsmiClearContens.Enabled = Not Me.WorkBook.ActiveWorksheet.ProtectContents
        ' Insert and delete follow the same protection state as clear contents.
        Me.tsmiInsertCells.Enabled = Me.tsmiClearContens.Enabled
        Me.tsmiDeleteCells.Enabled = Me.tsmiClearContens.Enabled
    End Sub 'activeWorkbook_ActiveTabChanged

    Private Sub SpreadsheetGearWorkbook_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        activeWorkbook.EndEdit()
    End Sub

    Private Sub activeWorkbook_RangeSelectionChanging(sender As Object, e As SpreadsheetGear.Windows.Forms.RangeSelectionChangingEventArgs) Handles activeWorkbook.RangeSelectionChanging
        ' Unprotected sheets accept any selection.
        If Not activeWorkbook.ActiveWorksheet.ProtectContents Then Exit Sub

        ' If the range as a whole does not report Locked, each cell is checked, so a selection
        ' containing any locked cell counts as locked.
        Dim locked = e.RangeSelection.Locked
        If locked = False Then
            For Each c As SpreadsheetGear.IRange In e.RangeSelection.Cells
                If c.Locked Then
                    locked = True
                    Exit For
                End If
            Next
        End If

        If locked Then
            'Cancel the range selection changed if the new selection is locked.
            e.Cancel = True
            'Find the next range that is not locked and move to it!

            If _prev Then
                _prev = False
                ' The scan starts from the top-left cell of the requested selection; clearing
                ' _prev makes the next redirect forward unless another key sets it.
                JumpPreviousUnlocked(e.RangeSelection.Columns.Cells(0, 0).Column, e.RangeSelection.Columns.Cells(0, 0).Row)
            Else
                JumpNextUnlocked(e.RangeSelection.Columns.Cells(0, 0).Column, e.RangeSelection.Columns.Cells(0, 0).Row)
            End If
            ' Without this reset, a later mouse click onto a locked cell could still jump to the
            ' buttons.
            _tab = False
        End If
    End Sub

    ''' <summary>
    ''' Scans forward row by row from the cell after the start, treating the used range counts as
    ''' the last column and row index to visit. For example, with vc = 3, column 3 of row 2 steps to
    ''' column 4, which is past 3, so the scan moves to column 0 of row 3.
    ''' </summary>
    Private Sub JumpNextUnlocked(cellStart As Integer, rowStart As Integer)

        Dim cc As Integer = cellStart
        Dim rc As Integer = rowStart

        Dim vc = activeWorkbook.ActiveWorksheet.UsedRange.ColumnCount
        Dim vr = activeWorkbook.ActiveWorksheet.UsedRange.RowCount

        Dim wrapped As Boolean = False
        Do
            cc += 1
            If (cc > vc) Then
                cc = 0
                rc += 1
            End If

            ' Past the last row: after Tab or Enter, focus goes to the first visible button and
            ' the scan stops. Otherwise it wraps to the top-left once; a second wrap ends without
            ' selecting anything.
            If (rc > vr) Then
                If (Button1.Visible AndAlso _tab) Then
                    _tabbedToButtons = True
                    Button1.Select()
                    Exit Sub
                ElseIf (Button2.Visible AndAlso _tab) Then
                    _tabbedToButtons = True
                    Button2.Select()
                    Exit Sub
                End If

                rc = 0
                cc = 0
                If wrapped Then Exit Sub
                wrapped = True
            End If

            ' Returning to the start cell means no other unlocked cell exists, so the selection is
            ' left as it is.
            If cc = cellStart AndAlso rc = rowStart Then
                Exit Sub
            End If


        Loop Until Not activeWorkbook.ActiveWorksheet.Cells(rc, cc).Locked

        ' Only reached when the loop stopped on an unlocked cell.
        activeWorkbook.ActiveWorksheet.Cells(rc, cc).Select()

    End Sub

    ''' <summary>
    ''' Mirrors JumpNextUnlocked in reverse: stepping left of column 0 moves to column vc of the
    ''' previous row. Above row 0, Button2 is tried before Button1, since it comes last in tab
    ''' order.
    ''' </summary>
    Private Sub JumpPreviousUnlocked(cellStart As Integer, rowStart As Integer)

        Dim cc As Integer = cellStart
        Dim rc As Integer = rowStart

        Dim vc = activeWorkbook.ActiveWorksheet.UsedRange.ColumnCount
        Dim vr = activeWorkbook.ActiveWorksheet.UsedRange.RowCount
        Dim wrapped As Boolean = False
        Do
            cc -= 1
            If (cc < 0) Then
                cc = vc
                rc -= 1
            End If


            If (rc < 0) Then
                If (Button2.Visible AndAlso _tab) Then
                    _tabbedToButtons = True
                    Button2.Select()
                    Exit Sub
                ElseIf (Button1.Visible AndAlso _tab) Then
                    _tabbedToButtons = True
                    Button1.Select()
                    Exit Sub
                End If

                ' Wraps to the bottom-right corner; as going forward, only one wrap is allowed.
                rc = vr
                cc = vc
                If wrapped Then Exit Sub
                wrapped = True
            End If

            If cc = cellStart AndAlso rc = rowStart Then
                Exit Sub
            End If

        Loop Until Not activeWorkbook.ActiveWorksheet.Cells(rc, cc).Locked

        activeWorkbook.ActiveWorksheet.Cells(rc, cc).Select()

    End Sub

    Private Sub activeWorkbook_GotFocus(sender As Object, e As EventArgs) Handles activeWorkbook.GotFocus

        ' Focus came back from a button, so the scan restarts at the sheet's edge. Going forward
        ' with start (-1, 0), the first cell tried is (0, 0) itself.
        If _tabbedToButtons Then
            _tabbedToButtons = False
            ' Cells are read and selected outside a view event here, so the scan runs under the
            ' view's lock.
            activeWorkbook.GetLock()
            If _prev Then
                _prev = False
                JumpPreviousUnlocked(0, 0)
            Else
                JumpNextUnlocked(-1, 0)
            End If
            activeWorkbook.ReleaseLock()
        End If
    End Sub


    ''' <summary>
    ''' Wired to the buttons, the view, the panel and the form, so the key that causes a selection
    ''' or focus change is recorded first. Tab and Enter set _tab, with Shift reversing direction.
    ''' Arrow keys set direction only, so an arrow move onto locked cells wraps within the sheet
    ''' instead of reaching the buttons.
    ''' </summary>
    Private Sub SpreadsheetGearWorkbook_KeyDown(sender As Object, e As KeyEventArgs) _
            Handles Button1.KeyDown, Button2.KeyDown, activeWorkbook.KeyDown,
                    TableLayoutPanelButtons.KeyDown, Me.KeyDown

        If e.KeyCode = Keys.Tab Then
            _prev = e.Shift
            _tab = True
        ElseIf e.KeyCode = Keys.Enter Then
            _prev = e.Shift
            _tab = True
        ElseIf e.KeyCode = Keys.Left OrElse e.KeyCode = Keys.Up Then
            _prev = True
            _tab = False
        ElseIf e.KeyCode = Keys.Right OrElse e.KeyCode = Keys.Down Then
            _prev = False
            _tab = False
        Else
            _tab = False
            _prev = False
        End If

    End Sub

End Class
