Imports System.Drawing.Printing
Imports PdfPrintingNet

' Print settings of Printing.PrintPdf: the sheet formats a page is matched against, one print job
' per PDF file, and the transfer of the settings to the PDF print engine.
Namespace Printing.PdfPrintSettings

    ''' <summary>
    ''' A sheet format such as DIN A3, in millimetres and inches.
    ''' </summary>
    Public Class SheetFormat
        Public ReadOnly Property Name As String
        Public ReadOnly Property WidthMm As Double
        Public ReadOnly Property HeightMm As Double
        Public ReadOnly Property WidthInch As Double
        Public ReadOnly Property HeightInch As Double

        Public Sub New(name As String, widthMm As Double, heightMm As Double, widthInch As Double, heightInch As Double)
            Me.Name = name
            Me.WidthMm = widthMm
            Me.HeightMm = heightMm
            Me.WidthInch = widthInch
            Me.HeightInch = heightInch
        End Sub

        ''' <summary>
        ''' True when a page of the given size in mm is this format within the tolerance, upright
        ''' or turned.
        ''' </summary>
        Public Function CompareSize(widthMm As Double, heightMm As Double, tolerance As Double) As Boolean
            Return (Math.Abs(widthMm - Me.WidthMm) <= tolerance AndAlso Math.Abs(heightMm - Me.HeightMm) <= tolerance) OrElse
                   (Math.Abs(widthMm - Me.HeightMm) <= tolerance AndAlso Math.Abs(heightMm - Me.WidthMm) <= tolerance)
        End Function
    End Class

    ''' <summary>
    ''' One PDF file to print, with the sheet format found for each page number (from 1).
    ''' </summary>
    Public Class PrintJob
        Public Property Filepath As String
        Public ReadOnly Property PageNumbersAndSheetFormats As New Dictionary(Of Integer, SheetFormat)

        Public Sub New(filepath As String)
            Me.Filepath = filepath
        End Sub
    End Class

    Public Class CommonPrintSettings
        Public Property DuplexType As Duplex = Duplex.Default
        Public Property Collate As Enums.CollateSettings = Enums.CollateSettings.PrinterDefault
        Public Property Scaling As PdfPrint.ScaleTypes = PdfPrint.ScaleTypes.AsPrinted
    End Class

    Public Class PrinterSpecificSettings
        Public Property SelectedPrinterName As String
        Public Property SelectedPaperSource As String
        Public Property PrintInColor As Enums.ColorPrinting
        Public Property Orientation As Enums.PrintOrientation
    End Class

    ''' <summary>
    ''' Hands the settings to the PDF print engine; False when the engine refuses one.
    ''' </summary>
    Public Class QuateTorPrintSettings

        Public Shared Function SetCommonPrintSettings(pdfPrint As PdfPrint, settings As CommonPrintSettings) As Boolean
            Try
                pdfPrint.Duplex = settings.DuplexType
                If settings.Collate <> Enums.CollateSettings.PrinterDefault Then
                    pdfPrint.Collate = settings.Collate = Enums.CollateSettings.Collated
                End If
                pdfPrint.Scale = settings.Scaling
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Shared Function SetPrinterSpecificSettings(pdfPrint As PdfPrint, settings As PrinterSpecificSettings) As Boolean
            Try
                pdfPrint.PrinterName = settings.SelectedPrinterName
                pdfPrint.PaperSource = settings.SelectedPaperSource
                pdfPrint.Color = settings.PrintInColor = Enums.ColorPrinting.Colorprinting
                pdfPrint.IsLandscape = settings.Orientation = Enums.PrintOrientation.Landscape
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Makes the printer the Windows default printer; where there is no Windows spooler
        ''' nothing changes.
        ''' </summary>
        Public Shared Sub SetDefaultPrinter(printerName As String)
            Try
                If Not String.IsNullOrEmpty(printerName) Then WinSetDefaultPrinter(printerName)
            Catch ex As Exception
            End Try
        End Sub

        Private Declare Unicode Function WinSetDefaultPrinter Lib "winspool.drv" Alias "SetDefaultPrinterW" (name As String) As Boolean
    End Class

    Public Class StatusCodeDecoder
        Public Shared Function DecodeStatusCode(status As PdfPrint.Status) As String
            Select Case status
                Case PdfPrint.Status.OK
                    Return "OK"
                Case PdfPrint.Status.FileNotFound
                    Return "PDF file not found"
                Case PdfPrint.Status.PrintError
                    Return "The printer did not accept the job"
                Case Else
                    Return status.ToString
            End Select
        End Function
    End Class

End Namespace

Namespace Printing.PdfPrintSettings.Enums

    Public Enum CollateSettings
        PrinterDefault
        Collated
        Uncollated
    End Enum

    Public Enum ColorPrinting
        Colorprinting
        Monochromeprinting
    End Enum

    Public Enum PrintOrientation
        Portrait
        Landscape
    End Enum

End Namespace
