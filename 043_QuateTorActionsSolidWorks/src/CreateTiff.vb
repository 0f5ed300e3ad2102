' Exports every sheet of the active SOLIDWORKS drawing as a separate TIFF file into a chosen
' folder. Run takes the SldWorks object stored in the context variable named by SolidWorks and
' checks that the active document is a drawing. It then walks the sheets: each sheet is activated,
' its paper width and height are read, and SetTiffOptions writes the TIFF user preferences before
' SaveAs. These preferences are application-wide, so they are set again for every sheet. A save
' counts as successful only if the target file exists afterwards.
Imports System.ComponentModel
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports QuateTor.Interfaces

<Action("{3BC66B64-A050-4FC3-9B0F-14DB8545DCDE}",
		Name:="CreateTiff",
		Title:="CreateTiff_Title",
		Description:="CreateTiff_Description",
		Category:="Global_Category_SolidWorks",
		Position:=23, UseTimeout:=True)>
Public Class CreateTiff
	Implements IAction

	''' <summary>
	''' Sets the same values the DefaultValue attributes declare, so a fresh action matches what the
	''' property grid shows as default.
	''' </summary>
	Public Sub New()
	  SolidWorks = "SOLIDWORKS"
		TiffCompressionScheme = swTiffCompressionScheme_e.swTiffPackbitsCompression
		TiffImageType = swTiffImageType_e.swTiffImageRGB
		TiffImageDPI = DPI.Dpi100
	End Sub


  ''' <summary>
  ''' Holds the name of the context variable that contains the SldWorks object, not the object
  ''' itself.
  ''' </summary>
  <Category("Global_Category_Input")>
	<DisplayName("Global_SolidWorks_DisplayName")>
	<Description("Global_SolidWorks_Description")>
	<DefaultValue("SOLIDWORKS")>
	<PropertyOrder(1)>
	<Variable(True)>
	<Required>
	Public Property SolidWorks As String

  <Category("Global_Category_Input")>
	<DisplayName("CreateTiff_CompressionType_DisplayName")>
	<Description("CreateTiff_CompressionType_Description")>
	<DefaultValue(swTiffCompressionScheme_e.swTiffPackbitsCompression)>
	<PropertyOrder(2)>
	Public Property TiffCompressionScheme As swTiffCompressionScheme_e

  <Category("Global_Category_Input")>
	<DisplayName("CreateTiff_PictureType_DisplayName")>
	<Description("CreateTiff_PictureType_Description")>
	<DefaultValue(swTiffImageType_e.swTiffImageRGB)>
	<PropertyOrder(3)>
	Public Property TiffImageType As swTiffImageType_e

  <Category("Global_Category_Input")>
	<DisplayName("CreateTiff_Dpi_DisplayName")>
	<Description("CreateTiff_Dpi_Description")>
	<DefaultValue(DPI.Dpi100)>
	<PropertyOrder(4)>
	Public Property TiffImageDPI As DPI

  ''' <summary>
  ''' Can contain variable references; Run resolves it through the context once per sheet before
  ''' building the file path.
  ''' </summary>
  <Category("Global_Category_Input")>
	<DisplayName("CreateTiff_SavePath_DisplayName")>
	<Description("CreateTiff_SavePath_Description")>
	<PropertyOrder(5)>
	<File(FileAttribute.FileDialog.Folder, "", "")>
	<Required>
	Public Property Folder As String

	Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

		If String.IsNullOrEmpty(SolidWorks) Then Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningSolidWorksInVariable, SolidWorks))
		' A variable that is missing or set to Nothing fails here. A variable holding another type
		' fails at the CType cast below, which is turned into the same message.
		If context.Variable.[Get](SolidWorks) Is Nothing Then Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, SolidWorks))
		Dim _swApp As SldWorks
    Dim swModel As ModelDoc2
    Dim swDraw As DrawingDoc
    Dim longstatus As Long, longwarnings As Long
    Dim FilePath As String

    Try
      _swApp = CType(context.Variable.Get(SolidWorks), SldWorks)
		Catch ex As Exception
			Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, SolidWorks))
		End Try

    If Folder Is Nothing OrElse Folder.Length = 0 Then
      Throw New ApplicationException(My.Resources.Language.CreateTiff_Msg_SavePathWasNotSubmitted)
    End If

    swModel = _swApp.ActiveDoc
    If swModel Is Nothing Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDocumentOpenToEdit)

    ' Compares the model's document type with the drawing type. Parts and assemblies are rejected
    ' before any preference is changed.
    If swModel.GetType() <> swDocumentTypes_e.swDocDRAWING Then
      Throw New ApplicationException(My.Resources.Language.Global_Msg_ActiveDocumentIsNotADrawing)
    End If

    swDraw = swModel

    ' Sheets are activated one after another because GetCurrentSheet and SaveAs both act on the
    ' active sheet.
    For Each DrawingName As String In swDraw.GetSheetNames
      swDraw.ActivateSheet(DrawingName)

      ' In the SOLIDWORKS API, entries 5 and 6 of the sheet property array are the sheet width and
      ' height; they feed the user-defined TIFF paper size.
      Dim swSheetProp = swDraw.GetCurrentSheet().GetProperties()
      Dim TiffMsg As String = SetTiffOptions(context, _swApp, swSheetProp(5), swSheetProp(6))

      ' A failed preference aborts the whole run. TIFFs already written for earlier sheets are
      ' kept.
      If TiffMsg.Length > 0 Then Throw New ApplicationException(TiffMsg)

      Dim strFilename As String
      ' Replaces every character that is invalid in a file name with an underscore, so a sheet
      ' called "Blatt:1" becomes "Blatt_1".
      For Each cItem As Char In IO.Path.GetInvalidFileNameChars
        DrawingName = DrawingName.Replace(cItem.ToString, "_")
      Next

      ' The drawing's file name keeps its extension, so "Frame.SLDDRW" with sheet "Sheet1" gives
      ' "Frame.SLDDRW-Sheet1.tif".
      strFilename = IO.Path.GetFileName(swModel.GetPathName) & "-" & DrawingName
      strFilename = strFilename & ".tif"

      swModel.ViewZoomtofit2()

      FilePath = IO.Path.Combine(context.Variable.Resolve(Folder), strFilename)
      ' longstatus and longwarnings receive the SOLIDWORKS codes and are used only in the error
      ' message below.
      swModel.Extension.SaveAs(FilePath, CInt(swSaveAsVersion_e.swSaveAsCurrentVersion),
													 CInt(swSaveAsOptions_e.swSaveAsOptions_Silent), Nothing, longstatus, longwarnings)

      ' Success is judged only by the file existing, not by the SaveAs return value.
      If Not IO.File.Exists(FilePath) Then Throw New IO.FileNotFoundException("TIFF-Datei nicht gespeichert." & Environment.NewLine & String.Format("SOLIDWORKS Fehlercode: {0}", longstatus) & Environment.NewLine & String.Format("SOLIDWORKS Warnungscode: {0}", longwarnings))
    Next
	End Sub

	''' <summary>
	''' Each member's numeric value equals its dots-per-inch number; that number goes straight into
	''' the swTiffPrintDPI preference.
	''' </summary>
	Enum DPI
		<Description("50")> Dpi50 = 50
		<Description("72")> Dpi72 = 72
		<Description("100")> Dpi100 = 100
		<Description("150")> Dpi150 = 150
		<Description("200")> Dpi200 = 200
		<Description("240")> Dpi240 = 240
		<Description("300")> Dpi300 = 300
		<Description("360")> Dpi360 = 360
		<Description("400")> Dpi400 = 400
		<Description("600")> Dpi600 = 600
		<Description("720")> Dpi720 = 720
		<Description("800")> Dpi800 = 800
		<Description("1200")> Dpi1200 = 1200
		<Description("1440")> Dpi1440 = 1440
		<Description("2880")> Dpi2880 = 2880
	End Enum

