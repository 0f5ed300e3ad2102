' Stand-in for PdfPrintingNet.PdfPrint, the commercial PDF print engine, and for the printer it
' drives: no page reaches a device. Each Print call appends one line to RecordFile with what the
' printer was sent, so a run can be checked afterwards.
Imports System.IO

Namespace PdfPrintingNet

    Public Class PdfPrint

        Public Enum Status
            OK = 0
            FileNotFound = 1
            PrintError = 2
        End Enum

        Public Enum ScaleTypes
            AsPrinted = 0
            FitToPaper = 1
        End Enum

        ''' <summary>
        ''' The printer record: the environment variable PDFPRINT_RECORD, else PdfPrint.record.txt
        ''' in the temp folder.
        ''' </summary>
        Public Shared Property RecordFile As String =
            If(Environment.GetEnvironmentVariable("PDFPRINT_RECORD"), Path.Combine(Path.GetTempPath(), "PdfPrint.record.txt"))

        Private ReadOnly _licenseKey As String

        Public Sub New(company As String, licenseKey As String)
            _licenseKey = licenseKey
        End Sub

        Public Property LogFile As String = ""
        Public Property LogLevel As Integer
        ''' <summary>Pages to print, e.g. "3"; empty prints all.</summary>
        Public Property Pages As String = ""
        Public Property PrinterName As String = ""
        Public Property PaperSize As String = ""
        Public Property PaperSource As String = ""
        Public Property Copies As Integer = 1
        Public Property Color As Boolean
        Public Property IsLandscape As Boolean
        Public Property Duplex As System.Drawing.Printing.Duplex = System.Drawing.Printing.Duplex.Default
        Public Property Collate As Boolean
        Public Property Scale As ScaleTypes = ScaleTypes.AsPrinted

        Public Function Print(file As String, password As String) As Status
            If Not IO.File.Exists(file) Then Return Status.FileNotFound
            Try
                Dim line = String.Join(vbTab, {
                    "printer=" & PrinterName, "paper=" & PaperSize, "source=" & PaperSource,
                    "pages=" & Pages, "copies=" & Copies, "color=" & Color, "landscape=" & IsLandscape,
                    "duplex=" & Duplex.ToString, "scale=" & Scale.ToString,
                    "evaluation=" & String.IsNullOrEmpty(_licenseKey), "file=" & file})
                IO.File.AppendAllText(RecordFile, line & Environment.NewLine)
                Return Status.OK
            Catch ex As Exception
                Return Status.PrintError
            End Try
        End Function

    End Class

End Namespace
