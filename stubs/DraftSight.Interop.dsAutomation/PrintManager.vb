' Stand-in for the DraftSight host's print manager and PDF exporter: a print to a PDF printer
' writes a plain placeholder PDF naming the drawing, its sheets, paper and orientation.
Imports System.IO

Public Class PrintManager

    Private ReadOnly _app As Application
    Friend Shared ReadOnly Papers As String() = {"ISO_A4_(297.00_x_210.00_MM)", "ISO_A3_(420.00_x_297.00_MM)", "ISO_A2_(594.00_x_420.00_MM)", "ISO_A1_(841.00_x_594.00_MM)", "ISO_A0_(1189.00_x_841.00_MM)"}
    Private _paper As String = Papers(0)
    Private _sheets As String() = {}

    Friend Sub New(app As Application)
        _app = app
    End Sub

    Public Property Printer As String
    Public Property HideGeometryOnSheet As Boolean
    Public Property PrintInBackground As Boolean
    Public Property PrintInverse As Boolean
    Public Property PrintSheetLast As Boolean
    Public Property Quality As Integer
    Public Property ScaleLineWeight As Boolean
    Public Property UseAssignedLineWeight As Boolean
    Public Property UserScale As Boolean
    Public Property ViewDisplayStyle As dsViewDisplayStyle_e
    Public Property UseAssignedPrintStyle As Boolean
    Public Property StyleTable As String
    Public Property PrintOnCenter As Boolean
    Public Property ScaleToFit As Boolean
    Public Property Orientation As dsPrintOrientation_e

    ''' <summary>Only a paper of the list is taken; another name leaves the paper as it was.</summary>
    Public Property PaperSize As String
        Get
            Return _paper
        End Get
        Set(value As String)
            If Papers.Contains(value) Then _paper = value
        End Set
    End Property

    ''' <summary>The smallest ISO A paper that holds the drawing, else A0.</summary>
    Public Sub SetClosestValidPaperSize(Height As Double, Width As Double)
        Dim size = Papers.Select(Function(p) p.Split("("c, "_"c)).Select(Function(p) New Double() {Val(p(3)), Val(p(5))})
        Dim i = size.ToList().FindIndex(Function(s) Math.Max(Height, Width) <= s(0) AndAlso Math.Min(Height, Width) <= s(1))
        _paper = Papers(If(i < 0, Papers.Length - 1, i))
    End Sub

    Public Sub SetSheets(Sheets As String())
        _sheets = Sheets
    End Sub

    Public Sub SetPrintRange(Range As dsPrintRange_e, ViewName As String, DisplayBoundary As Boolean, X1 As Double, Y1 As Double, X2 As Double, Y2 As Double)
    End Sub

    Public Sub SetStandardScale(Scale As dsStandardPrintScale_e)
    End Sub

    Public Sub SetPrintMargins(Top As Double, Bottom As Double, Left As Double, Right As Double)
    End Sub

    Public Sub PrintOut(Copies As Integer, OutputFile As String)
        If Printer Is Nothing OrElse Not Printer.ToUpper().Contains("PDF") Then Return
        File.WriteAllText(OutputFile, _app.GetActiveDocument().Describe(_sheets) & "Paper: " & _paper & vbLf & "Orientation: " & Orientation.ToString() & vbLf)
    End Sub

End Class

Public Class DocumentExporter

    Private ReadOnly _doc As Document

    Friend Sub New(doc As Document)
        _doc = doc
    End Sub

    Public Sub ExportToPdf(FileName As String, Sheets As String(), Height As Double, Width As Double, ByRef Success As Boolean)
        File.WriteAllText(FileName, _doc.Describe(Sheets))
        Success = True
    End Sub

    Public Function CreateExportSettings() As ExportSettings
        Return New ExportSettings()
    End Function

    Public Function ExportToPdf2(FileName As String, Settings As ExportSettings) As Boolean
        File.WriteAllText(FileName, _doc.Describe(Settings.Sheets))
        Return True
    End Function

End Class

Public Class ExportSettings
    Public Property Sheets As String() = {}
    Public Property EnableLayersInPDFFile As Boolean
    Public Property PrintStyleTable As String

    Public Sub GetAvailablePaperSizes(ByRef PaperSizes As Object)
        PaperSizes = PrintManager.Papers.ToArray()
    End Sub

    Public Sub SetPrintMargins(Top As Double, Bottom As Double, Left As Double, Right As Double)
    End Sub
End Class
