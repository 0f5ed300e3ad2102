Imports System.IO
Imports Xunit
Imports QuateTor.Actions.Intern.Tests.JobRun

''' <summary>
''' Each test writes its inputs into a folder from TempDir, runs steps of QuateTor.Actions.Intern
''' through JobRun, and checks the variables, files, log or Error text that the run leaves.
''' </summary>
Public Class InternJobsTests

    ''' <summary>
    ''' Props alternate property name and value, as in every call below; only the action type
    ''' varies.
    ''' </summary>
    Private Shared Function Intern(type As String, ParamArray props As Object()) As Xml.Linq.XElement
        Return [Step]("QuateTor.Actions.Intern", type, props)
    End Function

    ''' <summary>A sheet read by ReadExcelFile is written as CSV, then appended to without a second header.</summary>
    <Fact>
    Public Sub DatatableToCsvJob()
        Dim dir As String = TempDir()
        Dim xlsx As String = Path.Combine(dir, "daten.xlsx"), csv As String = Path.Combine(dir, "daten.csv")
        Using book As New NPOI.XSSF.UserModel.XSSFWorkbook()
            Dim sheet = book.CreateSheet("Daten")
            ' The double quote inside the text must come out doubled within a quoted CSV field,
            ' and the number 7 in the next cell comes out quoted as well.
            sheet.CreateRow(0).CreateCell(0).SetCellValue("Na""me")
            sheet.GetRow(0).CreateCell(1).SetCellValue(7)
            Using fs = File.Create(xlsx)
                book.Write(fs)
            End Using
        End Using
        ' A lambda lets the same two steps run twice, first writing and then appending; %T%
        ' carries the table from the reader to the writer.
        Dim job = Function(append As Boolean) New JobRun(Act("ExcelFileReader", "ExcelFilepath", xlsx, "Sheetname", "Daten", "Datatable", "%T%"),
                                                         Intern("DatatableToCsv", "Datatable", "%T%", "FileName", csv, "TextEncoding", 7, "Append", append))
        Assert.Null(job(False).Error)
        Assert.Null(job(True).Error)
        Dim nl As String = Environment.NewLine
        ' The header appears once and the data row twice, with every field quoted, fields
        ' separated by semicolons and each line ending in Environment.NewLine.
        Assert.Equal("""Column1"";""Column2""" & nl & """Na""""me"";""7""" & nl & """Na""""me"";""7""" & nl, File.ReadAllText(csv))
        ' SetVariable leaves a plain string in %S%, so the step refuses it.
        Assert.Equal("Die Variable '%S%' enthält keine Datentabelle.", New JobRun(Act("SetVariable", "Name", "%S%", "Value", "Text"), Intern("DatatableToCsv", "Datatable", "%S%", "FileName", csv)).Error)
        ' The missing file name is reported even though %T% holds no table in this run.
        Assert.Equal("Es wurde kein Dateiname angegeben.", New JobRun(Intern("DatatableToCsv", "Datatable", "%T%")).Error)
    End Sub

    ''' <summary>Files by several patterns, sorted per folder, subfolders after, hidden ones left out.</summary>
    <Fact>
    Public Sub GetFilesJob()
        Dim dir As String = TempDir()
        ' ".versteckt.txt" matches *.txt but must not appear, and sub/d.txt is only found because
        ' SubDirectory is set.
        For Each name In {"b.csv", "a.txt", "c.doc", ".versteckt.txt", Path.Combine("sub", "d.txt")}
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(dir, name)))
            File.WriteAllText(Path.Combine(dir, name), name)
        Next
        ' NoListClear makes the second step add to the list in %F% instead of replacing it, and
        ' OnlyFilenames gives it "c.doc" without the folder.
        Dim run As New JobRun(Intern("GetFiles", "StartPath", dir, "SearchPattern", "*.txt;*.csv", "SubDirectory", True, "Variable", "%F%"),
                              Intern("GetFiles", "StartPath", dir, "SearchPattern", "*.doc", "OnlyFilenames", True, "NoListClear", True, "Variable", "%F%"))
        Assert.Null(run.Error)
        ' a.txt comes before b.csv although *.csv is not the first pattern, so results are sorted
        ' within the folder rather than by pattern.
        Assert.Equal({Path.Combine(dir, "a.txt"), Path.Combine(dir, "b.csv"), Path.Combine(dir, "sub", "d.txt"), "c.doc"}, DirectCast(run.Var("%F%"), List(Of String)).ToArray())
        Assert.Equal("Pfad wurde nicht angegeben", New JobRun(Intern("GetFiles", "StartPath", "", "Variable", "%F%")).Error)
    End Sub

    ''' <summary>A script starts the CAD stand-in with a part made for the test; Fingerprint reads its mass properties.</summary>
    <Fact>
    Public Sub FingerprintJob()
        Dim dir As String = TempDir()
        Dim part As String = Path.Combine(dir, "teil.sldprt")
        ' The attributes give the mass properties that Fingerprint reads: volume, surface area and
        ' nine inertia values.
        File.WriteAllText(part, "<Document Type=""1"" Volume=""0.00002"" SurfaceArea=""0.01"" MomentOfInertia=""1 0 0 0 2 0 0 0 3.5""><Configuration Name=""Default"" /></Document>")
        Dim script As String = Path.Combine(dir, "start.vb")
        ' The script opens the part and stores the application object in %SOLIDWORKS%, which the
        ' Fingerprint step reads next.
        File.WriteAllText(script, "Public Class ScriptClass" & vbLf & "  Public Sub Run(context As IRunContext, options As IRunOptions)" & vbLf &
                          "    Dim app As New SolidWorks.Interop.sldworks.SldWorksClass()" & vbLf &
                          "    app.OpenDoc6(context.Variable.Resolve(""%Part%""), 1, 0, """", 0, 0)" & vbLf &
                          "    context.Variable.Set(""%SOLIDWORKS%"", app)" & vbLf & "  End Sub" & vbLf & "End Class")
        Dim run As New JobRun(Act("SetVariable", "Name", "%Part%", "Value", part),
                              Act("RunScriptRoslyn", "FilePath", script, "Assemblies", "SolidWorks.Interop.sldworks.dll"),
                              Intern("Fingerprint", "SolidWorks", "%SOLIDWORKS%", "Variable", "%FP%"))
        Assert.Null(run.Error)
        ' The values are joined with semicolons, and a volume of 0.00002 is written as 2E-05.
        Assert.Equal("2E-05;0.01;1;0;0;0;2;0;0;0;3.5", run.Var("%FP%"))
        Assert.Contains("Fingerabdruck: %FP% = 2E-05;0.01;1", run.Log)
        ' %none% is never set, so the step finds no open application.
        Assert.Equal("kein offenes SolidWorks in Variable '%none%'", New JobRun(Intern("Fingerprint", "SolidWorks", "%none%", "Variable", "%FP%")).Error)
    End Sub

End Class
