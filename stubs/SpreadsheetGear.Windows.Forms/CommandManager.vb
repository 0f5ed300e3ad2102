' Stand-in for SpreadsheetGear.Windows.Forms' command manager: the edit commands of the workbook
' view's context menu, each working on the cells of a range and the clipboard (tab-separated text).
Imports NPOI.SS.UserModel

Namespace SpreadsheetGear.Windows.Forms

    Public Class Command
        Friend ReadOnly Work As Action
        Friend Sub New(work As Action)
            Me.Work = work
        End Sub
    End Class

    Public Class CommandManager

        Private ReadOnly _view As WorkbookView

        Friend Sub New(view As WorkbookView)
            _view = view
        End Sub

        ''' <summary>Runs the command; a failure is reported through the view's ShowError.</summary>
        Public Sub Execute(command As Command)
            Try
                command.Work()
            Catch ex As Exception
                _view.ReportError(ex.Message)
            End Try
            _view.Refresh()
        End Sub

        Public Function CreateCommandCopy(range As IRange) As Command
            Return New Command(Sub() Clipboard.SetText(String.Join(vbCrLf, Enumerable.Range(0, range.RowCount).Select(Function(r) String.Join(vbTab, Enumerable.Range(0, range.ColumnCount).Select(Function(c) Convert.ToString(range(r, c).Value, range.Worksheet.Workbook.Culture)))))))
        End Function

        Public Function CreateCommandCut(range As IRange) As Command
            Return New Command(Sub()
                                   CreateCommandCopy(range).Work()
                                   CreateCommandClearContents(range).Work()
                               End Sub)
        End Function

        Public Function CreateCommandPaste(range As IRange) As Command
            Return CreateCommandPasteSpecial(range, 0, 0, False, False)
        End Function

        ''' <summary>Writes the clipboard's text from the range's top left cell, skipping empty entries and transposed if asked.</summary>
        Public Function CreateCommandPasteSpecial(range As IRange, paste As Integer, operation As Integer, skipBlanks As Boolean, transpose As Boolean) As Command
            ' paste and operation are ignored in this stub, so every clipboard entry is written as
            ' a formula; SpreadsheetGear's paste special applies the chosen paste type and
            ' arithmetic operation.
            Return New Command(Sub()
                                   Dim rows = Clipboard.GetText().Replace(vbCrLf, vbLf).TrimEnd(ChrW(10)).Split(ChrW(10))
                                   For r = 0 To rows.Length - 1
                                       Dim values = rows(r).Split(ChrW(9))
                                       For c = 0 To values.Length - 1
                                           If skipBlanks AndAlso values(c) = "" Then Continue For
                                           If transpose Then range(c, r).Formula = values(c) Else range(r, c).Formula = values(c)
                                       Next
                                   Next
                               End Sub)
        End Function

        ''' <summary>Moves the rows from the range's first row down by the range's height.</summary>
        Public Function CreateCommandInsert(range As IRange) As Command
            Return New Command(Sub()
                                   Dim sheet = range.Worksheet.Sheet
                                   If range.Row1 <= sheet.LastRowNum Then sheet.ShiftRows(range.Row1, sheet.LastRowNum, range.RowCount)
                               End Sub)
        End Function

        ''' <summary>Removes the range's rows; the rows below move up.</summary>
        Public Function CreateCommandDelete(range As IRange) As Command
            Return New Command(Sub()
                                   Dim sheet = range.Worksheet.Sheet
                                   For r = range.Row1 To range.Row2
                                       Dim row = sheet.GetRow(r)
                                       If row IsNot Nothing Then sheet.RemoveRow(row)
                                   Next
                                   If range.Row2 < sheet.LastRowNum Then sheet.ShiftRows(range.Row2 + 1, sheet.LastRowNum, -range.RowCount)
                               End Sub)
        End Function

        Public Function CreateCommandClearContents(range As IRange) As Command
            Return New Command(Sub()
                                   For Each cell As IRange In range
                                       Dim c As ICell = cell.GetCell(cell.Row1, cell.Column1, False)
                                       If c IsNot Nothing Then c.Row.RemoveCell(c)
                                   Next
                                   range.Worksheet.Workbook.Evaluator.ClearAllCachedResultValues()
                               End Sub)
        End Function

    End Class

End Namespace
