' Edits a CSV file of alias sets in a SpreadsheetGear grid inside a Windows Forms dialog. The
' constructor resolves the file path, loads the file or starts an empty sheet, and inserts a
' leading column that holds row labels and is not part of the file. Load binds the sheet to the
' grid control, fills the labels and stores an MD5 hash of the sheet as CSV. Closing hashes the
' sheet again: when not confirmed, it compares the two hashes to decide whether to ask before
' discarding; on OK it removes the label column and saves, asking for a path if none is known. The
' grid event handlers keep column 0 out of editing and selection, and refill labels whenever more
' rows become visible.
Imports System.ComponentModel
Imports System.IO
Imports SpreadsheetGear
Imports SpreadsheetGear.Windows.Forms
Imports System.Text
Imports System.Security.Cryptography

Public Class AliasSetsEditor

    ''' <summary>
    ''' Written to ProtectContents in FillAttributes, so the sheet is unprotected while labels are
    ''' written.
    ''' </summary>
    Private Const CProtected As Boolean = False
    Private _csvFile As String = ""
    Private ReadOnly _workBook As IWorkbook
    Private ReadOnly _workSheet As IWorksheet
    Private ReadOnly _attributePane As IPane
    Private ReadOnly _jobPath As String
    ''' <summary>
    ''' Hash of the sheet as CSV taken at Load, used as the baseline for change detection in
    ''' Closing.
    ''' </summary>
    Private _currentFileHash As String


    Public Sub New(ByVal csvFile As String, ByVal jobPath As String)

        InitializeComponent()
        ' Must be set before PathCompletion runs, because that method resolves relative paths
        ' against _jobPath.
        _jobPath = jobPath
        If Not String.IsNullOrEmpty(csvFile) Then
            _csvFile = PathCompletion(csvFile)
            Me.Text = String.Format(My.Resources.Language.AliasSets_Editor_Title, _csvFile)
        Else
            Me.Text = String.Format(My.Resources.Language.AliasSets_Editor_Title, "*")
        End If

        ' An empty _csvFile fails this test, so a new workbook is created when no file name was
        ' given.
        If IO.File.Exists(_csvFile) Then
            _workBook = Factory.GetWorkbook(_csvFile)
            _workSheet = _workBook.ActiveWorksheet
        Else
            _workBook = Factory.GetWorkbook()
            _workSheet = _workBook.ActiveWorksheet
            _workSheet.Cells(0, 0).Value = "Neues Set"
        End If
        ' Shifts every loaded column right by one, so a value read into A2 now sits in B2; column
        ' 0 becomes the label column and is deleted again before saving.
        _workSheet.Cells("A:A").Insert()

        _workSheet.Cells(0, 0).EntireColumn.Font.Bold = True
        _workSheet.Cells(0, 0).EntireColumn.Interior.Color = Color.FromArgb(System.Drawing.Color.LightGray.ToArgb)
        _workSheet.Cells(0, 0).ColumnWidth = 10
        _workSheet.Cells(0, 1, 0, 99).ColumnWidth = 20

        _workSheet.Cells(0, 0).Select()
        _workSheet.WindowInfo.FreezePanes = True

        _workSheet.Cells(0, 0).EntireRow.Font.Bold = True
        _workSheet.Cells(0, 0).EntireRow.Interior.Color = Color.FromArgb(System.Drawing.Color.LightGray.ToArgb)
        _workSheet.Cells.HorizontalAlignment = HAlign.Left
        _workSheet.Cells.VerticalAlignment = VAlign.Center
        ' Text format keeps entries as typed instead of letting the grid turn them into numbers or
        ' dates.
        _workSheet.Cells.NumberFormat = "@"
        _workSheet.Cells(0, 0).Activate()
        ' Taken while A1 is active; FillAttributes reads this pane's ScrollRow to work out which
        ' rows are on screen.
        _attributePane = _workSheet.WindowInfo.ActivePane
        _workSheet.Cells(1, 1).Activate()
    End Sub

    ''' <summary>
    ''' Returns the MD5 digest as uppercase hex, two characters per byte (32 in all), used only to
    ''' compare sheet states; a null array gives Nothing.
    ''' </summary>
    Private Function ComputeHash(ByVal objectAsBytes() As Byte) As String
        Dim md5 As MD5 = New MD5CryptoServiceProvider

        Try
            Dim result() As Byte = md5.ComputeHash(objectAsBytes)
            Dim sBuilder As New StringBuilder()
            Dim i As Integer
            For i = 0 To result.Length - 1
                sBuilder.Append(result(i).ToString("X2"))
            Next
            Return sBuilder.ToString

        Catch e As ArgumentNullException
            Console.WriteLine("Hash has not been generated.")
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Strips _jobPath and one leading backslash from _csvFile, for example C:\Job with
    ''' C:\Job\Sets\a.csv gives Sets\a.csv; if the file is not under the job path, the full path is
    ''' returned.
    ''' </summary>
    Public Function GetRelativePath() As String
        Dim relativePath As String
        If (Not String.IsNullOrEmpty(_jobPath) AndAlso _csvFile.StartsWith(_jobPath)) Then
            relativePath = _csvFile.Substring(_jobPath.Length)
            If (relativePath.StartsWith("\")) Then
                relativePath = relativePath.Substring(1)
            End If
        Else
            relativePath = _csvFile
        End If
        Return relativePath
    End Function

    Private Sub AliasSetsEditor_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' The control must show _workBook before its window settings and the label fill below can
        ' act on it.
        activeWorkbook.ActiveWorkbook = _workBook

        Button1.Text = My.Resources.Language.AliasSets_Editor_Ok
        Button1.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.AcceptButton = Button1

        Button2.Text = My.Resources.Language.AliasSets_Editor_Cancel
        Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton = Button2


        activeWorkbook.ActiveWorkbookSet.GetLock()
        activeWorkbook.ActiveWorkbookWindowInfo.DisplayWorkbookTabs = False
        activeWorkbook.ActiveWorkbookSet.ReleaseLock()

        activeWorkbook.AllowChartExplorer = False
        activeWorkbook.AllowEditCommands = True
        activeWorkbook.AllowRangeExplorer = False
        activeWorkbook.AllowShapeExplorer = False
        activeWorkbook.AllowWorkbookDesigner = False
        activeWorkbook.AllowWorkbookExplorer = False
        activeWorkbook.ContextMenuStrip = cmsAliasSet

        tsmiClearContens.Text = My.Resources.Language.AliasSets_Editor_ClearContens
        tsmiCopy.Text = My.Resources.Language.AliasSets_Editor_Copy
        tsmiCut.Text = My.Resources.Language.AliasSets_Editor_Cut
        tsmiPaste.Text = My.Resources.Language.AliasSets_Editor_Paste

        ' Runs before the hash, so labels written on opening are already part of the baseline.
        FillAttributes()

        activeWorkbook.ActiveWorkbookSet.GetLock()
        Dim stream As Byte() = _workSheet.SaveToMemory(FileFormat.CSV)
        _currentFileHash = ComputeHash(stream)
        activeWorkbook.ActiveWorkbookSet.ReleaseLock()
    End Sub

    Private Sub AliasSetsEditor_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        ' Commits a cell still being edited, so the hash below includes that value.
        activeWorkbook.EndEdit()

        activeWorkbook.ActiveWorkbookSet.GetLock()
        Dim stream As Byte() = _workSheet.SaveToMemory(FileFormat.CSV)
        Dim hash As String = ComputeHash(stream)
        activeWorkbook.ActiveWorkbookSet.ReleaseLock()

        ' Without OK, the user is asked only when the content changed; choosing Cancel in the
        ' prompt keeps the form open.
        If DialogResult <> System.Windows.Forms.DialogResult.OK Then
            If hash <> _currentFileHash Then
                If MessageBox.Show(My.Resources.Language.AliasSets_Editor_ChangesWillBeDiscarded, "", MessageBoxButtons.OKCancel) <> System.Windows.Forms.DialogResult.OK Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        Else
            activeWorkbook.ActiveWorkbookSet.GetLock()

            ' The control gets a new empty workbook, so it no longer shows _workBook while column
            ' A is deleted and the file is saved.
            activeWorkbook.ActiveWorkbook = Factory.GetWorkbook()
            Dim fileDialog As SaveFileDialog
            ' Removes the label column so the saved CSV has the same columns as the file that was
            ' loaded.
            _workSheet.Cells("A:A").Delete()

            If String.IsNullOrEmpty(_csvFile) Then
                ' Resolves a dummy file name to find the job folder: with _jobPath C:\Job this
                ' gives C:\Job; with no job path the name stays relative and the directory is
                ' empty.
                Dim initialDirectory As String = Path.GetDirectoryName(PathCompletion("test.txt"))
                fileDialog = New SaveFileDialog
                fileDialog.Filter = My.Resources.Language.AliasSets_Editor_FileDialogFilter
                fileDialog.Title = My.Resources.Language.AliasSets_Editor_FileDialogTitle
                fileDialog.InitialDirectory = initialDirectory
                fileDialog.FileName = "AliasSets.csv"
                ' If the user cancels the save dialog, nothing is written and the form still
                ' closes, since e.Cancel is not set.
                If fileDialog.ShowDialog() <> System.Windows.Forms.DialogResult.OK OrElse String.IsNullOrEmpty(fileDialog.FileName) Then Exit Sub
                _csvFile = fileDialog.FileName
                _workBook.SaveAs(fileDialog.FileName, FileFormat.CSV)
                fileDialog = Nothing
            Else
                ' SaveAs needs the target folder to exist, so a missing folder is created first.
                If Not Directory.Exists(Path.GetDirectoryName(_csvFile)) Then
                    Directory.CreateDirectory(Path.GetDirectoryName(_csvFile))
                End If
                _workBook.SaveAs(_csvFile, FileFormat.CSV)
            End If
            activeWorkbook.ActiveWorkbookSet.ReleaseLock()
        End If
    End Sub

    Private Sub activeWorkbook_CellBeginEdit(ByVal sender As Object, ByVal e As CellBeginEditEventArgs) Handles activeWorkbook.CellBeginEdit
        ' Column 0 holds generated labels, so no cell in it may be edited.
        If activeWorkbook.ActiveCell.Column = 0 Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' Scrolling brings new rows into view, which may still need labels.
    ''' </summary>
    Private Sub activeWorkbook_ScrollPositionChanged(ByVal sender As Object, ByVal e As ScrollPositionChangedEventArgs) Handles activeWorkbook.ScrollPositionChanged
        FillAttributes()
    End Sub

    Private Sub activeWorkbook_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles activeWorkbook.SizeChanged
        FillAttributes()
    End Sub

    Private Sub activeWorkbook_RangeSelectionChanging(ByVal sender As Object, ByVal e As RangeSelectionChangingEventArgs) Handles activeWorkbook.RangeSelectionChanging
        ' Refuses any selection whose EndUp cell lies in the label column.
        If e.RangeSelection.Cells.EndUp.Column = 0 Then e.Cancel = True
    End Sub

    Private Sub activeWorkbook_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles activeWorkbook.Validating
        If activeWorkbook.ActiveCell.Column = 0 Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' Marks every error as handled, so the control shows no error message.
    ''' </summary>
    Private Sub activeWorkbook_ShowError(ByVal sender As Object, ByVal e As ShowErrorEventArgs) Handles activeWorkbook.ShowError
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Finds the last visible row from the control's bottom-left corner plus the pane's scroll
    ''' offset, then walks upward writing Attribute labels into empty column-0 cells and stops at
    ''' the first filled one. Example: last visible row 12 with rows 1 to 5 labelled writes
    ''' Attribute12 down to Attribute06. Row 0, the header, is never written. The format pads to two
    ''' digits, so row 5 gives Attribute05 and row 123 gives Attribute123.
    ''' </summary>
    Private Sub FillAttributes()
        Dim lastRow As Integer
        Dim rowPosition As Double
        Dim columnPosition As Double

        ' Guards against a call before the constructor has assigned the workbook.
        If _workBook Is Nothing Then Exit Sub
        activeWorkbook.ActiveWorkbookSet.GetLock()

        activeWorkbook.LocationToRange(Me.activeWorkbook.Location.X, Me.activeWorkbook.Location.Y + Me.activeWorkbook.Height, rowPosition, columnPosition)
        ' Fix drops the fractional part of the row position before the scroll offset is added.
        lastRow = CInt(Fix(rowPosition) + (_attributePane.ScrollRow - 1))

        Dim beforProtect As Boolean

        _workSheet.ProtectContents = CProtected
        For row As Integer = lastRow To 1 Step -1
            If Not (String.IsNullOrEmpty(_workSheet.Cells(row, 0).Text)) Then
                Exit For
            End If
            _workSheet.Cells(row, 0).Value = String.Format("Attribute{0}", row.ToString("00"))
        Next
        _workSheet.ProtectContents = beforProtect
        activeWorkbook.ActiveWorkbookSet.ReleaseLock()
    End Sub

    ''' <summary>
    ''' A path whose root is at most one character long, that is relative or starting with a single
    ''' backslash, is joined to _jobPath after leading backslashes are trimmed; for example C:\Job
    ''' with \Sets\a.csv gives C:\Job\Sets\a.csv. Without a job path the input is returned
    ''' unchanged.
    ''' </summary>
    Private Function PathCompletion(ByVal filePath As String) As String
        Dim fullPath As String = filePath

        If Path.GetPathRoot(filePath).Length <= 1 Then
            If Not String.IsNullOrEmpty(_jobPath) Then
                fullPath = Path.GetFullPath(Path.Combine(_jobPath, filePath.TrimStart("\"c)))
            End If
        ElseIf Not String.IsNullOrEmpty(_jobPath) AndAlso Not File.Exists(filePath) AndAlso Not Directory.Exists(filePath) Then
            ' With a job path given, a rooted path that does not exist falls back to the same file
            ' name in the folder Path.GetDirectoryName(_jobPath) returns, and only if that file exists.
            Dim expectedFullPath As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(_jobPath), Path.GetFileName(filePath)))
            If File.Exists(expectedFullPath) Then
                fullPath = expectedFullPath
            End If
        End If
        Return fullPath
    End Function

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click
        ' A Cancel result sends Closing down the discard branch, where changes are confirmed
        ' before closing.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' One handler serves every context-menu item and picks the action by comparing sender with
    ''' each item through Select Case True. Each grid command acts on the current selection while
    ''' the control's lock is held, and paste special pastes values only, with no arithmetic
    ''' operation.
    ''' </summary>
    Private Sub tsmi_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmiCut.Click, tsmiCopy.Click, tsmiPaste.Click, tsmiPaste.Click, tsmiPasteSpecial.Click, tsmiInsertCells.Click, tsmiDeleteCells.Click, tsmiClearContens.Click, tsmiGoTo.Click, tsmiFindAndReplace.Click
        activeWorkbook.GetLock()
        Select Case True
            Case sender Is tsmiCut
                activeWorkbook.ActiveCommandManager.Execute(activeWorkbook.ActiveCommandManager.CreateCommandCut(activeWorkbook.RangeSelection))
            Case sender Is tsmiCopy
                activeWorkbook.ActiveCommandManager.Execute(activeWorkbook.ActiveCommandManager.CreateCommandCopy(activeWorkbook.RangeSelection))
            Case sender Is tsmiPaste
                activeWorkbook.ActiveCommandManager.Execute(activeWorkbook.ActiveCommandManager.CreateCommandPaste(activeWorkbook.RangeSelection))
            Case sender Is tsmiPasteSpecial
                activeWorkbook.ActiveCommandManager.Execute(activeWorkbook.ActiveCommandManager.CreateCommandPasteSpecial(activeWorkbook.RangeSelection, PasteType.Values, PasteOperation.None, False, True))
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

End Class
