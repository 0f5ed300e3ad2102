' Prints every PDF in a chosen folder, sending each page to the printer, paper tray, colour mode
' and orientation set up for its DIN size (A0 to A4). Run checks the folder setting and calls
' Print. Print asks GetPreparedPrintJobs to sort each file's pages by size, and
' CreateTemporaryScaledPdfFiles redraws the matched pages into one temporary PDF per file, resized
' to each format's chosen scaling. Print then walks that copy page by page, applying common
' settings once per file and the format's own printer settings before each single-page print call.
' Setting a format's printer name rebuilds that format's paper source list and resets its chosen
' source, so printer names must be set before paper sources.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.IO
Imports System.Linq
Imports QuateTor.Actions.Intern.Printing.PdfPrintSettings
Imports QuateTor.Actions.Intern.Printing.PdfPrintSettings.Enums
Imports QuateTor.Interfaces
Imports PdfPrintingNet
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports System.Windows.Forms
Imports PdfSharp.Pdf.IO

Namespace Printing

''' <summary>
''' The class keeps five parallel groups of settings, one per format from A0 to A4. The private
''' methods pick a group by matching a SheetFormat's Name against the DinA0 to DinA4 constants, so
''' adding a format means extending every such Select Case.
''' </summary>
<Interfaces.Action("{6E785235-2AA8-4C5D-A856-F541A7192791}", _
    Name:="PrintPdf", _
    Title:="PrintPdf_Title", _
    Description:="PrintPdf_Description", _
    Category:="Print_Category", _
    Position:=5, _
    AllowSubAction:=False _
)> _
Public Class PrintPdf
    Implements IAction

#Region "Constants"
    ''' <summary>
    ''' RefreshPaperSourceList always puts this paper source entry first. Each format starts with it
    ''' and returns to it whenever its printer changes.
    ''' </summary>
    Private Const Standard As String = "Standard"
    ''' <summary>
    ''' These format names are also the SheetFormat names, the Select Case keys and
    ''' PdfSharp.PageSize member names, so GetSelectedScaling can parse them directly.
    ''' </summary>
    Private Const DinA0 As String = "A0"
    Private Const DinA1 As String = "A1"
    Private Const DinA2 As String = "A2"
    Private Const DinA3 As String = "A3"
    Private Const DinA4 As String = "A4"

#End Region


#Region "Events"

    Public Delegate Sub PrinterA0SelectedEventHandler(printerName As String)
    Public Delegate Sub PrinterA1SelectedEventHandler(printerName As String)


    Public Shared Event PrinterA0Selected As PrinterA0SelectedEventHandler
    Public Shared Event PrinterA1Selected As PrinterA1SelectedEventHandler

#End Region


#Region "Members"

    ''' <summary>
    ''' Page sizes of the ISO A series, given in millimetres and in inches. GetPreparedPrintJobs
    ''' tests each page against these in A0-to-A4 order.
    ''' </summary>
    Private ReadOnly _dinA0 As SheetFormat = New SheetFormat(DinA0, 841, 1189, 33.11, 46.81)
    Private ReadOnly _dinA1 As SheetFormat = New SheetFormat(DinA1, 594, 841, 23.39, 33.1)
    Private ReadOnly _dinA2 As SheetFormat = New SheetFormat(DinA2, 420, 594, 16.54, 23.29)
    Private ReadOnly _dinA3 As SheetFormat = New SheetFormat(DinA3, 297, 420, 11.69, 16.54)
    Private ReadOnly _dinA4 As SheetFormat = New SheetFormat(DinA4, 210, 297, 8.27, 11.69)

    ''' <summary>
    ''' The constructor fills this once with the five format names, in A0 to A4 order.
    ''' </summary>
    Private ReadOnly _dinFormats As New List(Of String)
    ''' <summary>
    ''' A snapshot of the printer names known when the action is built; printers added later are not
    ''' listed until a new instance is made.
    ''' </summary>
    Private ReadOnly _installedPrinters As List(Of String)

    ''' <summary>
    ''' Per-format paper source lists. RefreshPaperSourceList refills them in place whenever that
    ''' format's printer name is set.
    ''' </summary>
    Private _a0PaperSources As New List(Of String)
    Private _a1PaperSources As New List(Of String)
    Private _a2PaperSources As New List(Of String)
    Private _a3PaperSources As New List(Of String)
    Private _a4PaperSources As New List(Of String)

    Private _pdfDirectory As String
    Private _pdfPassword As String

    ''' <summary>
    ''' Each format's scaling target, parsed as a PdfSharp.PageSize name. Defaulting to the format's
    ''' own name keeps pages at their detected size.
    ''' </summary>
    Private _a0Scaling As String = DinA0
    Private _a1Scaling As String = DinA1
    Private _a2Scaling As String = DinA2
    Private _a3Scaling As String = DinA3
    Private _a4Scaling As String = DinA4

    ''' <summary>
    ''' The printer chosen per format. GetPrinterSpecificSettings copies it into the settings
    ''' applied before each page of that format.
    ''' </summary>
    Private _a0PrinterName As String
    Private _a1PrinterName As String
    Private _a2PrinterName As String
    Private _a3PrinterName As String
    Private _a4PrinterName As String

    ''' <summary>
    ''' The chosen tray per format, reset to Standard each time the matching printer name changes.
    ''' </summary>
    Private _a0PaperSource As String = Standard
    Private _a1PaperSource As String = Standard
    Private _a2PaperSource As String = Standard
    Private _a3PaperSource As String = Standard
    Private _a4PaperSource As String = Standard

    ''' <summary>
    ''' Colour flags, mapped to Colorprinting or Monochromeprinting in GetPrinterSpecificSettings.
    ''' </summary>
    Private _a0PrintInColor As Boolean = False
    Private _a1PrintInColor As Boolean = False
    Private _a2PrintInColor As Boolean = False
    Private _a3PrintInColor As Boolean = False
    Private _a4PrintInColor As Boolean = False

    ''' <summary>
    ''' Orientation flags handed to the printer settings. They are separate from the page
    ''' orientation that CreateTemporaryScaledPdfFiles sets in the scaled copy.
    ''' </summary>
    Private _a0Landscape As Boolean = False
    Private _a1Landscape As Boolean = False
    Private _a2Landscape As Boolean = False
    Private _a3Landscape As Boolean = False
    Private _a4Landscape As Boolean = False

    Private _cbDefaultCollate As Boolean
    Private _cbCollate As Boolean
    Private _cbDefaultDuplex As String
    Private _rbDuplexHorizontal As String
    Private _rbDuplexVertical As String
    Private _rbDuplexSimplex As String

