' Part of the CAD host stand-in: what "Save As" writes for a file type other than the stand-in's own
' documents. Images are drawn with System.Drawing (a white sheet with the document's title),
' a PDF and a STEP file are small valid files of their kind naming the document, other types a
' plain text placeholder.
Imports System.Drawing
Imports System.Drawing.Imaging

Namespace SolidWorks.Interop.sldworks

    Friend Module Export

        Friend Sub Write(doc As ModelDoc2Class, fileName As String, ext As String)
            Dim title = doc.GetTitle()
            Select Case ext
                Case ".tif", ".tiff", ".png", ".jpg", ".jpeg", ".bmp"
                    ' Unlike the host's export, which renders the model, every image here is the
                    ' same 420 by 297 pixel white sheet with a border and the title, whatever the
                    ' document holds.
                    Using bmp As New Bitmap(420, 297)
                        Using g = Graphics.FromImage(bmp)
                            g.Clear(Color.White)
                            g.DrawRectangle(Pens.Black, 5, 5, 409, 286)
                            g.DrawString(title, SystemFonts.DefaultFont, Brushes.Black, 12, 12)
                        End Using
                        Dim format = If(ext.StartsWith(".tif"), ImageFormat.Tiff, If(ext = ".png", ImageFormat.Png, If(ext = ".bmp", ImageFormat.Bmp, ImageFormat.Jpeg)))
                        bmp.Save(fileName, format)
                    End Using
                Case ".pdf"
                    IO.File.WriteAllBytes(fileName, Pdf(title))
                Case ".step", ".stp"
                    ' The STEP file carries only a header naming the document, with an empty DATA
                    ' section, where the host writes the model's geometry.
                    IO.File.WriteAllText(fileName, String.Join(vbLf,
                        "ISO-10303-21;", "HEADER;", "FILE_DESCRIPTION(('" & title & "'),'2;1');",
                        "FILE_NAME('" & IO.Path.GetFileName(fileName) & "','" & Now.ToString("s") & "',(''),(''),'','','');",
                        "FILE_SCHEMA(('AUTOMOTIVE_DESIGN'));", "ENDSEC;", "DATA;", "ENDSEC;", "END-ISO-10303-21;", ""))
                Case Else
                    IO.File.WriteAllText(fileName, title & vbLf)
            End Select
        End Sub

        ''' <summary>A one-page PDF that shows the title.</summary>
        Private Function Pdf(title As String) As Byte()
            Dim text = title.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)")
            Dim content = "BT /F1 12 Tf 40 800 Td (" & text & ") Tj ET"
            Dim objects = {
                "<< /Type /Catalog /Pages 2 0 R >>",
                "<< /Type /Pages /Kids [3 0 R] /Count 1 >>",
                "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Contents 4 0 R /Resources << /Font << /F1 5 0 R >> >> >>",
                "<< /Length " & content.Length & " >>" & vbLf & "stream" & vbLf & content & vbLf & "endstream",
                "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica >>"}
            Dim sb As New System.Text.StringBuilder("%PDF-1.4" & vbLf)
            Dim offsets As New List(Of Integer)
            For i = 0 To objects.Length - 1
                offsets.Add(sb.Length)
                sb.Append(i + 1 & " 0 obj" & vbLf & objects(i) & vbLf & "endobj" & vbLf)
            Next
            Dim xref = sb.Length
            sb.Append("xref" & vbLf & "0 " & objects.Length + 1 & vbLf & "0000000000 65535 f " & vbLf)
            For Each o In offsets
                sb.Append(o.ToString("0000000000") & " 00000 n " & vbLf)
            Next
            sb.Append("trailer" & vbLf & "<< /Size " & objects.Length + 1 & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
            Return System.Text.Encoding.ASCII.GetBytes(sb.ToString())
        End Function

    End Module

End Namespace
