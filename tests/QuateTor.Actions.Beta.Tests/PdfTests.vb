Imports System.IO
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports PdfSharp.Pdf.IO
Imports Xunit
Imports QuateTor.Actions.Beta.Tests.BetaJob

''' <summary>StampPDF: each page gets the mask page of its DIN size, laid over or under it (pdftk.exe beside the engine).</summary>
Public Class PdfTests

    ''' <summary>A PDF of pages of the sizes given in points (width, height, ...); a mask page carries a drawn frame.</summary>
    Private Shared Function MakePdf(file As String, mask As Boolean, ParamArray sizes As Double()) As String
        Using doc As New PdfDocument
            For i = 0 To sizes.Length - 1 Step 2
                Dim page = doc.AddPage()
                page.Width = PdfSharp.Drawing.XUnit.FromPoint(sizes(i))
                page.Height = PdfSharp.Drawing.XUnit.FromPoint(sizes(i + 1))
                If mask Then
                    Using g = XGraphics.FromPdfPage(page)
                        g.DrawRectangle(XPens.Red, 10, 10, sizes(i) - 20, sizes(i + 1) - 20)
                    End Using
                End If
            Next
            doc.Save(file)
        End Using
        Return file
    End Function

    Private Shared Function Pages(file As String) As String()
        Using doc = PdfReader.Open(file, PdfDocumentOpenMode.Import)
            Return doc.Pages.Cast(Of PdfPage).Select(Function(p) $"{CInt(p.Width.Point)}x{CInt(p.Height.Point)}:{p.Resources.Elements.ContainsKey("/XObject")}").ToArray
        End Using
    End Function

    <Fact>
    Public Sub StampPdfOverOrUnderPagesBySize()
        Dim dir = TempDir()
        Dim source = MakePdf(Path.Combine(dir, "drawing.pdf"), False, 595, 842, 1191, 842)
        Dim mask = MakePdf(Path.Combine(dir, "frames.pdf"), True, 842, 1191, 595, 842)
        Dim stamp = Function(position As String, target As String) New BetaJob(Act("StampPDF", "SourcePDF", source, "MaskPDF", mask, "TargetPdf", target, "Position", position))

        Dim over = Path.Combine(dir, "over.pdf")
        Dim run = stamp("Overlayed", over)
        Assert.Null(run.Error)
        Assert.Equal({"595x842:True", "1191x842:True"}, Pages(over))

        ' under: the mask page is the base, so it keeps its own orientation
        Dim under = Path.Combine(dir, "under.pdf")
        run = stamp("Underlayed", under)
        Assert.Null(run.Error)
        Assert.Equal({"595x842:True", "842x1191:True"}, Pages(under))
    End Sub

    ''' <summary>A relative target is written beside the job file, as the source and mask are read from there.</summary>
    <Fact>
    Public Sub StampPdfWritesARelativeTargetBesideTheJob()
        Dim dir = TempDir()
        MakePdf(Path.Combine(dir, "drawing.pdf"), False, 595, 842)
        MakePdf(Path.Combine(dir, "frames.pdf"), True, 595, 842)
        Dim run As New BetaJob(Load(dir, Act("StampPDF", "SourcePDF", "drawing.pdf", "MaskPDF", "frames.pdf", "TargetPdf", "stamped.pdf")))
        Assert.Null(run.Error)
        Assert.Equal({"595x842:True"}, Pages(Path.Combine(dir, "stamped.pdf")))
    End Sub

End Class
