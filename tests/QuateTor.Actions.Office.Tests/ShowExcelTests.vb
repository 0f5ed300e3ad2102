Imports System.Threading
Imports Xunit
Imports QuateTor.Actions.Office.Tests.JobRun
Imports Excel = Microsoft.Office.Interop.Excel

Public Class ShowExcelTests

    Private Shared Function Xl(type As String, ParamArray props As Object()) As XElement
        Return [Step]("QuateTor.Actions.Office", type, props)
    End Function

    ''' <summary>The workbook is shown in its dialog; a formula typed into a cell there and OK are what the job goes on with.</summary>
    <Fact>
    Public Sub ShowExcelJob()
        Dim title As String = Nothing, shown As String = Nothing
        Answer(Sub(f)
                   title = f.Text
                   shown = Find(Of DataGridView)(f).Rows(0).Cells(1).FormattedValue
                   Find(Of DataGridView)(f).Rows(0).Cells(2).Value = "=A1+B1"
                   CType(f.AcceptButton, Button).PerformClick()
               End Sub)
        Dim run As New JobRun(Xl("OpenExcelFile"), Xl("WriteExcelCell", "Sheet", "1", "Line", "1", "Column", "A", "Value", "1"),
                              Xl("WriteExcelCell", "Sheet", "1", "Line", "1", "Column", "B", "Value", "=A1*2"),
                              Xl("ShowExcel", "Title", "Prüfen %TRIGGER%", "Result", "R"),
                              Xl("ReadExcelCell", "Sheet", "1", "Line", "1", "Column", "C", "Value", "V", "Formula", "F"))
        Assert.Null(run.Error)
        Assert.Equal("Prüfen ", title)
        Assert.Equal("2", shown)
        Assert.Equal("Ok", run.Var("R"))
        Assert.Equal("=A1+B1", run.Var("F"))
        Assert.Equal(3.0, run.Var("V"))
    End Sub

    ''' <summary>Cancel gives "Cancel"; a dialog without buttons that is closed gives "Ok".</summary>
    <Fact>
    Public Sub ShowExcelAnswers()
        Answer(Sub(f) CType(f.CancelButton, Button).PerformClick())
        Assert.Equal("Cancel", New JobRun(Xl("OpenExcelFile"), Xl("ShowExcel", "Result", "R")).Var("R"))
        Answer(Sub(f) f.Close())
        Assert.Equal("Ok", New JobRun(Xl("OpenExcelFile"), Xl("ShowExcel", "Button", "None", "Result", "R")).Var("R"))
    End Sub

    ''' <summary>An Excel workbook is shown in Excel: the step ends when the user closes it there, and it stays open.</summary>
    <Fact>
    Public Sub ShowInExcel()
        Dim wb As Excel.Workbook = Nothing, openAfter As Integer = -1
        Dim job = Load(Xl("OpenExcelFile", "Program", "Excel"), Xl("ShowExcel", "Button", "None", "Result", "R"))
        AddHandler job.AfterActionDone, Sub(s, e)
                                            If wb IsNot Nothing Then openAfter = wb.Application.Workbooks.Count
                                            wb = If(wb, TryCast(job.RunContext.Variable.Get("EXCEL"), Excel.Workbook))
                                        End Sub
        Dim closer As New Thread(Sub()
                                     Do Until wb IsNot Nothing AndAlso wb.Application.Visible
                                         Thread.Sleep(20)
                                     Loop
                                     wb.Close()
                                 End Sub) With {.IsBackground = True}
        closer.Start()
        Dim run As New JobRun(job)
        Assert.Null(run.Error)
        Assert.Equal("Ok", run.Var("R"))
        Assert.Equal(1, openAfter)
        Assert.False(wb.Application.Visible)
        Assert.Equal("Knöpfe sind bei der Anzeige mit Excel nicht möglich", New JobRun(Xl("OpenExcelFile", "Program", "Excel"), Xl("ShowExcel")).Error)
    End Sub

    ''' <summary>Writes a protected one-sheet workbook whose cells fill sets, runs ShowExcel on it, moves the dialog's
    ''' cursor to (column, row) and answers OK; afterMove is where the cursor then stood.</summary>
    Private Shared Function MoveInProtectedSheet(name As String, fill As Action(Of NPOI.SS.UserModel.ISheet), column As Integer, row As Integer, ByRef afterMove As Point) As JobRun
        Dim file = IO.Path.Combine(TempDir(), name)
        Dim book As New NPOI.XSSF.UserModel.XSSFWorkbook()
        Dim sheet = book.CreateSheet("Sheet1")
        fill(sheet)
        sheet.ProtectSheet("x")
        Using fs = IO.File.Create(file)
            book.Write(fs)
        End Using
        Dim moved As Point
        Answer(Sub(f)
                   Dim g = Find(Of DataGridView)(f)
                   g.CurrentCell = g(column, row)
                   Application.DoEvents()
                   moved = g.CurrentCellAddress
                   CType(f.AcceptButton, Button).PerformClick()
               End Sub)
        Dim run = Task.Run(Function() New JobRun(Xl("OpenExcelFile", "FilePath", file), Xl("ShowExcel", "Result", "R")))
        Assert.True(run.Wait(60000), "the dialog hangs")
        afterMove = moved
        Return run.Result
    End Function

    ''' <summary>On a protected sheet the selection skips locked cells: it lands on the next unlocked one.</summary>
    <Fact>
    Public Sub ProtectedSheetSkipsLockedCells()
        Dim afterMove As Point
        Dim run = MoveInProtectedSheet("geschützt.xlsx", Sub(sheet)
                                                             For r = 0 To 2
                                                                 Dim row = sheet.CreateRow(r)
                                                                 For c = 0 To 2
                                                                     row.CreateCell(c).SetCellValue(r * 3 + c)
                                                                 Next
                                                             Next
                                                             Dim open = sheet.Workbook.CreateCellStyle()
                                                             open.IsLocked = False
                                                             sheet.GetRow(1).GetCell(1).CellStyle = open
                                                         End Sub, 2, 1, afterMove)
        Assert.Null(run.Error)
        Assert.Equal(New Point(1, 1), afterMove)
    End Sub

    ''' <summary>On a protected sheet with no unlocked cell, a locked cell beside the used range is refused: the selection stays and the dialog answers.</summary>
    <Fact>
    Public Sub ProtectedSheetWithoutUnlockedCellKeepsTheSelection()
        Dim afterMove As Point
        Dim run = MoveInProtectedSheet("gesperrt.xlsx", Sub(sheet)
                                                            For r = 0 To 2
                                                                sheet.CreateRow(r).CreateCell(0).SetCellValue(r)
                                                            Next
                                                        End Sub, 10, 1, afterMove)
        Assert.Null(run.Error)
        Assert.Equal("Ok", run.Var("R"))
        Assert.Equal(New Point(0, 0), afterMove)
    End Sub

End Class
