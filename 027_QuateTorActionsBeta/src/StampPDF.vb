' Stamps every page of a source PDF with the mask PDF page of the same paper size, then writes the
' stamped pages out as one PDF at the target path. Run creates a private temporary directory,
' bursts the mask into single pages and indexes them by a DIN size name. It then bursts the
' source, stamps each source page with the matching mask page, merges the results and copies the
' merged file to the target. Splitting, stamping and merging run the external pdftk.exe, and page
' sizes are read with PDF Clown. The helpers depend on _context and TmpDir, which only Run sets,
' and the temporary directory is deleted when Run ends.
Imports System.ComponentModel
Imports System.IO
Imports QuateTor.Interfaces

<Action("{95CD4512-196A-4A82-9512-8924D5B13C20}",
        Name:="Stamp PDF",
        Title:="StampPDF_Title",
        Description:="StampPDF_Description",
        Category:="Beta\PDF",
        Position:=1,
        UseTimeout:=True)>
Public Class StampPDF
  Implements IAction


  Dim _sourcePDF As String
  Dim _targetPDF As String
  Dim _stampPDF As String
  ''' <summary>
  ''' Kept so the helper functions can log; it is assigned at the start of Run, before any helper is
  ''' called.
  ''' </summary>
  Dim _context As IRunContext


  ''' <summary>
  ''' Working directory for one Run: burst pages, stamped pages and the merged file all live here
  ''' until the Finally block removes it.
  ''' </summary>
  Private Property TmpDir As String = String.Empty


  <Category("Global_Category_Input")>
  <DisplayName("PropertyActions_SourcePDF_DisplayName")>
  <Description("PropertyActions_SourcePDF_Description")>
  <Variable(False)>
  <Required>
  Public Property SourcePDF As String
    Get
      Return _sourcePDF
    End Get
    Set(value As String)
      _sourcePDF = value
    End Set
  End Property

  <Category("Global_Category_Input")>
  <DisplayName("PropertyActions_StampPDF_DisplayName")>
  <Description("PropertyActions_StampPDF_Description")>
  <Variable(False)>
  <Required>
  Public Property MaskPDF As String
    Get
      Return _stampPDF
    End Get
    Set(value As String)
      _stampPDF = value
    End Set
  End Property

  <Category("Global_Category_Input")>
  <DisplayName("PropertyActions_TargetPDF_DisplayName")>
  <Description("PropertyActions_TargetPDF_Description")>
  <Variable(False)>
  <Required>
  Public Property TargetPdf As String
    Get
      Return _targetPDF
    End Get
    Set(value As String)
      _targetPDF = value
    End Set
  End Property

  <Category("Global_Category_Options")>
  <DisplayName("StampPDF_Property_StampPosition_DisplayName")> _
  <Description("StampPDF_Property_StampPosition_Description")>
  <DefaultValue(0)> _
  Public Property Position As StampPosition

  ''' <summary>
  ''' Overlayed puts the mask on top of the source page; Underlayed puts the source page on top of
  ''' the mask.
  ''' </summary>
  Public Enum StampPosition
    <Description("StampPDF_StampPosition_Enum_Overlayed")> Overlayed = 0
    <Description("StampPDF_StampPosition_Enum_Underlayed")> Underlayed = 1
  End Enum

  Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

    Try


      ' The directory must exist before CutPDFintoPages runs, since pdftk writes the burst pages
      ' into it.
      TmpDir = GetTemporaryDirectory

      _context = context

      ' Resolve variables
      Dim SourcePDF As String = context.PathCompletion(_context.Variable.Resolve(Me.SourcePDF))
      Dim TargetPDFPath As String = context.PathCompletion(_context.Variable.Resolve(Me.TargetPdf))
      Dim MaskPDF As String = context.PathCompletion(_context.Variable.Resolve(Me.MaskPDF))

      '1 PDF in einzelseiten klöppeln
      Dim MaskPDFArray As String() = Nothing
      Dim MaskPDFDINList As New Hashtable
      Call CutPDFintoPages(MaskPDF, MaskPDFArray)

      Dim DinFormat As String
      'Maskenformate auflisten
      For Each MaskPDF_Page As String In MaskPDFArray

        DinFormat = ""
        Call GetDinFormatFromPDF(MaskPDF_Page, DinFormat)

        ' The table maps a size name such as "A4" or "A4 quer" to the mask page of that size.
        ' Hashtable.Add throws on a duplicate key, so the mask may hold at most one page per size.
        ' A page whose size is not recognised leaves DinFormat empty and is stored under the empty
        ' string.
        MaskPDFDINList.Add(DinFormat, MaskPDF_Page)

      Next

      '2 PDF in einzelseiten klöppeln
      Dim SourcePDFArray As String() = Nothing
      ' Bursting into the same directory works because the mask pages were already renamed after
      ' the mask file, so the generic burst prefix now matches only the source pages.
      Call CutPDFintoPages(SourcePDF, SourcePDFArray)

      '3 Seiten je nach format überlappen
      Dim strTmpFileName As String
      Dim strTmpPDFFilesPrefix As String

      Dim SourcePDFPage As String
      ' The timestamped prefix separates the stamped pages from the burst pages in TmpDir, so the
      ' later GetFiles call picks up only stamped output.
      strTmpPDFFilesPrefix = "QuateTorTempPDF_" & Date.Now.ToString("yyyyMMddHHmmss") & "_"
      For cnt As Int32 = 0 To UBound(SourcePDFArray)
        DinFormat = ""
        SourcePDFPage = SourcePDFArray(cnt)
        Call GetDinFormatFromPDF(SourcePDFPage, DinFormat)

        ' The five-digit zero-padded counter makes alphabetical order equal page order. Index 2
        ' becomes "..._00002.pdf" and sorts before index 10, "..._00010.pdf", which without
        ' padding would come first.
        strTmpFileName = System.IO.Path.Combine(TmpDir, strTmpPDFFilesPrefix & cnt.ToString("00000") & ".pdf")

        ' The mask page is looked up by the size name of this source page, so an A3 source page is
        ' stamped with the A3 mask page.
        If Not Me.StampPDF(SourcePDFPage, CStr(MaskPDFDINList(DinFormat)), strTmpFileName, Me.Position) Then
          Throw New Exception("Fehler: MaskPDF gab FALSE zurück.")
        End If
      Next

      '4 eine PDF wieder generieren

      Dim PDFPageFiles As String() = Directory.GetFiles(TmpDir, strTmpPDFFilesPrefix & "*.pdf")
      ' Sorting matters because MergePdFs concatenates the files in array order.
      Array.Sort(PDFPageFiles)
      ' Merging inside TmpDir and then copying with overwrite means an existing target file is
      ' replaced only after the merge has succeeded.
      Dim saveName As String = Path.Combine(TmpDir, Path.GetFileName(TargetPDFPath))
      If Not MergePdFs(PDFPageFiles, saveName) Then
        Throw New Exception("Fehler: MergePDFs gab FALSE zurück.")
      End If


      File.Copy(saveName, TargetPDFPath, True)

    Catch ex As Exception
      _context.Log(IRunContext.LogLevel.Errors, System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message)
      ' Any failure is logged and rethrown as an ApplicationException that carries only the
      ' original message.
      Throw New ApplicationException(ex.Message)
    Finally
      If Not String.IsNullOrEmpty(TmpDir) AndAlso Directory.Exists(TmpDir) Then
        Try
          ' Cleanup errors are ignored so that they cannot replace the exception thrown from the
          ' Try block.
          Directory.Delete(TmpDir, True)
        Catch
        End Try
      End If
    End Try

  End Sub


  Function StampPDF(OriginalPDFFile As String, StampPDFFile As String, OutputPDFFile As String, position As StampPosition) As Boolean
    _context.Log(IRunContext.LogLevel.Minor, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & "Start")
    Dim strArgumentos As String = String.Empty
    Try
      ' https://www.pdflabs.com/docs/pdftk-cli-examples/

      'pdftk <input PDF file> stamp <stamp PDF file> output <ouput PDF file>    using a “watermark" PDF file:
      'pdftk input.pdf stamp stamp.pdf output output.pdf
      If position = StampPosition.Overlayed Then
        ' pdftk's stamp operation places the stamp file over the input file, so swapping the two
        ' paths in the Underlayed case puts the source page over the mask.
        strArgumentos = """" & OriginalPDFFile & """ stamp """ & StampPDFFile & """ output """ & OutputPDFFile & """"
      ElseIf position = StampPosition.Underlayed Then
        strArgumentos = """" & StampPDFFile & """ stamp """ & OriginalPDFFile & """ output """ & OutputPDFFile & """"
      End If
      If Not StartPdftk(strArgumentos) Then
        Throw New Exception("Fehler: StartPDFTK gab FALSE zurück.")
      End If
      ' StartPdftk does not look at pdftk's exit code, so the presence of the output file is what
      ' shows that stamping worked.
      If Not File.Exists(OutputPDFFile) Then
        Throw New Exception("Fehler: Ausgabedatei nicht vorhanden.")
      End If
    Catch ex As Exception
      _context.Log(IRunContext.LogLevel.Errors, ex.Message)
      Return False
    End Try
    _context.Log(IRunContext.LogLevel.Minor, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & "Ende")
    Return True
  End Function

  Private Function GetTemporaryDirectory() As String
    Dim tempDirectory = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Directory.CreateDirectory(tempDirectory)
    Return tempDirectory
  End Function

  Private Function StartPdftk(parameter As String) As Boolean
    Dim Argumentos = parameter
    Try
      Dim PDFTKProzess As Process = New Process()
      ' pdftk.exe is expected in the same folder as the assembly that defines IRunContext.
      PDFTKProzess.StartInfo.FileName = Path.Combine(Path.GetDirectoryName(GetType(IRunContext).Assembly.Location), "pdftk.exe")
      ' dont_ask stops pdftk from waiting for console input, such as a prompt before overwriting,
      ' which would otherwise block WaitForExit behind the hidden window.
      PDFTKProzess.StartInfo.Arguments = Argumentos & " dont_ask"
      PDFTKProzess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
      _context.Log(IRunContext.LogLevel.Minor, "PDFTK" & " - " & "Start")
      _context.Log(IRunContext.LogLevel.Minor, "PDFTK - Parameter: " & Argumentos)

      PDFTKProzess.Start()
      ' The call blocks until pdftk finishes. Only a failure to start or to wait returns False,
      ' not a failing pdftk run.
      PDFTKProzess.WaitForExit()
      PDFTKProzess.Close()
      _context.Log(IRunContext.LogLevel.Minor, "PDFTK" & " - " & "Ende")
    Catch ex As Exception
      _context.Log(IRunContext.LogLevel.Minor, ex.Message)
      Return False
    End Try
    _context.Log(IRunContext.LogLevel.Minor, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & "Ende")
    Return True
  End Function

  Function MergePdFs(originalPdfFiles As String(), outputPdfFilePath As String) As Boolean

    _context.Log(IRunContext.LogLevel.Minor, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & "Start")

    Dim strArgumentos As String = ""

    Try

      For Each PDFFile As String In originalPdfFiles
        ' Each path is quoted and followed by a space, so two pages give "a.pdf" "b.pdf" cat
        ' output "out.pdf", and pdftk joins them in that order.
        strArgumentos = strArgumentos & """" & PDFFile & """ "
      Next
      strArgumentos = strArgumentos & "cat output """ & outputPdfFilePath & """"

      If Not StartPdftk(strArgumentos) Then
        Throw New ApplicationException("Fehler: StartPDFTK gab FALSE zurück.")
      End If

      ' The output file is checked here too, because StartPdftk does not report pdftk errors.
      If Not File.Exists(outputPdfFilePath) Then
        Throw New Exception("Fehler: Ausgabedatei nicht vorhanden.")
      End If

    Catch ex As Exception
      _context.Log(IRunContext.LogLevel.Minor, ex.Message)
      Return False
    End Try

    _context.Log(IRunContext.LogLevel.Minor, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & "Ende")
    Return True

  End Function

  Function CutPDFintoPages(OriginalPDFFile As String, ByRef OutputPDFFiles As String()) As Boolean

    _context.Log(IRunContext.LogLevel.Minor, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & "Start")

    Dim strTMPPDFFiles As String()
    Dim strArgumentos As String
    Dim strOutPutFile As String
    Dim strTMPCapturePDFFilesPrefix As String = "CutPDFintoPagesTMPFiles" ' ohne _ an das ende da _001.pdf = 7 stellen und 4 stellen = rest
    Dim LstPDfLists As New List(Of String)

    Try
      ' pdftk's burst replaces %03d with the page number, producing
      ' CutPDFintoPagesTMPFiles_001.pdf, _002.pdf and so on in TmpDir.
      strOutPutFile = IO.Path.Combine(TmpDir, strTMPCapturePDFFilesPrefix & "_%03d" & ".pdf")

      strArgumentos = """" & OriginalPDFFile & """ burst output """ & strOutPutFile & """"
      If Not StartPdftk(strArgumentos) Then
        Throw New Exception("Fehler: StartPDFTK gab FALSE zurück.")
      End If

      strTMPPDFFiles = Directory.GetFiles(TmpDir, strTMPCapturePDFFilesPrefix & "_???.pdf")

      Dim strFilename As String
      For Each TMPPDFFile As String In strTMPPDFFiles
        ' Renaming replaces the generic prefix with the input file's name, so mask "Frame.pdf"
        ' yields "Frame_001.pdf". This frees the prefix for the next burst into the same
        ' directory.
        strFilename = TMPPDFFile.Replace(strTMPCapturePDFFilesPrefix, IO.Path.GetFileNameWithoutExtension(OriginalPDFFile))
        File.Move(TMPPDFFile, strFilename)
        LstPDfLists.Add(strFilename)
      Next

      OutputPDFFiles = LstPDfLists.ToArray


    Catch ex As Exception
      _context.Log(IRunContext.LogLevel.Errors, My.Resources.Language.StampPDF_Error_CouldNotDivideIntoPages)
      _context.Log(IRunContext.LogLevel.Errors, ex.ToString)
      ' Unlike the other helpers, this one rethrows a failure instead of returning False, so
      ' callers get either True or an exception.
      Throw New ApplicationException(ex.Message)
    End Try

    _context.Log(IRunContext.LogLevel.Minor, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & "Ende")
    Return True

  End Function

  Function GetDinFormatFromPDF(PDFFile As String, ByRef DINFormat As String) As Boolean
    _context.Log(IRunContext.LogLevel.Minor, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & "Start")
    Try
      Dim strFormat As String = ""
      DINFormat = ""

      Dim pdfClownFile As New org.pdfclown.files.File(PDFFile)
      Dim document As org.pdfclown.documents.Document = pdfClownFile.Document

      ' Only the first page is measured; each file Run passes in is a single burst page.
      Dim pageheight As Double = document.Pages(0).Size.Height
      Dim pagewidth As Double = document.Pages(0).Size.Width

      ' For pages rotated by 90 or 270 degrees, width and height are swapped to the displayed
      ' orientation. A page 595 wide and 842 high with Rotation 90 is treated as 842 wide and 595
      ' high, which later gives "A4 quer".
      Select Case document.Pages(0).Rotation
        Case 90, 270
          Dim swapValue As Double
          swapValue = pageheight
          pageheight = pagewidth
          pagewidth = swapValue
      End Select

      ' On failure DINFormat stays empty and False is returned. Run does not check the result and
      ' uses the empty name as its lookup key.
      If Not GetDinFormatfromPixelPageSize(pagewidth, pageheight, strFormat) Then
        Throw New Exception("Fehler: GetDinFormatfromPageSize gab FALSE zurück.")
      End If

      DINFormat = strFormat

    Catch ex As Exception
      _context.Log(IRunContext.LogLevel.Minor, ex.Message)
      Return False
    End Try
    _context.Log(IRunContext.LogLevel.Minor, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & "Ende")
    Return True
  End Function

  Function GetDinFormatfromPixelPageSize(PageWidth As Double, PageHeight As Double, ByRef DINFormat As String) As Boolean
    _context.Log(IRunContext.LogLevel.Minor, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & "Start")
    Try
      DINFormat = ""
      Dim strFormat As String

      Dim PW As Double = PageWidth
      Dim PH As Double = PageHeight
      Dim StartSize As Double
      ' The longer side decides the size class; for a square page both sides are equal and the
      ' width is used.
      If PH > PW Then
        StartSize = PH
      Else
        StartSize = PW
      End If

      ' The bounds are exclusive. A page of 595 by 842 has a longer side of 842 and is taller than
      ' wide, giving "A4". Only A4 is split by orientation, so 1191 by 842 gives "A3" either way
      ' round.
      If StartSize > 800 And StartSize < 950 Then
        If PH > PW Then
          strFormat = "A4"
          _context.Log(IRunContext.LogLevel.Minor, "A4 automatisch gewählt. PW=" & PW.ToString & "  PH=" & PH.ToString)
        Else
          strFormat = "A4 quer"
          _context.Log(IRunContext.LogLevel.Minor, "A4 quer automatisch gewählt. PW=" & PW.ToString & "  PH=" & PH.ToString)
        End If
      ElseIf StartSize > 1150 And StartSize < 1300 Then
        strFormat = "A3"
        _context.Log(IRunContext.LogLevel.Minor, "A3 automatisch gewählt. PW=" & PW.ToString & "  PH=" & PH.ToString)
      ElseIf StartSize > 1650 And StartSize < 1800 Then
        strFormat = "A2"
        _context.Log(IRunContext.LogLevel.Minor, "A2 automatisch gewählt. PW=" & PW.ToString & "  PH=" & PH.ToString)
      ElseIf StartSize > 2300 And StartSize < 2550 Then
        strFormat = "A1"
        _context.Log(IRunContext.LogLevel.Minor, "A1 automatisch gewählt. PW=" & PW.ToString & "  PH=" & PH.ToString)
      ElseIf StartSize > 3300 And StartSize < 3750 Then
        strFormat = "A0"
        _context.Log(IRunContext.LogLevel.Minor, "A0 automatisch gewählt. PW=" & PW.ToString & "  PH=" & PH.ToString)
      Else
        ' Sizes that fall between the ranges, such as a longer side of 1000, end here and make the
        ' function return False.
        strFormat = ""
        Throw New Exception("Fehler: Format konnte nicht ermittelt werden.")
      End If

      DINFormat = strFormat

    Catch ex As Exception
      _context.Log(IRunContext.LogLevel.Minor, ex.Message)
      Return False
    End Try
    _context.Log(IRunContext.LogLevel.Minor, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & "Ende")
    Return True
  End Function

End Class
