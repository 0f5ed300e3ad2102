Imports System.IO
Imports System.Reflection
Imports PdfPrintingNet
Imports Xunit
Imports QuateTor.Actions.Intern.Tests.JobRun

''' <summary>
''' Printing.PrintPdf as a job step: each page of the PDFs in a folder goes to the printer of its
''' sheet format (the test printers of tests/QuateTor.Print.Tests/printers.sh); the PdfPrintingNet
''' stand-in records what each printer was sent. The step ends in a message box, answered here.
''' </summary>
Public Class PrintPdfTests

    Private Shared Function PrintStep(ParamArray props As Object()) As Xml.Linq.XElement
        Return [Step]("QuateTor.Actions.Intern", "PrintPdf", props)
    End Function

    ''' <summary>Closes the next message box and returns a getter of its text (Mono's message box keeps it in msgbox_text).</summary>
    Private Shared Function CloseMessageBox() As Func(Of String)
        Dim text As String = Nothing
        Answer(Sub(f)
                   text = f.Text & "|" & CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(f))
                   f.Close()
               End Sub)
        Return Function() text
    End Function

    ''' <summary>A page of no A format is left out; the others go to their format's printer, colour and orientation.</summary>
    <Fact>
    Public Sub PrintPdfJob()
        Dim dir = TempDir()
        PdfPrint.RecordFile = Path.Combine(dir, "printer.txt")
        Using doc As New PdfSharp.Pdf.PdfDocument()
            Dim mm As Double() = {100, 100, 210, 297, 420, 297, 594, 841}
            For i = 0 To mm.Length - 1 Step 2
                Dim page = doc.AddPage()
                page.Width = PdfSharp.Drawing.XUnit.FromMillimeter(mm(i))
                page.Height = PdfSharp.Drawing.XUnit.FromMillimeter(mm(i + 1))
            Next
            doc.Save(Path.Combine(dir, "plan.pdf"))
        End Using
        Dim message = CloseMessageBox()

        Dim run As New JobRun(PrintStep("PdfDirectory", dir, "A4PrinterName", "Office", "A3PrinterName", "Plotter", "A3PrintInColor", True,
                                        "A1PrinterName", "Plotter", "A1Landscape", True))

        Assert.True(run.Error Is Nothing, run.Log)
        Assert.Equal("|All Done successfully.", message())
        Dim record = File.ReadAllLines(PdfPrint.RecordFile).Select(Function(l) l.Split(CChar(vbTab))).ToArray()
        Assert.Equal({"printer=Office|source=Standard|pages=1|color=False|landscape=False",
                      "printer=Plotter|source=Standard|pages=2|color=True|landscape=False",
                      "printer=Plotter|source=Standard|pages=3|color=False|landscape=True"},
                     record.Select(Function(r) String.Join("|", r(0), r(2), r(3), r(5), r(6))))
        Assert.All(record, Sub(r) Assert.Equal("file=" & Path.Combine(Path.GetTempPath(), "QuateTorScaledPdf_plan.pdf"), r(10)))
        ' The printed copy: the A4 page kept at A4 (its default) upright, the A3 and A1 pages landscape.
        Using scaled = PdfSharp.Pdf.IO.PdfReader.Open(Path.Combine(Path.GetTempPath(), "QuateTorScaledPdf_plan.pdf"), PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
            Assert.Equal({"210x297", "420x297", "841x594"}, scaled.Pages.Cast(Of PdfSharp.Pdf.PdfPage).Select(Function(p) Math.Round(p.Width.Millimeter) & "x" & Math.Round(p.Height.Millimeter)))
        End Using
    End Sub

    ''' <summary>Without a folder the step fails; a folder that does not exist is only reported. Nothing is printed.</summary>
    <Fact>
    Public Sub PrintPdfWithoutFolder()
        Dim dir = TempDir()
        PdfPrint.RecordFile = Path.Combine(dir, "printer.txt")
        Assert.Equal("PrintPdf Error", New JobRun(PrintStep("A4PrinterName", "Office")).Error)
        Dim message = CloseMessageBox()
        Assert.Null(New JobRun(PrintStep("PdfDirectory", Path.Combine(dir, "none"))).Error)
        Assert.Equal("Error|Foldername not set", message())
        Assert.False(File.Exists(PdfPrint.RecordFile))
    End Sub

End Class
