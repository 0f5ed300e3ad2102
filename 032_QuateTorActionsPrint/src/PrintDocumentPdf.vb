Imports QuateTor.Interfaces
Imports QuateTor.Print
Imports PdfSharp.Pdf
Imports PdfSharp.Pdf.IO
Imports PdfPrintingNet

''' <summary>
''' A PDF file as IPrintDocument: Load reads each page's size in millimetres, PrintPage sends one
''' page to the printer, paper and tray of the OutputFormat that PrintPreparations gave it.
''' </summary>
Public Class PrintDocumentPdf
  Implements IPrintDocument

  Public Property Context As IRunContext

  Private _file As String
  ''' <summary>
  ''' Load fills this list and Close empties it; Pages returns the list itself, so callers see every
  ''' change and can set OutputFormat and Copies on its entries.
  ''' </summary>
  Private ReadOnly _pages As New List(Of IPrintDocument.PrintDocumentPage)

  Public ReadOnly Property Pages As List(Of IPrintDocument.PrintDocumentPage) Implements IPrintDocument.Pages
    Get
      Return _pages
    End Get
  End Property

  Public Sub Load(file As String) Implements IPrintDocument.Load
    ' Clearing first makes a second Load replace the pages instead of appending to them.
    _pages.Clear()
    Using pdf As PdfDocument = PdfReader.Open(file, PdfDocumentOpenMode.Import)
      For i = 0 To pdf.PageCount - 1
        ' Page numbers start at 1 while pdf.Pages starts at 0; an A4 page of 595 x 842 points
        ' gives 209.9 x 297.0 mm.
        _pages.Add(New IPrintDocument.PrintDocumentPage With {
          .Page = i + 1,
          .Width = Math.Round(pdf.Pages(i).Width.Millimeter, 1),
          .Height = Math.Round(pdf.Pages(i).Height.Millimeter, 1)})
      Next
    End Using
    ' The path is stored only after the file was read, so if Open throws, the pages are already
    ' cleared but the earlier path stays.
    _file = file
    Context?.Log(IRunContext.LogLevel.Normal, $"Dokument '{file}' geladen, {_pages.Count} Seite(n).")
  End Sub

  Public Sub Close() Implements IPrintDocument.Close
    _pages.Clear()
    _file = Nothing
  End Sub

  Public Sub PrintPage(page As IPrintDocument.PrintDocumentPage) Implements IPrintDocument.PrintPage
    ' OutputFormat has to be set on the page before this call; the log line reads its Name at
    ' once.
    Dim format As OutputFormat = page.OutputFormat
    Context?.Log(IRunContext.LogLevel.Normal, $"Seite {page.Page} ({page.Width} x {page.Height} mm) -> '{format.Name}', Drucker '{format.Printer}', {page.Copies} Kopie(n).")
    ' A new printer job is built for each page, and Pages limits it to that one page number of the
    ' whole file.
    Dim pdfPrint As New PdfPrint("", "") With {
      .PrinterName = format.Printer,
      .PaperSize = format.PaperSizeName,
      .PaperSource = format.PaperSourceName,
      .Color = format.Color,
      .IsLandscape = format.Orientation = OutputFormat.OrientationEnum.Landscape,
      .Copies = page.Copies,
      .Pages = page.Page.ToString}
    Dim status = pdfPrint.Print(_file, "")
    ' Any status other than OK becomes an exception that names the page and the status.
    If status <> PdfPrint.Status.OK Then
      Throw New ApplicationException($"Seite {page.Page}: {status}")
    End If
  End Sub

End Class
