Imports System.IO
Imports Xunit
Imports QuateTor.Actions.Office.Tests.JobRun
Imports Excel = Microsoft.Office.Interop.Excel
Imports Word = Microsoft.Office.Interop.Word

''' <summary>
''' Tests of the Office job steps: Excel workbooks opened by default and with Program Excel, and
''' Word closed through a Word variable.
''' </summary>
Public Class OfficeJobsTests

    ''' <summary>
    ''' Builds a step of the QuateTor.Actions.Office actions; the Word steps use it too.
    ''' </summary>
    Private Shared Function Xl(type As String, ParamArray props As Object()) As XElement
        Return [Step]("QuateTor.Actions.Office", type, props)
    End Function

    <Fact>
    Public Sub ExcelJob()
        ' out.xlsx does not exist yet: the first job opens a new workbook and saves it there on
        ' CloseExcelFile.
        Dim file = Path.Combine(TempDir(), "out.xlsx")
        ' Sheet by number or name and column by letter or number reach the same cells: A2=21, so
        ' B2 holds =A2*2 and reads 42.
        Dim run As New JobRun(Xl("OpenExcelFile"),
                              Xl("WriteExcelCell", "Sheet", "1", "Line", "2", "Column", "A", "Value", "21"),
                              Xl("WriteExcelCell", "Sheet", "Sheet1", "Line", "2", "Column", "2", "Value", "=A2*2"),
                              Xl("ReadExcelCell", "Sheet", "1", "Line", "2", "Column", "B", "Value", "V", "Formula", "F"),
                              Xl("CloseExcelFile", "FilePath", file))
        Assert.Null(run.Error)
        Assert.Equal(42.0, run.Var("V"))
        Assert.Equal("=A2*2", run.Var("F"))
        ' The second run reopens the saved file, so 42 shows that the value was written;
        ' CloseWithoutWriting leaves the file as it is.
        run = New JobRun(Xl("OpenExcelFile", "FilePath", file), Xl("ReadExcelCell", "Sheet", "1", "Line", "2", "Column", "2", "Value", "V", "Formula", "F"),
                         Xl("CloseExcelFile", "CloseOption", "CloseWithoutWriting"))
        Assert.Null(run.Error)
        Assert.Equal(42.0, run.Var("V"))
    End Sub

    <Fact>
    Public Sub RefusedSteps()
        ' A new workbook has no file name, so CloseExcelFile without FilePath is refused.
        Assert.Equal("Die Arbeitsmappe hat noch keinen Dateinamen: zum Speichern ist ein Dateipfad anzugeben.", New JobRun(Xl("OpenExcelFile"), Xl("CloseExcelFile")).Error)
        Assert.Equal("Das Tabellenblatt Daten wurde nicht gefunden.", New JobRun(Xl("OpenExcelFile"), Xl("WriteExcelCell", "Sheet", "Daten", "Line", "1", "Column", "A", "Value", "x")).Error)
        ' Line x is no number; only the start of the message is checked, since the reason is
        ' appended after it.
        Assert.StartsWith("Die Zelle in Zeile x, Spalte 1 konnte nicht erreicht werden: ", New JobRun(Xl("OpenExcelFile"), Xl("ReadExcelCell", "Sheet", "1", "Line", "x", "Column", "1", "Value", "V")).Error)
        Dim missing = Path.Combine(TempDir(), "fehlt.xlsx")
        Assert.Equal($"Die Arbeitsmappe {missing} konnte nicht geöffnet werden.", New JobRun(Xl("OpenExcelFile", "FilePath", missing)).Error)
        ' Without OpenExcelFile the EXCEL variable holds no workbook.
        Assert.Equal("In der Variablen EXCEL ist keine geöffnete Excel-Arbeitsmappe.", New JobRun(Xl("ReadExcelCell", "Sheet", "1", "Line", "1", "Column", "1")).Error)
    End Sub

    ''' <summary>The same steps on a workbook of the Excel program (its stand-in): rows, columns and sheets from 1, saved as .xls, unknown extensions as SYLK.</summary>
    <Fact>
    Public Sub ExcelProgramJob()
        Dim dir = TempDir(), xls = Path.Combine(dir, "out.xls"), slk = Path.Combine(dir, "out.dat")
        Dim job = Load(Xl("OpenExcelFile", "Program", "Excel"),
                       Xl("WriteExcelCell", "Sheet", "1", "Line", "3", "Column", "A", "Value", "7"),
                       Xl("WriteExcelCell", "Sheet", "1", "Line", "3", "Column", "2", "Value", "=A3+1"),
                       Xl("ReadExcelCell", "Sheet", "1", "Line", "3", "Column", "B", "Value", "V", "Formula", "F"),
                       Xl("CloseExcelFile", "FilePath", xls))
        Dim app As Excel.Application = Nothing
        ' The Application is kept from the first step that finds a workbook, since EXCEL is empty
        ' after CloseExcelFile.
        AddHandler job.AfterActionDone, Sub(s, e) app = If(app, TryCast(job.RunContext.Variable.Get("EXCEL"), Excel.Workbook)?.Application)
        Dim run As New JobRun(job)
        Assert.Null(run.Error)
        ' A3=7, so B3 =A3+1 gives 8.
        Assert.Equal(8.0, run.Var("V"))
        Assert.Equal("=A3+1", run.Var("F"))
        Assert.True(app.HasQuit)
        Assert.Null(run.Var("EXCEL"))
        Assert.Equal(8.0, SpreadsheetGear.Factory.GetWorkbook(xls).Worksheets(0).Cells("B3").Value)
        ' The .dat extension is unknown, so the workbook is written as SYLK: row 3 holds 7 in
        ' column 1 and 8 in column 2, as values without the formula.
        run = New JobRun(Xl("OpenExcelFile", "Program", "Excel", "FilePath", xls), Xl("CloseExcelFile", "FilePath", slk))
        Assert.Null(run.Error)
        Assert.Equal({"ID;PWXL", "C;Y3;X1;K7", "C;Y3;X2;K8", "E"}, File.ReadAllLines(slk))
    End Sub

    <Fact>
    Public Sub WordJob()
        Dim dir = TempDir(), a = Path.Combine(dir, "a.docx"), b = Path.Combine(dir, "b.docx")
        File.WriteAllText(a, "A")
        File.WriteAllText(b, "B")
        ' Word is started outside the job with b opened last; b is changed, yet the file still
        ' reads B afterwards, so CloseWordDoc does not save it.
        Dim app As New Word.Application()
        app.Documents.Open(a)
        app.Documents.Open(b).Content = {1, 2}
        Dim job = Load(Xl("CloseWordDoc"), Xl("CloseWord"))
        Dim active As New List(Of String)
        ' The Word variable is set to the running application before each step.
        AddHandler job.BeforeActionStart, Sub(s, e) job.RunContext.Variable.Set("Word", app)
        AddHandler job.AfterActionDone, Sub(s, e) active.Add(app.ActiveDocument?.FullName)
        Dim run As New JobRun(job)
        Assert.Null(run.Error)
        ' After CloseWordDoc a is active again; after CloseWord no document is.
        Assert.Equal({a, Nothing}, active)
        Assert.Equal("B", File.ReadAllText(b))
        Assert.True(app.HasQuit)
        Assert.Equal("In der Variablen Word läuft kein Word.", New JobRun(Xl("CloseWord")).Error)
        job = Load(Xl("CloseWordDoc"))
        ' A string in the Word variable is refused as well.
        AddHandler job.BeforeActionStart, Sub(s, e) job.RunContext.Variable.Set("Word", "Word")
        Assert.Equal("Die Variable Word enthält kein Word.", New JobRun(job).Error)
    End Sub

End Class
