Imports System.IO
Imports PdfPrintingNet
Imports Xunit

Public Class PrintPdfTests

    Private Shared Function PrintStep(pdf As String, cfg As String, user As String) As Xml.Linq.XElement
        Return JobRun.Step("QuateTor.Actions.Print", "PrintPdf", {"FilePdf", pdf, "FilePrtCfg", cfg, "User", user, "Copies", "2"})
    End Function

    ''' <summary>
    ''' A job step prints each page of a PDF on the printer and paper the configuration routes it
    ''' to; the A2 page has no output format of its own and takes the next smaller format's (A3).
    ''' </summary>
    <Fact>
    Public Sub PrintPdfJobRoutesEachPageToItsPrinter()
        Dim dir = JobRun.TempDir()
        PdfPrint.RecordFile = Path.Combine(dir, "printer.txt")
        Dim pdf = MakePdf(Path.Combine(dir, "drawing.pdf"), {210, 297}, {297, 420}, {420, 594})
        Dim cfg = Path.Combine(dir, "rules.prtcfg")
        Assert.True(MakeConfiguration().Save(cfg))

        Dim run As New JobRun(PrintStep(pdf, cfg, "tester"))

        Assert.True(run.Error Is Nothing, run.Log)
        Dim record = File.ReadAllLines(PdfPrint.RecordFile).Select(Function(l) l.Split(CChar(vbTab)).Take(5).ToArray).ToArray
        Assert.Equal({"printer=Office", "paper=US Letter"}, record(0).Take(2))
        Assert.Equal({"printer=Plotter", "paper=Tabloid"}, record(1).Take(2))
        Assert.Equal({"printer=Plotter", "paper=Tabloid"}, record(2).Take(2))
        Assert.Equal({"pages=1", "pages=2", "pages=3"}, record.Select(Function(r) r(3)))
        Assert.All(record, Sub(r) Assert.Equal("copies=2", r(4)))
    End Sub

    ''' <summary>A user the configuration does not know stops the step before any page is printed.</summary>
    <Fact>
    Public Sub UnknownUserFailsTheStepAndPrintsNothing()
        Dim dir = JobRun.TempDir()
        PdfPrint.RecordFile = Path.Combine(dir, "printer.txt")
        Dim pdf = MakePdf(Path.Combine(dir, "drawing.pdf"), {210, 297})
        Dim cfg = Path.Combine(dir, "rules.prtcfg")
        MakeConfiguration().Save(cfg)

        Dim run As New JobRun(PrintStep(pdf, cfg, "nobody"))

        Assert.NotNull(run.Error)
        Assert.False(File.Exists(PdfPrint.RecordFile))
    End Sub

End Class
