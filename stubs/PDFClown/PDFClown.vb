' Stand-in for the PDF Clown library (org.pdfclown.files.File, org.pdfclown.documents.Document/Page):
' opens a PDF file and gives its pages' size and rotation, read by PDFsharp.
Imports PdfSharp.Pdf.IO

Namespace org.pdfclown.documents

    Public Class Page
        ''' <summary>The media box size in points, as the page is stored (before rotation).</summary>
        Public ReadOnly Property Size As Drawing.SizeF
        ''' <summary>Clockwise rotation in degrees: 0, 90, 180 or 270.</summary>
        Public ReadOnly Property Rotation As Integer

        Friend Sub New(size As Drawing.SizeF, rotation As Integer)
            Me.Size = size
            Me.Rotation = rotation
        End Sub
    End Class

    Public Class Document
        Public ReadOnly Property Pages As New List(Of Page)
    End Class

End Namespace

Namespace org.pdfclown.files

    Public Class File
        Public ReadOnly Property Document As New documents.Document

        Public Sub New(path As String)
            Using pdf = PdfReader.Open(path, PdfDocumentOpenMode.Import)
                For Each p As PdfSharp.Pdf.PdfPage In pdf.Pages
                    Dim box = p.MediaBox
                    Document.Pages.Add(New documents.Page(New Drawing.SizeF(CSng(box.Width), CSng(box.Height)), ((p.Rotate Mod 360) + 360) Mod 360))
                Next
            End Using
        End Sub
    End Class

End Namespace