#Region "Private methods"

	''' <summary>
	''' Returns concatenated error texts and an empty string when everything succeeds. Only
	''' compression, image type and DPI failures add text. For the other settings, If(Msg, "")
	''' leaves Msg unchanged, because Msg is never Nothing.
	''' </summary>
	Private Function SetTiffOptions(context As IRunContext, swApp As SldWorks, PaperWidth As Double, PaperHeight As Double) As String
    Dim Msg As String = ""
    Try
      ' Both values are first set to 0, and any exception is swallowed, so the real settings below
      ' still run.
      swApp.SetUserPreferenceIntegerValue(swUserPreferenceIntegerValue_e.swTiffCompressionScheme, 0)
      swApp.SetUserPreferenceIntegerValue(swUserPreferenceIntegerValue_e.swTiffImageType, 0)

		Catch ex As Exception

		End Try

    If Not swApp.SetUserPreferenceIntegerValue(swUserPreferenceIntegerValue_e.swTiffCompressionScheme, TiffCompressionScheme) Then Msg &= My.Resources.Language.CreateTiff_Msg_CouldntSetCompressionSchema
    If Not swApp.SetUserPreferenceIntegerValue(swUserPreferenceIntegerValue_e.swTiffImageType, TiffImageType) Then Msg &= My.Resources.Language.CreateTiff_Msg_CouldntSetPictureType
		If Not swApp.SetUserPreferenceIntegerValue(swUserPreferenceIntegerValue_e.swTiffScreenOrPrintCapture, 1) Then Msg = If(Msg, "")
		' The resolved value is converted to Int32, so Dpi300 gives 300. The same resolved value
		' is also shown in the error text.
		If Not swApp.SetUserPreferenceIntegerValue(swUserPreferenceIntegerValue_e.swTiffPrintDPI, Convert.ToInt32(context.Variable.Resolve(TiffImageDPI))) Then Msg &= String.Format(My.Resources.Language.CreateTiff_Msg_CouldntSetDpi, Convert.ToString(context.Variable.Resolve(TiffImageDPI)))
		' A user-defined paper size at a scale factor of 100 makes the TIFF use the width and
		' height passed in from the current sheet.
		If Not swApp.SetUserPreferenceIntegerValue(swUserPreferenceIntegerValue_e.swTiffPrintPaperSize, swDwgPaperSizes_e.swDwgPapersUserDefined) Then Msg = If(Msg, "")
		If Not swApp.SetUserPreferenceIntegerValue(swUserPreferenceIntegerValue_e.swTiffPrintScaleFactor, 100) Then Msg = If(Msg, "")
    If Not swApp.SetUserPreferenceDoubleValue(swUserPreferenceDoubleValue_e.swTiffPrintDrawingPaperWidth, PaperWidth) Then Msg = If(Msg, "")
    If Not swApp.SetUserPreferenceDoubleValue(swUserPreferenceDoubleValue_e.swTiffPrintDrawingPaperHeight, PaperHeight) Then Msg = If(Msg, "")

    Return Msg
	End Function

#End Region

End Class
