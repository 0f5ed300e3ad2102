' Exports chosen sheets of the DraftSight document that is active in a stored application instance
' to a PDF file. Run takes the application from a run-context variable and turns the Sheets text
' into name patterns. It matches those patterns against the document's sheets, then renames any
' existing output file to a ".bak" backup before printing. The selector is the constant 3, so only
' the third branch runs: it zooms, measures the sketch bounding box, configures the print manager
' and prints to the output path. Success means the output file exists afterwards. The backup is
' restored on failure or exception and deleted on success.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports QuateTor.Interfaces
<Action("{A35C47CC-2201-48B5-A901-4AFD74173CAD}",
        Name:="Save Draftsight Document as PDF",
        Title:="DraftSight_ExportDSDocToPDF_Title",
        Description:="DraftSight_ExportDSDocToPDF_Description",
        Category:="Global_Category_DraftSightDocument", Position:=4,
        UseTimeout:=True)>
Public Class ExportDraftSightDocumentAsPDF
    Implements IAction

    ''' <inheritdoc cref="CDraftSight" />
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Global_DraftSight_DisplayName")>
    <Description("Global_DraftSight_Description")>
    <DefaultValue("DraftSight")>
    <PropertyOrder(1)>
    <Variable(True)>
    <Required>
    Public Property DraftSight As String = "DraftSight"

    ''' <inheritdoc cref="CDocumentPath" />
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("DraftSight_ExportDSDocToPDF_DocumentPath_DisplayName")>
    <Description("DraftSight_ExportDSDocToPDF_DocumentPath_Description")>
    <PropertyOrder(2)>
    <Variable>
    <Required>
    Public Property DocumentPath As String

    ''' <inheritdoc cref="CAllSheets" />
    <CategoryOrder("Global_Category_Options", 2)>
    <DisplayName("DraftSight_ExportDSDocToPDF_AllSheets_DisplayName")>
    <Description("DraftSight_ExportDSDocToPDF_AllSheets_Description")>
    <DefaultValue(False)>
    <PropertyOrder(1)>
    Public Property AllSheets As Boolean

    ''' <inheritdoc cref="CSheets" />
    <CategoryOrder("Global_Category_Options", 2)>
    <DisplayName("DraftSight_ExportDSDocToPDF_Sheets_DisplayName")>
    <Description("DraftSight_ExportDSDocToPDF_Sheets_Description")>
    <DefaultValue("*")>
    <PropertyOrder(2)>
    <Editor(GetType(System.ComponentModel.Design.MultilineStringEditor),
            GetType(System.Drawing.Design.UITypeEditor))>
    <Variable>
    Public Property Sheets As String = "*"

    ''' <inheritdoc cref="CPlotStyle" />
    <CategoryOrder("Global_Category_Options", 2)>
    <DisplayName("DraftSight_ExportDSDocToPDF_PlotStyle_DisplayName")>
    <Description("DraftSight_ExportDSDocToPDF_PlotStyle_Description")>
    <PropertyOrder(3)>
    <Variable>
    <Required>
    Public Property PlotStyle As String

    ''' <inheritdoc cref="CPaperSize" />
    <CategoryOrder("Global_Category_Options", 2)>
    <DisplayName("DraftSight_ExportDSDocToPDF_PaperSize_DisplayName")>
    <Description("DraftSight_ExportDSDocToPDF_PaperSize_Description")>
    <PropertyOrder(4)>
    <Variable>
    Public Property PaperSize As String

    ''' <summary>
    ''' Validates inputs, collects the sheet names and protects any earlier output file. It then
    ''' prints and decides success by checking for the file; every failure path ends in an
    ''' exception.
    ''' </summary>
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        ' DraftSight holds the name of a variable, not the application itself, so an empty name is
        ' rejected before any lookup.
        If (Me.DraftSight Is Nothing OrElse Me.DraftSight.Length = 0) Then
            Throw New System.ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningDraftSightInVariable, Me.DraftSight))
        End If
        ' The stored object is used as the DraftSight Application; a variable that is missing or
        ' holds nothing is rejected just below.
        Dim drafsightapp As Global.DraftSight.Interop.dsAutomation.Application = context.Variable.Get(Me.DraftSight)
        If (drafsightapp Is Nothing) Then
            Throw New System.ApplicationException(My.Resources.Language.Global_Msg_NoRunningDraftSightInVariable)
        End If
        Dim pdfSheets As New List(Of String)
        Dim userSheets As String = context.Variable.Resolve(Me.Sheets)
        ' An empty Sheets value is an error only when AllSheets is off. With AllSheets on, a
        ' non-empty Sheets value is still parsed but never consulted.
        If (String.IsNullOrEmpty(userSheets) And Me.AllSheets = False) Then
            Throw New System.ApplicationException(My.Resources.Language.DraftSight_ExportDSDocToPDF_Msg_NoSheetsDefined)
        ElseIf (Not String.IsNullOrEmpty(userSheets)) Then
            ' Patterns are split only on CRLF, so lines separated by a bare LF stay in one
            ' pattern. For example "Layout*" CRLF CRLF "Model" gives "Layout*", "" and "Model",
            ' and the empty entry is removed on the next line.
            pdfSheets.AddRange(Split(userSheets, vbCrLf))
            pdfSheets.RemoveAll(Function(s) String.IsNullOrEmpty(s))
        End If
        'Pfad PDF-Ausgabedatei
        Dim pdfPath As String = context.Variable.Resolve(Me.DocumentPath)
        'Die Blätter/Layouts exportiert werden
        Dim ausgabeblätter As New List(Of String)

        ' The sheets come from whatever document is currently active, not from a file path;
        ' DocumentPath here is the PDF output path.
        Dim aktuellesDokument As Global.DraftSight.Interop.dsAutomation.Document = drafsightapp.GetActiveDocument()
        If aktuellesDokument Is Nothing Then Throw New System.ApplicationException(My.Resources.Language.DraftSight_OpenDSDoc_Msg_DocumentCouldNotBeFound)
        aktuellesDokument.ScaleUnit = Global.DraftSight.Interop.dsAutomation.dsScaleUnit_e.dsScaleUnitNoScale
        aktuellesDokument.GetBlockDefinitions()
        '1. aktives Dokument wählen.
        Dim exporterFirst As Global.DraftSight.Interop.dsAutomation.DocumentExporter = aktuellesDokument.GetDocumentExporter()

        ' Each sheet is added either unconditionally (AllSheets) or at the first pattern it
        ' matches with the VB Like operator. Exit For keeps a sheet from being added twice:
        ' "Layout1" against the patterns "Layout*" and "*1" is added once.
        For Each sheet In CType(aktuellesDokument.GetSheets(), Object())
            'entsprechen Namen von exportblätter vergleichen--> ExportPDf mit Blattnamen ! --> auf Gleichheit prüfen
            If (Me.AllSheets) Then
                ausgabeblätter.Add(sheet.Name)
            ElseIf (Me.AllSheets = False) Then
                For Each zu_exportierende_Datei In pdfSheets
                    If (sheet.name Like zu_exportierende_Datei) Then
                        ausgabeblätter.Add(sheet.Name)
                        Exit For
                    End If
                Next
            End If
        Next

        ' When no sheet matched, the action stops here, before the existing output file is
        ' touched.
        If (ausgabeblätter.Count = 0) Then
            Throw New System.ApplicationException(My.Resources.Language.DraftSight_ExportDSDocToPDF_Msg_NoSheetToExport)
        End If

        ' The backup name is the full output path plus ".bak", for example "C:\out\plan.pdf"
        ' becomes "C:\out\plan.pdf.bak". File.Move throws if that name already exists, and the
        ' exception propagates.
        Dim backuPath As String = pdfPath + ".bak"
        Dim pdfExists As Boolean = IO.File.Exists(pdfPath)
        'Wenn PDF vorhanden, umbenennen, wenn erfolgreich löschen
        If (pdfExists) Then
            context.Log(IRunContext.LogLevel.Warn, $"Ausgabedatei {pdfPath} existiert bereits. Sie wird in eine Bak Datei umbenannt und bei erfolgreicher Neuerstellung gelöscht.")
            Try
                IO.File.Move(pdfPath, backuPath)
            Catch ex As Exception
                Throw ex
            End Try
        End If

        'PrintStyle
        Dim PrintStyle As String = context.Variable.Resolve(Me.PlotStyle)
        ' Stays False unless the executed branch sets it, so a branch that never reports success
        ' counts as a failed export.
        Dim successexporterFirst As Boolean
        Try
        Select Case 3
            Case 1
                Dim active_Height As Double
                Dim active_Width As Double
                DrawingBoundary(aktuellesDokument, active_Height, active_Width)
                exporterFirst.ExportToPdf(pdfPath, ausgabeblätter.ToArray(), active_Height, active_Width, successexporterFirst)
            Case 2 'Variante 2
                Dim activeExportSettings As Global.DraftSight.Interop.dsAutomation.ExportSettings = exporterFirst.CreateExportSettings()

                Dim avaiblePaperSizes As Object = Nothing
                activeExportSettings.GetAvailablePaperSizes(avaiblePaperSizes)
                Dim x1PaperSizeBorder As Double
                Dim y1PaperSizeBorder As Double
                Dim x2PaperSizeBorder As Double
                Dim y2PaperSizeBorder As Double

                DrawingBoundary(aktuellesDokument, x1PaperSizeBorder, x2PaperSizeBorder, y1PaperSizeBorder, y2PaperSizeBorder)
                activeExportSettings.SetPrintMargins(20, 50, 80, 120)

                activeExportSettings.Sheets = ausgabeblätter.ToArray()
                activeExportSettings.EnableLayersInPDFFile = True
                Dim avaiblePaperSizes2 As Object = Nothing
                activeExportSettings.GetAvailablePaperSizes(avaiblePaperSizes2)
                activeExportSettings.PrintStyleTable = PrintStyle
                successexporterFirst = exporterFirst.ExportToPdf2(pdfPath, activeExportSettings)
            Case 3 'Variante 3
                ' The zoom is wrapped in short pauses before the bounding box is read.
                Threading.Thread.Sleep(200)
                drafsightapp.Zoom(Global.DraftSight.Interop.dsAutomation.dsZoomRange_e.dsZoomSelection, Nothing, Nothing)
                Threading.Thread.Sleep(200)

                'Zeichnungsausmaße abholen
                Dim minx As Double
                Dim miny As Double
                Dim minz As Double
                Dim maxx As Double
                Dim maxy As Double
                Dim maxz As Double
                ' The sketch bounding box gives the print window and the proportions. For example,
                ' min (0,0) and max (420,297) give a width of 420 and a height of 297.
                aktuellesDokument.GetModel().GetSketchManager().GetBoundingBox(minx, miny, minz, maxx, maxy, maxz)
                Dim active_Height As Double = maxy - miny
                Dim active_Width As Double = maxx - minx

                Dim printManager As Global.DraftSight.Interop.dsAutomation.PrintManager = drafsightapp.GetPrintManager()

                With printManager
                    'set printer for pdf - use "PDF" for DraftSight Premium, but "DraftSight PDF" for DraftSight Standard
                    .Printer = "PDF"
                    'Papiergröße unter Beachtung DIN A0..DIN A4
                    Dim benate_Papiergroesse As String = context.Variable.Resolve(Me.PaperSize)
                    ' With no PaperSize given, DraftSight picks the closest valid size for the
                    ' measured height and width. Otherwise the text is mapped to an ISO A-size
                    ' name by SetPaperSize.
                    If (String.IsNullOrEmpty(benate_Papiergroesse)) Then
                        .SetClosestValidPaperSize(active_Height, active_Width)
                    Else
                        SetPaperSize(printManager, benate_Papiergroesse, context)
                    End If

                    'sets that geometry will not be hidden
                    .HideGeometryOnSheet = False
                    'sets that start of print job, not 'mock' print job 
                    .PrintInBackground = False
                    'no prints in reverse
                    .PrintInverse = False
                    'specify that any empty sheets are printed first
                    .PrintSheetLast = False
                    'use high quality plot.  Use 2 for low quality to speed up print
                    .Quality = 300
                    'when scaling is not selected this specifies that the line weight will be scaled in proportion to the printed geometry
                    .ScaleLineWeight = True
                    'set to use the line weight specified for each layer from the LAYERS command
                    .UseAssignedLineWeight = True
                    'set to use default sheet scales instead of custom (true means user wants user defined scale)
                    .UserScale = False
                    'specify the display style to put views in (3D hidden lines)
                    .ViewDisplayStyle = Global.DraftSight.Interop.dsAutomation.dsViewDisplayStyle_e.dsViewHidden
                    'use the print style specified for each layer in the LAYERS command
                    .UseAssignedPrintStyle = True
                    ' Only the sheets collected above are printed, using the resolved PlotStyle as
                    ' the style table.
                    .SetSheets(ausgabeblätter.ToArray())
                    .StyleTable = PrintStyle
                    ' The print window is exactly the bounding-box rectangle from min (x, y) to
                    ' max (x, y).
                    .SetPrintRange(Global.DraftSight.Interop.dsAutomation.dsPrintRange_e.dsPrintRangeWindow, String.Empty, False, minx, miny, maxx, maxy)
                    'print on center of paper reguardless of print margins
                    .PrintOnCenter = True
                    'enable scale to fit paper size
                    .ScaleToFit = True
                    .SetStandardScale(Global.DraftSight.Interop.dsAutomation.dsStandardPrintScale_e.dsStandardPrintScaleMaxGeometry)
                    'sets the margins
                    .SetPrintMargins(5, 5, 5, 5)
                    ' Wenn Höhe zu Breite kleiner 1, Orientation Landscape
                    If (active_Height / active_Width) < 1 Then
                        .Orientation = Global.DraftSight.Interop.dsAutomation.dsPrintOrientation_e.dsPrintOrientationLandscape
                    Else
                        .Orientation = Global.DraftSight.Interop.dsAutomation.dsPrintOrientation_e.dsPrintOrientationPortrait
                    End If

                    context.Log(IRunContext.LogLevel.Warn, $"Ermittelte Blattgröße: {.PaperSize}")
                    ' Success is judged only by whether the file exists afterwards.
                    .PrintOut(1, pdfPath)
                    'File vorhanden?
                    If (IO.File.Exists(pdfPath)) Then
                        successexporterFirst = True
                    Else
                        successexporterFirst = False
                    End If
                End With
        End Select
        Catch
            ' An exception while exporting puts the earlier PDF back under its original name.
            If (pdfExists) Then
                ' On an exception, any partly written new file is deleted and the backup is moved
                ' back. The original exception is then rethrown.
                If (IO.File.Exists(pdfPath)) Then
                    IO.File.Delete(pdfPath)
                End If
                IO.File.Move(backuPath, pdfPath)
            End If
            Throw
        End Try
        If (pdfExists) Then
            ' When a backup exists, a failed export restores it and throws the export-error
            ' message, while a successful one deletes the backup.
            If (successexporterFirst = False) Then
                'Rename auf Originalnamen
                IO.File.Move(backuPath, pdfPath)
                Throw New System.ApplicationException(My.Resources.Language.DraftSight_ExportDSDocToPDF_Msg_ErrorOccuredDuringExport)
            Else
                IO.File.Delete(backuPath)
            End If
        End If
        ' Reached on failure only when there was no earlier file, because the backup case has
        ' already thrown above.
        If (successexporterFirst = False) Then
            Throw New System.ApplicationException("Fehler bei der PDF-Erstellung")
        End If

    End Sub

    ''' <summary>
    ''' Maps free text to an ISO A0–A4 paper name, assigns it and reads it back. A value that did
    ''' not take effect is logged as an error, and printing continues anyway.
    ''' </summary>
    Private Sub SetPaperSize(printManager As Global.DraftSight.Interop.dsAutomation.PrintManager, paperSize As String, context As IRunContext)

        Dim searchString As String = String.Empty
        ' The cases are tested in order and the first containment wins, so "A10" matches "A1". A
        ' case-insensitive "din a3" becomes "DIN A3" and maps to A3.
        Select Case True
            Case paperSize.ToUpper.Contains("A0")
                searchString = "ISO_A0_(1189.00_x_841.00_MM)"
            Case paperSize.ToUpper.Contains("A1")
                searchString = "ISO_A1_(841.00_x_594.00_MM)"
            Case paperSize.ToUpper.Contains("A2")
                searchString = "ISO_A2_(594.00_x_420.00_MM)"
            Case paperSize.ToUpper.Contains("A3")
                searchString = "ISO_A3_(420.00_x_297.00_MM)"
            Case paperSize.ToUpper.Contains("A4")
                searchString = "ISO_A4_(297.00_x_210.00_MM)"
        End Select
        ' Text containing none of A0–A4 falls back to the A4 name.
        If (String.IsNullOrEmpty(searchString) = True) Then
            searchString = "ISO_A4_(297.00_x_210.00_MM)"
        End If

        printManager.PaperSize = searchString

        ' A read-back value that differs from the assigned name means the print manager did not
        ' accept it.
        If (printManager.PaperSize = searchString) Then

        Else
            context.Log(IRunContext.LogLevel.Error, "Blattgröße konnte nicht gesetzt werden. Überprüfen Sie die Blattgröße. Es wird A4 verwendet.")
        End If
    End Sub

    ''' <summary>
    ''' Reads the lower-left and upper-right command points and returns their differences, ignoring
    ''' the result code. Lower-left (10,20) and upper-right (430,317) give a width of 420 and a
    ''' height of 297.
    ''' </summary>
    Private Sub DrawingBoundary(doc As Global.DraftSight.Interop.dsAutomation.Document, ByRef heigth As Double, ByRef width As Double)
        Dim command_e As Global.DraftSight.Interop.dsAutomation.dsGetCommandOptionResult_e
        Dim x1 As Double
        Dim y1 As Double
        doc.GetCommandOptionPoint2D(Global.DraftSight.Interop.dsAutomation.dsCommandOptionPoint2d_e.dsCmdOptLowerLeft, x1, y1, command_e)

        Dim x2 As Double
        Dim y2 As Double
        doc.GetCommandOptionPoint2D(Global.DraftSight.Interop.dsAutomation.dsCommandOptionPoint2d_e.dsCmdOptUpperRight, x2, y2, command_e)

        width = x2 - x1
        heigth = y2 - y1
    End Sub

    ''' <summary>
    ''' Overload that returns the raw corner coordinates through its by-reference parameters in x1,
    ''' y1, x2, y2 order.
    ''' </summary>
    Private Sub DrawingBoundary(doc As Global.DraftSight.Interop.dsAutomation.Document, ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double)
        Dim command_e As Global.DraftSight.Interop.dsAutomation.dsGetCommandOptionResult_e
        doc.GetCommandOptionPoint2D(Global.DraftSight.Interop.dsAutomation.dsCommandOptionPoint2d_e.dsCmdOptLowerLeft, x1, y1, command_e)
        doc.GetCommandOptionPoint2D(Global.DraftSight.Interop.dsAutomation.dsCommandOptionPoint2d_e.dsCmdOptUpperRight, x2, y2, command_e)
    End Sub
End Class