#End Region


#Region "Properties"

    <Browsable(False)>
    Public ReadOnly Property InstalledPrinters() As List(Of String)
        Get
            Return _installedPrinters
        End Get
    End Property

    <Browsable(False)>
    Public ReadOnly Property DinFormats() As List(Of String)
        Get
            Return _dinFormats
        End Get
    End Property

    <Browsable(False)>
    Public Property A0PaperSources() As List(Of String)
        Get
            Return _a0PaperSources
        End Get
        Set(value As List(Of String))
            _a0PaperSources = value
        End Set
    End Property

    <Browsable(False)>
    Public Property A1PaperSources() As List(Of String)
        Get
            Return _a1PaperSources
        End Get
        Set(value As List(Of String))
            _a1PaperSources = value
        End Set
    End Property

    <Browsable(False)>
    Public Property A2PaperSources() As List(Of String)
        Get
            Return _a2PaperSources
        End Get
        Set(value As List(Of String))
            _a2PaperSources = value
        End Set
    End Property

    <Browsable(False)>
    Public Property A3PaperSources() As List(Of String)
        Get
            Return _a3PaperSources
        End Get
        Set(value As List(Of String))
            _a3PaperSources = value
        End Set
    End Property

    <Browsable(False)>
    Public Property A4PaperSources() As List(Of String)
        Get
            Return _a4PaperSources
        End Get
        Set(value As List(Of String))
            _a4PaperSources = value
        End Set
    End Property

    ''' <summary>
    ''' The folder whose top-level *.pdf files are printed. Run rejects Nothing or an empty value,
    ''' and Print stops with a message if the folder does not exist.
    ''' </summary>
    <Required>
    <Variable(False)>
    <DisplayName("PdfPrint_PdfFile")>
    <Description("PdfPrint_PdfDirectory_Description")>
    <Category("PDF")>
    Public Property PdfDirectory() As String
        Get
            Return _pdfDirectory
        End Get
        Set
            _pdfDirectory = Value
        End Set
    End Property

    ''' <summary>
    ''' Passed to PdfReader.Open for every file in the folder. A file that fails to open for any
    ''' reason, including a wrong password, is reported by its path and skipped.
    ''' </summary>
    <DisplayName("PdfPrint_Password")>
    <Description("PdfPrint_Password_Description")>
    <Category("PDF")>
    Public Property PdfPassword() As String
        Get
            Return _pdfPassword
        End Get
        Set
            _pdfPassword = Value
        End Set
    End Property


    ''' <summary>
    ''' The text must be a PdfSharp.PageSize name; GetSelectedScaling parses it, and pages detected
    ''' as A0 are redrawn at that size in the temporary copy. Example: setting A0Scaling to A3
    ''' shrinks each A0 page onto an A3 sheet before printing.
    ''' </summary>
    <DisplayName("A0 --->")>
    <Description("PdfPrint_Scaling_Description")>
    <Category("PdfPrint_Scaling")>
    <TypeConverter(GetType(ListIndividualTypeConverter))>
    Public Property A0Scaling() As String

        Get
            Return _a0Scaling
        End Get
        Set
            _a0Scaling = Value
        End Set
    End Property

    <DisplayName("A1 --->")>
    <Description("PdfPrint_Scaling_Description")>
    <Category("PdfPrint_Scaling")>
    <TypeConverter(GetType(ListIndividualTypeConverter))>
    Public Property A1Scaling() As String
        Get
            Return _a1Scaling
        End Get
        Set
            _a1Scaling = Value
        End Set
    End Property

    <DisplayName("A2 --->")>
    <Description("PdfPrint_Scaling_Description")>
    <Category("PdfPrint_Scaling")>
    <TypeConverter(GetType(ListIndividualTypeConverter))>
    Public Property A2Scaling() As String
        Get
            Return _a2Scaling
        End Get
        Set
            _a2Scaling = Value
        End Set
    End Property

    <DisplayName("A3 --->")>
    <Description("PdfPrint_Scaling_Description")>
    <Category("PdfPrint_Scaling")>
    <TypeConverter(GetType(ListIndividualTypeConverter))>
    Public Property A3Scaling() As String
        Get
            Return _a3Scaling
        End Get
        Set
            _a3Scaling = Value
        End Set
    End Property


    <DisplayName("A4 --->")>
    <Description("PdfPrint_Scaling_Description")>
    <Category("PdfPrint_Scaling")>
    <TypeConverter(GetType(ListIndividualTypeConverter))>
    Public Property A4Scaling() As String
        Get
            Return _a4Scaling
        End Get
        Set
            _a4Scaling = Value
        End Set
    End Property

    <Required>
    <DisplayName("PdfPrint_Printer")>
    <Description("PdfPrint_Printer_Description")>
    <Category("A0")>
    <TypeConverter(GetType(ListIndividualTypeConverter))>
    Public Property A0PrinterName() As String
        Get
            Return _a0PrinterName
        End Get
        Set(value As String)
            _a0PrinterName = value
            ' Setting a printer clears and refills A0PaperSources and resets A0PaperSource to
            ' Standard. A paper source assigned before the printer name is therefore lost, so
            ' assign printer names first; the A1 to A4 setters behave the same way for their own
            ' lists.
            RefreshPaperSourcesForPrinter(value, DinA0)
        End Set
    End Property

    <Required>
    <DisplayName("PdfPrint_Printer")>
    <Description("PdfPrint_Printer_Description")>
    <Category("A1")>
    <TypeConverter(GetType(ListIndividualTypeConverter))>
    Public Property A1PrinterName() As String
        Get
            Return _a1PrinterName
        End Get
        Set(value As String)
            _a1PrinterName = value
            RefreshPaperSourcesForPrinter(value, DinA1)
        End Set
    End Property

    <Required>
    <DisplayName("PdfPrint_Printer")>
    <Description("PdfPrint_Printer_Description")>
    <Category("A2")>
    <TypeConverter(GetType(ListIndividualTypeConverter))>
    Public Property A2PrinterName() As String
        Get
            Return _a2PrinterName
        End Get
        Set(value As String)
            _a2PrinterName = value
            RefreshPaperSourcesForPrinter(value, DinA2)
        End Set
    End Property

    <Required>
    <DisplayName("PdfPrint_Printer")>
    <Description("PdfPrint_Printer_Description")>
    <Category("A3")>
    <TypeConverter(GetType(ListIndividualTypeConverter))>
    Public Property A3PrinterName() As String
        Get
            Return _a3PrinterName
        End Get
        Set(value As String)
            _a3PrinterName = value
            RefreshPaperSourcesForPrinter(value, DinA3)
        End Set
    End Property


    <Required>
    <DisplayName("PdfPrint_Printer")>
    <Description("PdfPrint_Printer_Description")>
    <Category("A4")>
    <TypeConverter(GetType(ListIndividualTypeConverter))>
    Public Property A4PrinterName() As String
        Get
            Return _a4PrinterName
        End Get
        Set(value As String)
            _a4PrinterName = value
            RefreshPaperSourcesForPrinter(value, DinA4)
        End Set
    End Property

    ''' <summary>
    ''' The chosen tray name, normally one of the entries in A0PaperSources. It is passed on to the
    ''' printer settings as text.
    ''' </summary>
    <DisplayName("PdfPrint_PaperSource")>
    <Description("PdfPrint_PaperSource_Description")>
    <Category("A0")>
    <TypeConverter(GetType(ListIndividualTypeConverter))>
    Public Property A0PaperSource() As String
        Get
            Return _a0PaperSource
        End Get
        Set
            _a0PaperSource = Value
        End Set
    End Property

    <DisplayName("PdfPrint_PaperSource")>
    <Description("PdfPrint_PaperSource_Description")>
    <Category("A1")>
    <TypeConverter(GetType(ListIndividualTypeConverter))>
    Public Property A1PaperSource() As String
        Get
            Return _a1PaperSource
        End Get
        Set
            _a1PaperSource = Value
        End Set
    End Property

    <DisplayName("PdfPrint_PaperSource")>
    <Description("PdfPrint_PaperSource_Description")>
    <Category("A2")>
    <TypeConverter(GetType(ListIndividualTypeConverter))>
    Public Property A2PaperSource() As String
        Get
            Return _a2PaperSource
        End Get
        Set
            _a2PaperSource = Value
        End Set
    End Property

    <DisplayName("PdfPrint_PaperSource")>
    <Description("PdfPrint_PaperSource_Description")>
    <Category("A3")>
    <TypeConverter(GetType(ListIndividualTypeConverter))>
    Public Property A3PaperSource() As String
        Get
            Return _a3PaperSource
        End Get
        Set
            _a3PaperSource = Value
        End Set
    End Property

    <DisplayName("PdfPrint_PaperSource")>
    <Description("PdfPrint_PaperSource_Description")>
    <Category("A4")>
    <TypeConverter(GetType(ListIndividualTypeConverter))>
    Public Property A4PaperSource() As String
        Get
            Return _a4PaperSource
        End Get
        Set
            _a4PaperSource = Value
        End Set
    End Property

    <DisplayName("PdfPrint_ColorPrinting")>
    <Description("PdfPrint_ColorPrinting_Description")>
    <Category("A0")>
    Public Property A0PrintInColor() As Boolean
        Get
            Return _a0PrintInColor
        End Get
        Set
            _a0PrintInColor = Value
        End Set
    End Property

    <DisplayName("PdfPrint_ColorPrinting")>
    <Description("PdfPrint_ColorPrinting_Description")>
    <Category("A1")>
    Public Property A1PrintInColor() As Boolean
        Get
            Return _a1PrintInColor
        End Get
        Set
            _a1PrintInColor = Value
        End Set
    End Property

    <DisplayName("PdfPrint_ColorPrinting")>
    <Description("PdfPrint_ColorPrinting_Description")>
    <Category("A2")>
    Public Property A2PrintInColor() As Boolean
        Get
            Return _a2PrintInColor
        End Get
        Set
            _a2PrintInColor = Value
        End Set
    End Property

    <DisplayName("PdfPrint_ColorPrinting")>
    <Description("PdfPrint_ColorPrinting_Description")>
    <Category("A3")>
    Public Property A3PrintInColor() As Boolean
        Get
            Return _a3PrintInColor
        End Get
        Set
            _a3PrintInColor = Value
        End Set
    End Property

    <DisplayName("PdfPrint_ColorPrinting")>
    <Description("PdfPrint_ColorPrinting_Description")>
    <Category("A4")>
    Public Property A4PrintInColor() As Boolean
        Get
            Return _a4PrintInColor
        End Get
        Set
            _a4PrintInColor = Value
        End Set
    End Property

    <DisplayName("PdfPrint_Landscape")>
    <Description("PdfPrint_Landscape_Description")>
    <Category("A0")>
    Public Property A0Landscape() As Boolean
        Get
            Return _a0Landscape
        End Get
        Set
            _a0Landscape = Value
        End Set
    End Property

    <DisplayName("PdfPrint_Landscape")>
    <Description("PdfPrint_Landscape_Description")>
    <Category("A1")>
    Public Property A1Landscape() As Boolean
        Get
            Return _a1Landscape
        End Get
        Set
            _a1Landscape = Value
        End Set
    End Property

    <DisplayName("PdfPrint_Landscape")>
    <Description("PdfPrint_Landscape_Description")>
    <Category("A2")>
    Public Property A2Landscape() As Boolean
        Get
            Return _a2Landscape
        End Get
        Set
            _a2Landscape = Value
        End Set
    End Property

    <DisplayName("PdfPrint_Landscape")>
    <Description("PdfPrint_Landscape_Description")>
    <Category("A3")>
    Public Property A3Landscape() As Boolean
        Get
            Return _a3Landscape
        End Get
        Set
            _a3Landscape = Value
        End Set
    End Property

    <DisplayName("PdfPrint_Landscape")>
    <Description("PdfPrint_Landscape_Description")>
    <Category("A4")>
    Public Property A4Landscape() As Boolean
        Get
            Return _a4Landscape
        End Get
        Set
            _a4Landscape = Value
        End Set
    End Property

    <Browsable(False)>
    Public Property CbDefaultCollate() As Boolean
        Get
            Return _cbDefaultCollate
        End Get
        Set
            _cbDefaultCollate = Value
        End Set
    End Property

    <Browsable(False)>
    Public Property CbCollate() As Boolean
        Get
            Return _cbCollate
        End Get
        Set
            _cbCollate = Value
        End Set
    End Property

    <Browsable(False)>
    Public Property CbDefaultDuplex() As String
        Get
            Return _cbDefaultDuplex
        End Get
        Set
            _cbDefaultDuplex = Value
        End Set
    End Property

    <Browsable(False)>
    Public Property RbDuplexHorizontal() As String
        Get
            Return _rbDuplexHorizontal
        End Get
        Set
            _rbDuplexHorizontal = Value
        End Set
    End Property

    <Browsable(False)>
    Public Property RbDuplexVertical() As String
        Get
            Return _rbDuplexVertical
        End Get
        Set
            _rbDuplexVertical = Value
        End Set
    End Property

    <Browsable(False)>
    Public Property RbDuplexSimplex() As String
        Get
            Return _rbDuplexSimplex
        End Get
        Set
            _rbDuplexSimplex = Value
        End Set
    End Property

#End Region

#Region "CTor"

    Public Sub New()
        ' DinFormats is read-only, so the list is filled in place rather than replaced.
        Me.DinFormats.AddRange(New List(Of String) From {DinA0, DinA1, DinA2, DinA3, DinA4})

        ' PrinterSettings.InstalledPrinters is a non-generic StringCollection, hence Cast(Of
        ' Object) before converting each entry to String.
        _installedPrinters =
            System.Drawing.Printing.PrinterSettings.InstalledPrinters _
                .Cast(Of Object)() _
                .Select(Function(printers) CStr(printers)) _
                .ToList()

    End Sub

#End Region

#Region "Public Methods"

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        ' An unset folder is treated as a configuration error and thrown. A folder that is set but
        ' missing is only reported by Print in a message box.
        If Me._pdfDirectory Is Nothing OrElse Me._pdfDirectory.Length = 0 Then
            Throw New ApplicationException("PrintPdf Error")
        End If

        Print()
    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Builds the scaled print jobs, prints them with one call per page, and shows a single summary
    ''' message at the end.
    ''' </summary>
    Private Sub Print()
        ' PDF prüfen
        If Not Directory.Exists(PdfDirectory) Then
            MessageBox.Show("Foldername not set", "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            Return
        End If

        ' Every file is opened, measured and copied to a temporary scaled PDF before the first
        ' page is printed.
        Dim printJobs As List(Of PrintJob) = GetPreparedPrintJobs()
        Dim resultStatus As PdfPrint.Status
        Dim resultStatusList As List(Of PdfPrint.Status) = New List(Of PdfPrint.Status)

        ' Drucken
        For Each printjob In printJobs
            ' A fresh PdfPrint per file means each file starts without settings left over from the
            ' previous one.
            Dim pdfPrint = New PdfPrint("TestCompany", "")
            ' The logging settings are read from the ini file again for each file.
            SetLoggingFromIni(pdfPrint)

            ' If the common settings cannot be applied, the whole file is skipped and no status is
            ' recorded, so it does not count as a failure in the summary.
            If Not QuateTorPrintSettings.SetCommonPrintSettings(pdfPrint, GetCommonPrintSettings()) Then
                Continue For
            End If

            ' The 1-based position of the current page in the scaled copy, which differs from the
            ' dictionary key, the page number in the source file. Example: if source pages 2 and 5
            ' matched, they print as pages 1 and 2 of the copy.
            Dim pageInScaledFile As Integer = 0
            For Each pageNumberAndSheetFormat In printjob.PageNumbersAndSheetFormats
                pageInScaledFile += 1
                Dim allSettingsSuccessfullySet As Boolean
                ' Printer settings are looked up and applied again before every page, even when
                ' consecutive pages share a format.
                Select Case pageNumberAndSheetFormat.Value.Name
                    Case DinA0
                        allSettingsSuccessfullySet =
                            QuateTorPrintSettings.SetPrinterSpecificSettings(pdfPrint, GetPrinterSpecificSettings(DinA0))
                    Case DinA1
                        allSettingsSuccessfullySet =
                            QuateTorPrintSettings.SetPrinterSpecificSettings(pdfPrint, GetPrinterSpecificSettings(DinA1))
                    Case DinA2
                        allSettingsSuccessfullySet =
                            QuateTorPrintSettings.SetPrinterSpecificSettings(pdfPrint, GetPrinterSpecificSettings(DinA2))
                    Case DinA3
                        allSettingsSuccessfullySet =
                            QuateTorPrintSettings.SetPrinterSpecificSettings(pdfPrint, GetPrinterSpecificSettings(DinA3))
                    Case DinA4
                        allSettingsSuccessfullySet =
                            QuateTorPrintSettings.SetPrinterSpecificSettings(pdfPrint, GetPrinterSpecificSettings(DinA4))
                End Select
                ' A page whose printer settings fail is skipped without a status entry.
                If allSettingsSuccessfullySet Then
                    ' One Print call per page, so each page can go to the printer and tray of its
                    ' own format. The scaled copy holds only the matched pages, in this order.
                    pdfPrint.Pages = pageInScaledFile.ToString()
                    resultStatus = pdfPrint.Print(printjob.Filepath, "")
                    resultStatusList.Add(resultStatus)
                End If
            Next
        Next


        ' Ergebnisse prüfen
        If resultStatusList.All(Function(result) result = PdfPrint.Status.OK) Then
            ' With no recorded statuses, for example an empty folder or every page skipped, All
            ' returns True and success is reported.
            MessageBox.Show("All Done successfully.")
        Else
            ' The message decodes resultStatus, which holds the status of the most recent Print
            ' call.
            MessageBox.Show("Error. " + StatusCodeDecoder.DecodeStatusCode(resultStatus))
        End If
    End Sub

    ''' <summary>
    ''' Reads LOGFILE= and LOGLEVEL= lines from testform.ini in the current working directory. If
    ''' the file is missing, the PdfPrint logging properties are left untouched.
    ''' </summary>
    Private Sub SetLoggingFromIni(pdfPrint As PdfPrint)
        Dim logfile As String = ""
        Dim loglevel As Integer = 0

        If File.Exists("testform.ini") Then
            Dim lines = File.ReadAllLines("testform.ini")
            ' Lines are scanned in order, so a later LOGFILE or LOGLEVEL line overrides an earlier
            ' one.
            For Each line In lines
                If line.StartsWith("LOGFILE=") Then
                    ' The file value is kept as written, without the trimming applied to the
                    ' level.
                    logfile = line.Replace("LOGFILE=", "")
                End If
                If line.StartsWith("LOGLEVEL=") Then

                    Try
                        ' Example: "LOGLEVEL= 3 " trims to "3" and gives 3. A non-numeric value is
                        ' ignored, and the previous level, initially 0, is kept.
                        loglevel = Integer.Parse(line.Replace("LOGLEVEL=", "").Trim())
                    Catch ex As Exception
                    End Try


                End If

            Next

            ' Both values are assigned whenever the file exists, even if it lacked the matching
            ' lines, so the initial values set above are applied then.
            pdfPrint.LogFile = logfile
            pdfPrint.LogLevel = loglevel

        End If
    End Sub

    ''' <summary>
    ''' Builds one PrintJob per readable PDF, mapping each 1-based source page number to the first
    ''' format whose CompareSize accepts the page. It then replaces each job's file with a scaled
    ''' temporary copy.
    ''' </summary>
    Private Function GetPreparedPrintJobs() As List(Of PrintJob)
        ' Only PDFs directly in the folder are taken; subfolders are not searched.
        Dim files = Directory.GetFiles(PdfDirectory, "*.pdf", SearchOption.TopDirectoryOnly)
        Dim tempPrintJobs = New List(Of PrintJob)()

        For Each pdfFile In files
            Dim currentPrintJob = New PrintJob(pdfFile)


            Dim pdfDoc As PdfSharp.Pdf.PdfDocument
            Try
                ' ReadOnly mode is enough because pages are only measured here; the copy is built
                ' later from the file path.
                pdfDoc = PdfReader.Open(pdfFile, PdfPassword, PdfDocumentOpenMode.ReadOnly)
            Catch ex As Exception
                ' The message shows only the path, and the file gets no PrintJob at all.
                MessageBox.Show(pdfFile)
                Continue For
            End Try

            Dim pdfPages As PdfPages = pdfDoc.Pages
            ' i is zero-based, while the stored keys are 1-based page numbers, matching the
            ' XPdfForm.PageNumber used later.
            For i = 0 To pdfPages.Count - 1
                Dim pdfPage As PdfPage = pdfPages(i)

                ' Formats are tried from A0 down to A4 with a tolerance argument of 30, and the
                ' first match wins. A page that matches none is left out of the job and is never
                ' printed.
                If _dinA0.CompareSize(pdfPage.Width.Millimeter, pdfPage.Height.Millimeter, 30) Then
                    currentPrintJob.PageNumbersAndSheetFormats.Add(i + 1, _dinA0)
                    Continue For
                End If

                If _dinA1.CompareSize(pdfPage.Width.Millimeter, pdfPage.Height.Millimeter, 30) Then
                    currentPrintJob.PageNumbersAndSheetFormats.Add(i + 1, _dinA1)
                    Continue For
                End If

                If _dinA2.CompareSize(pdfPage.Width.Millimeter, pdfPage.Height.Millimeter, 30) Then
                    currentPrintJob.PageNumbersAndSheetFormats.Add(i + 1, _dinA2)
                    Continue For
                End If

                If _dinA3.CompareSize(pdfPage.Width.Millimeter, pdfPage.Height.Millimeter, 30) Then
                    currentPrintJob.PageNumbersAndSheetFormats.Add(i + 1, _dinA3)
                    Continue For
                End If

                If _dinA4.CompareSize(pdfPage.Width.Millimeter, pdfPage.Height.Millimeter, 30) Then
                    currentPrintJob.PageNumbersAndSheetFormats.Add(i + 1, _dinA4)
                    Continue For
                End If
            Next

            ' A file whose pages all fail to match still gets a job, with an empty page map.
            tempPrintJobs.Add(currentPrintJob)
        Next

        ' This must run after all pages are classified, because the copies contain only classified
        ' pages and the job paths are rewritten to point at them.
        CreateTemporaryScaledPdfFiles(tempPrintJobs)
        Return tempPrintJobs
    End Function

    ''' <summary>
    ''' For each job, draws every classified source page onto a new page sized by that format's
    ''' scaling choice. It saves the result in the temp folder and points the job's Filepath at it.
    ''' </summary>
    Private Sub CreateTemporaryScaledPdfFiles(tempPrintJobs As List(Of PrintJob))
        For Each printjob In tempPrintJobs
            ' The whole source file is opened once as a form, and changing PageNumber selects
            ' which source page the next DrawImage renders.
            Dim pdfSharpPrintVersion = XPdfForm.FromFile(printjob.Filepath)
            Dim tempPdfFile As New PdfSharp.Pdf.PdfDocument()
            tempPdfFile.Options.ColorMode = PdfColorMode.Rgb
            tempPdfFile.Options.CompressContentStreams = True

            For Each pageNumberAndSheetFormat In printjob.PageNumbersAndSheetFormats
                ' The page has to be selected here, before DrawImage below.
                pdfSharpPrintVersion.PageNumber = pageNumberAndSheetFormat.Key
                ' Pages are appended in dictionary order, which is the order Print counts with
                ' pageInScaledFile.
                Dim page = tempPdfFile.Pages.Add()
                ' Setting the size makes the page portrait, so the orientation follows it: A4 pages
                ' stay portrait, every other format is turned to landscape.
                Select Case pageNumberAndSheetFormat.Value.Name
                    Case DinA0
                        page.Size = GetSelectedScaling(DinA0)
                    Case DinA1
                        page.Size = GetSelectedScaling(DinA1)
                    Case DinA2
                        page.Size = GetSelectedScaling(DinA2)
                    Case DinA3
                        page.Size = GetSelectedScaling(DinA3)
                    Case DinA4
                        page.Size = GetSelectedScaling(DinA4)
                End Select
                ' The orientation is set after the size, because assigning the size resets it.
                page.Orientation = If(pageNumberAndSheetFormat.Value.Name = DinA4, PageOrientation.Portrait, PageOrientation.Landscape)

                Dim current As XGraphics = XGraphics.FromPdfPage(page)
                ' The rectangle spans the whole page as sized and oriented above, so DrawImage
                ' stretches or shrinks the source page to fill it. Example: an A0 page scaled to
                ' A3 is drawn over the A3 page's full area.
                Dim currentRect = New XRect(0, 0, page.Width, page.Height)
                current.DrawImage(pdfSharpPrintVersion, currentRect)
            Next

            ' The name comes from the source file name, so running again replaces the earlier copy
            ' of the same file. Files in one folder have distinct names, so their copies do not
            ' collide.
            Dim tempFile As String = Path.Combine(Path.GetTempPath(),
                                                  $"QuateTorScaledPdf_{Path.GetFileNameWithoutExtension(printjob.Filepath)}.pdf")
            If File.Exists(tempFile) Then
                File.Delete(tempFile)
            End If

            tempPdfFile.Save(tempFile)
            ' Both documents are disposed before the next job; only the path to the saved copy is
            ' kept.
            pdfSharpPrintVersion.Dispose()
            tempPdfFile.Dispose()
            ' From here on, Print sees only the temporary copy, not the original file.
            printjob.Filepath = tempFile
        Next
    End Sub

    ''' <summary>
    ''' Parses the chosen scaling text as a PdfSharp.PageSize name. For an unrecognised name or
    ''' format, size keeps the enum's default value.
    ''' </summary>
    Private Function GetSelectedScaling(sheetFormat As String) As PdfSharp.PageSize
        Dim size As PdfSharp.PageSize
        Select Case sheetFormat
            Case DinA0
                [Enum].TryParse(A0Scaling, size)
            Case DinA1
                [Enum].TryParse(A1Scaling, size)
            Case DinA2
                [Enum].TryParse(A2Scaling, size)
            Case DinA3
                [Enum].TryParse(A3Scaling, size)
            Case DinA4
                [Enum].TryParse(A4Scaling, size)
        End Select

        Return size
    End Function

    ''' <summary>
    ''' Builds the same fixed common settings for every file: default duplex, printer-default
    ''' collation and AsPrinted scaling, with page sizes already fixed in the scaled copy.
    ''' </summary>
    Private Function GetCommonPrintSettings() As CommonPrintSettings
        Return New CommonPrintSettings() With {
            .DuplexType = Duplex.Default,
            .Collate = CollateSettings.PrinterDefault,
            .Scaling = PdfPrint.ScaleTypes.AsPrinted
        }
    End Function

    ''' <summary>
    ''' Copies one format's printer, tray, colour and orientation properties into a new settings
    ''' object. An unknown format name returns the object with none of these fields set.
    ''' </summary>
    Private Function GetPrinterSpecificSettings(printerType As String) As PrinterSpecificSettings
        Dim printerSpecificSettings = New PrinterSpecificSettings()

        Select Case printerType
            Case DinA0
                printerSpecificSettings.SelectedPrinterName = A0PrinterName
                printerSpecificSettings.SelectedPaperSource = A0PaperSource
                printerSpecificSettings.PrintInColor = If(A0PrintInColor, ColorPrinting.Colorprinting, ColorPrinting.Monochromeprinting)
                printerSpecificSettings.Orientation = If(A0Landscape, PrintOrientation.Landscape, PrintOrientation.Portrait)
            Case DinA1
                printerSpecificSettings.SelectedPrinterName = A1PrinterName
                printerSpecificSettings.SelectedPaperSource = A1PaperSource
                printerSpecificSettings.PrintInColor = If(A1PrintInColor, ColorPrinting.Colorprinting, ColorPrinting.Monochromeprinting)
                printerSpecificSettings.Orientation = If(A1Landscape, PrintOrientation.Landscape, PrintOrientation.Portrait)
            Case DinA2
                printerSpecificSettings.SelectedPrinterName = A2PrinterName
                printerSpecificSettings.SelectedPaperSource = A2PaperSource
                printerSpecificSettings.PrintInColor = If(A2PrintInColor, ColorPrinting.Colorprinting, ColorPrinting.Monochromeprinting)
                printerSpecificSettings.Orientation = If(A2Landscape, PrintOrientation.Landscape, PrintOrientation.Portrait)
            Case DinA3
                printerSpecificSettings.SelectedPrinterName = A3PrinterName
                printerSpecificSettings.SelectedPaperSource = A3PaperSource
                printerSpecificSettings.PrintInColor = If(A3PrintInColor, ColorPrinting.Colorprinting, ColorPrinting.Monochromeprinting)
                printerSpecificSettings.Orientation = If(A3Landscape, PrintOrientation.Landscape, PrintOrientation.Portrait)
            Case DinA4
                printerSpecificSettings.SelectedPrinterName = A4PrinterName
                printerSpecificSettings.SelectedPaperSource = A4PaperSource
                printerSpecificSettings.PrintInColor = If(A4PrintInColor, ColorPrinting.Colorprinting, ColorPrinting.Monochromeprinting)
                printerSpecificSettings.Orientation = If(A4Landscape, PrintOrientation.Landscape, PrintOrientation.Portrait)
        End Select

        Return printerSpecificSettings
    End Function

    ''' <summary>
    ''' Called from each printer-name setter to rebuild that format's tray list from the printer's
    ''' PaperSources and reset its chosen tray to Standard.
    ''' </summary>
    Private Sub RefreshPaperSourcesForPrinter(printerName As String, dinFormat As String)
        Dim printerSettings = New PrinterSettings() With {
            .PrinterName = printerName
        }

        ' The printer name is handed to SetDefaultPrinter on every printer selection, before the
        ' tray list is read.
        Call QuateTorPrintSettings.SetDefaultPrinter(printerSettings.PrinterName)
        Select Case dinFormat
            Case DinA0

                A0PaperSource = Standard
                RefreshPaperSourceList(A0PaperSources, printerSettings)
                Exit Select
            Case DinA1

                A1PaperSource = Standard
                RefreshPaperSourceList(A1PaperSources, printerSettings)
                Exit Select
            Case DinA2

                A2PaperSource = Standard
                RefreshPaperSourceList(A2PaperSources, printerSettings)
                Exit Select
            Case DinA3

                A3PaperSource = Standard
                RefreshPaperSourceList(A3PaperSources, printerSettings)
                Exit Select
            Case DinA4

                A4PaperSource = Standard
                RefreshPaperSourceList(A4PaperSources, printerSettings)
                Exit Select
        End Select
    End Sub

    ''' <summary>
    ''' Refills the list in place, so the list object exposed by the matching property stays the
    ''' same instance.
    ''' </summary>
    Private Shared Sub RefreshPaperSourceList(paperSourceList As List(Of String),
                                              printerSettings As PrinterSettings)
        paperSourceList.Clear()
        ' Standard is always the first entry. If the printer reports no paper sources, the list
        ' holds only Standard.
        paperSourceList.Add(Standard)
        If printerSettings.PaperSources.Count >= 1 Then
            For Each paperSource As Object In printerSettings.PaperSources
                ' Each paper source is listed by its ToString text, which is the text later stored
                ' as the chosen tray.
                paperSourceList.Add(paperSource.ToString())
            Next
            paperSourceList.IndexOf(printerSettings.DefaultPageSettings.PaperSource.ToString())
        End If
    End Sub

#End Region
End Class
End Namespace
