Imports System.IO
Imports Xunit
Imports QuateTor.Actions.Common.Tests.JobRun

''' <summary>
''' Each test runs actions through JobRun and checks run.Error, run.Log or job variables; the
''' expected texts are the actions' own German messages.
''' </summary>
Public Class FileJobsTests

    <Fact>
    Public Sub CreateFolderJob()
        ' Two levels that do not exist yet, so CreateFolder must also create the missing parent
        ' folder.
        Dim dir As String = Path.Combine(TempDir(), "a", "b")
        ' The path reaches CreateFolder through %Dir%, which SetVariable sets in the step before.
        Dim run As New JobRun(Act("SetVariable", "Name", "%Dir%", "Value", dir), Act("CreateFolder", "Path", "%Dir%"))
        Assert.Null(run.Error)
        Assert.True(Directory.Exists(dir))
        Assert.Contains("Verzeichnis anlegen: " & dir, run.Log)
        ' An empty path is an error with this message, not a step that does nothing.
        Assert.Equal("Es wurde kein Verzeichnis angegeben.", New JobRun(Act("CreateFolder", "Path", "")).Error)
    End Sub

    <Fact>
    Public Sub DeleteFolderJob()
        Dim dir As String = TempDir()
        ' The folder is not empty: it holds a subfolder with a file, so DeleteFolder has to remove
        ' contents as well.
        IO.File.WriteAllText(Path.Combine(Directory.CreateDirectory(Path.Combine(dir, "sub")).FullName, "f.txt"), "x")
        Assert.Null(New JobRun(Act("DeleteFolder", "Path", dir)).Error)
        Assert.False(Directory.Exists(dir))
        ' A second delete of the now missing folder must fail.
        Assert.NotNull(New JobRun(Act("DeleteFolder", "Path", dir)).Error)
    End Sub

    <Fact>
    Public Sub FileInfoJob()
        ' With a double extension, Name and Extension split at the last dot: bericht.tar and .gz.
        Dim file As String = Path.Combine(TempDir(), "bericht.tar.gz")
        IO.File.WriteAllText(file, "12345")
        Dim run As New JobRun(Act("FileInfo", "FilePath", file, "FileExists", "%E%", "FolderPath", "%D%", "Name", "%N%", "Extension", "%X%", "Size", "%S%"))
        Assert.Null(run.Error)
        Assert.Equal(True, run.Var("%E%"))
        Assert.StartsWith(Path.GetDirectoryName(file), CStr(run.Var("%D%")))
        Assert.Equal("bericht.tar", run.Var("%N%"))
        Assert.Equal(".gz", run.Var("%X%"))
        ' Five bytes for "12345" written as UTF-8 without a byte order mark. The size must be a
        ' Long, since Equal compares the boxed values.
        Assert.Equal(5L, run.Var("%S%"))
        ' a missing file: no size, exists False
        run = New JobRun(Act("FileInfo", "FilePath", file & ".fehlt", "FileExists", "%E%", "Size", "%S%"))
        Assert.Equal(False, run.Var("%E%"))
        ' For a missing file the Size variable is left Nothing.
        Assert.Null(run.Var("%S%"))
        ' Leaving out FilePath altogether fails with this message.
        Assert.Equal("Es wurde kein Dateipfad angegeben.", New JobRun(Act("FileInfo", "FileExists", "%E%")).Error)
        ' a path variable that is empty gives an empty folder
        run = New JobRun(New Dictionary(Of String, Object) From {{"P", ""}}, Act("FileInfo", "FilePath", "%P%", "FolderPath", "%D%"))
        Assert.Null(run.Error)
        Assert.Equal("", run.Var("%D%"))
    End Sub

    <Fact>
    Public Sub GetFileAttributesJob()
        Dim dir As String = TempDir()
        ' The File parameter may name a folder.
        Dim run As New JobRun(Act("GetFileAttributes", "File", dir, "Directory", "%D%", "Readonly", "%R%", "LastWriteTime", "%T%"))
        Assert.Null(run.Error)
        ' The flags come back as the German texts Wahr and Falsch, not as Boolean values.
        Assert.Equal("Wahr", run.Var("%D%"))
        Assert.Equal("Falsch", run.Var("%R%"))
        ' LastWriteTime is compared with the DateTime's ToString in the test process's culture.
        Assert.Equal(Directory.GetLastWriteTime(dir).ToString(), run.Var("%T%"))
        Assert.NotNull(New JobRun(Act("GetFileAttributes", "File", Path.Combine(dir, "fehlt.txt"), "Directory", "%D%")).Error)
    End Sub

    ''' <summary>WriteFile writes and appends lines in the chosen encoding, ReadFile reads them back.</summary>
    <Fact>
    Public Sub WriteAndReadFileJob()
        Dim file As String = Path.Combine(TempDir(), "text.txt")
        ' Ä is not ASCII, so it shows whether the chosen encoding survives the write and read.
        Dim run As New JobRun(Act("SetVariable", "Name", "%A%", "Value", "Ä"),
                              Act("WriteFile", "FilePath", file, "Text", "erste %A%", "TextEncoding", 0, "LineBreak", True),
                              Act("WriteFile", "FilePath", file, "Text", "zweite", "TextEncoding", 0, "Append", True),
                              Act("ReadFile", "FilePath", file, "TextEncoding", 0, "Text", "%T%"))
        Assert.Null(run.Error)
        Assert.Equal("erste Ä" & Environment.NewLine & "zweite", run.Var("%T%"))
        Assert.Equal("erste Ä" & Environment.NewLine & "zweite", IO.File.ReadAllText(file, Text.Encoding.Unicode))
        ' The not-found message contains the full path that was asked for.
        Assert.Equal("Die Datei '" & file & "x' wurde nicht gefunden.", New JobRun(Act("ReadFile", "FilePath", file & "x", "Text", "%T%")).Error)
    End Sub

    ''' <summary>Files are packed with a password and unpacked again; GZip holds one file; 7z cannot be made here.</summary>
    <Fact>
    Public Sub ZipAndUnzipJob()
        Dim dir As String = TempDir()
        Dim a As String = Path.Combine(dir, "a.txt"), b As String = Path.Combine(dir, "b.txt")
        IO.File.WriteAllText(a, "Inhalt A")
        IO.File.WriteAllText(b, "Inhalt B")
        ' ZipFile has no extension; for Format 1, .zip is added, as the UnzipFile path shows.
        Dim job = Load(Act("ZipFiles", "FilePaths", a & "," & b, "ZipFile", Path.Combine(dir, "archiv"), "Format", 1, "Level", 3),
                       Act("UnzipFile", "ZipFile", Path.Combine(dir, "archiv.zip"), "Path", Path.Combine(dir, "aus")))
        ' the passwords go through the job file as the editor saves them
        CType(job.ActionItems(0).ActionInstance, ZipFiles).Password = "geheim"
        CType(job.ActionItems(1).ActionInstance, UnzipFile).Password = "geheim"
        Dim jobFile As String = Path.Combine(dir, "job.dpsjob")
        QuateTor.JobFile.Save(job, jobFile)
        Dim run As New JobRun(QuateTor.JobFile.Load(jobFile, False))
        Assert.Null(run.Error)
        Assert.Equal("Inhalt B", IO.File.ReadAllText(Path.Combine(dir, "aus", "b.txt")))
        ' Unpacking the same archive without a password fails with this message.
        Assert.Equal("Fehler beim Entpacken des Archivs.", New JobRun(Act("UnzipFile", "ZipFile", Path.Combine(dir, "archiv.zip"), "Path", Path.Combine(dir, "aus2"))).Error)

        ' Format 2 packs the single file as GZip. Unpacking restores a.txt, the archive name
        ' without .gz, in the gz folder.
        run = New JobRun(Act("ZipFiles", "FilePaths", a, "ZipFile", Path.Combine(dir, "a.txt.gz"), "Format", 2),
                         Act("UnzipFile", "ZipFile", Path.Combine(dir, "a.txt.gz"), "Path", Path.Combine(dir, "gz")))
        Assert.Null(run.Error)
        Assert.Equal("Inhalt A", IO.File.ReadAllText(Path.Combine(dir, "gz", "a.txt")))
        ' Format 0 is rejected with this message, and the next line shows that leaving out ZipFile
        ' is rejected too.
        Assert.Equal("Archive format SevenZip is not supported.", New JobRun(Act("ZipFiles", "FilePaths", a, "ZipFile", Path.Combine(dir, "x"), "Format", 0)).Error)
        Assert.Equal("Es wurde keine Archivdatei angegeben.", New JobRun(Act("ZipFiles", "FilePaths", a)).Error)
    End Sub

    ''' <summary>A folder in the list is packed under its own name with what is under it, beside a loose file.</summary>
    <Fact>
    Public Sub ZipFolderJob()
        Dim dir As String = TempDir(), aus As String = Path.Combine(dir, "aus")
        IO.File.WriteAllText(Path.Combine(Directory.CreateDirectory(Path.Combine(dir, "Projekt", "Teile")).FullName, "c.txt"), "C")
        IO.File.WriteAllText(Path.Combine(dir, "Projekt", "p.txt"), "P")
        IO.File.WriteAllText(Path.Combine(dir, "lose.txt"), "L")
        ' FilePaths is comma-separated here: a loose file, then a folder.
        Dim run As New JobRun(Act("ZipFiles", "FilePaths", Path.Combine(dir, "lose.txt") & "," & Path.Combine(dir, "Projekt"), "ZipFile", Path.Combine(dir, "archiv")),
                              Act("UnzipFile", "ZipFile", Path.Combine(dir, "archiv.zip"), "Path", aus))
        Assert.Null(run.Error)
        ' Paths are relative to aus, with backslashes turned into slashes. In ordinal order,
        ' "Teile" precedes "p.txt" because 'T' sorts before 'p', and "Projekt" precedes
        ' "lose.txt".
        Assert.Equal({"Projekt/Teile/c.txt", "Projekt/p.txt", "lose.txt"},
                     Directory.GetFiles(aus, "*", SearchOption.AllDirectories).Select(Function(f) f.Substring(aus.Length + 1).Replace("\", "/")).OrderBy(Function(f) f, StringComparer.Ordinal))
    End Sub

    ''' <summary>A sheet is read as formatted German text, starting at A1, with generated column names.</summary>
    <Fact>
    Public Sub ReadExcelFileJob()
        Dim file As String = Path.Combine(TempDir(), "daten.xlsx")
        Using book As New NPOI.XSSF.UserModel.XSSFWorkbook()
            Dim sheet = book.CreateSheet("Daten")
            sheet.CreateRow(0).CreateCell(0).SetCellValue("Name")
            sheet.GetRow(0).CreateCell(1).SetCellValue("Wert")
            sheet.CreateRow(1).CreateCell(0).SetCellValue("x")
            Dim cell = sheet.GetRow(1).CreateCell(1)
            cell.SetCellValue(1234.5)
            cell.CellStyle = book.CreateCellStyle()
            ' Under German formatting, "#,##0.0" renders 1234.5 as 1.234,5, with a dot for
            ' grouping and a comma for the decimal.
            cell.CellStyle.DataFormat = book.CreateDataFormat().GetFormat("#,##0.0")
            ' The formula is B2*2, and the reader must evaluate it: 1234.5 × 2 = 2469, shown
            ' without decimals.
            sheet.CreateRow(2).CreateCell(1).SetCellFormula("B2*2")
            Using fs = IO.File.Create(file)
                book.Write(fs)
            End Using
        End Using
        Dim run As New JobRun(Act("ExcelFileReader", "ExcelFilepath", file, "Sheetname", "Daten", "Datatable", "%T%"))
        Assert.Null(run.Error)
        Dim table = DirectCast(run.Var("%T%"), DataTable)
        ' The header row counts as data, so three rows come back; column names are generated, not
        ' taken from row 1.
        Assert.Equal(3, table.Rows.Count)
        Assert.Equal(2, table.Columns.Count)
        Assert.Equal("Name", table.Rows(0)(0))
        Assert.Equal("1.234,5", table.Rows(1)(1))
        Assert.Equal("2469", table.Rows(2)(1))
        ' A missing sheet gives this resource key as the error text.
        Assert.Equal("ExcelFileReader_Sheetname_NotExistingError", New JobRun(Act("ExcelFileReader", "ExcelFilepath", file, "Sheetname", "Fehlt", "Datatable", "%T%")).Error)
    End Sub

    ''' <summary>The folder dialog opens at the start folder; the test confirms it as a user would.</summary>
    <Fact>
    Public Sub SelectFolderJob()
        Dim dir As String = TempDir()
        ' Polls up to 100 times, 100 ms apart, so about 10 seconds, for the first open form, then
        ' clicks its accept button on that form's thread through Invoke. JobRun blocks while the
        ' dialog is open, so the polling has to run on another thread.
        Dim confirm = Task.Run(Sub()
                                   For i As Integer = 1 To 100
                                       Dim form = Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).FirstOrDefault()
                                       If form IsNot Nothing Then
                                           form.Invoke(Sub() form.AcceptButton.PerformClick())
                                           Return
                                       End If
                                       Threading.Thread.Sleep(100)
                                   Next
                               End Sub)
        Dim run As New JobRun(Act("SelectFolder", "StartFolder", dir, "Title", "Ordner wählen", "SelectedFolder", "%F%", "SelectedFolders", "%FF%"))
        ' Waiting here surfaces any exception thrown by the confirming task.
        confirm.Wait()
        Assert.Null(run.Error)
        Assert.Equal(dir, run.Var("%F%"))
        ' The multi-select variable holds a list containing just the confirmed folder.
        Assert.Equal({dir}, DirectCast(run.Var("%FF%"), List(Of String)).ToArray())
    End Sub

End Class
