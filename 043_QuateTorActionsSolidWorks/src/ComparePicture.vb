' Compares two image files pixel by pixel and writes a difference picture in which mismatching
' pixels are red. Run checks that both paths are set, resolves them through the run's variables
' and calls ComparePictures, which returns the number of differing pixels through a ByRef
' argument. Run then stores that number in a run-wide dictionary under the resolved result picture
' path. A memcmp over the locked pixel buffers skips the pixel pass when equal-sized images are
' byte-identical, and in that case nothing is recorded.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Imaging
Imports QuateTor.Interfaces

<Action("{664B2FE0-E8F7-4DED-8169-1829ACA30F5B}", Name:="ComparePictures",
    Title:="ComparePictures_Title", Description:="ComparePictures_Description",
    Category:="Global_Category_SolidWorksAnalyse",Position :=2)>
Public Class ComparePicture
    Implements IAction
    ''' <summary>
    ''' P/Invoke into the C runtime memcmp; a return of 0 means the two byte ranges are identical,
    ''' which is the only outcome ComparePictures tests.
    ''' </summary>
    Private Declare Function memcmp Lib "msvcrt.dll" (ByVal b1 As IntPtr, ByVal b2 As IntPtr, ByVal count As Long) As Integer

    Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

        ' Stays -1 unless ComparePictures completes its per-pixel pass, so identical images or a
        ' cancelled run add no entry to the dictionary below.
        Dim Differenz As Double = -1

        ' Both paths are checked before any variable is resolved; the number passed into the
        ' message tells the user which picture is missing.
        If String.IsNullOrEmpty(Me.Picture1) Then Throw New ApplicationException(String.Format(My.Resources.Language.ComparePictures_Msg_PicWasNotSubmitted, "1"))
        If String.IsNullOrEmpty(Me.Picture2) Then Throw New ApplicationException(String.Format(My.Resources.Language.ComparePictures_Msg_PicWasNotSubmitted, "2"))

        ComparePictures(context.Variable.Resolve(Me.Picture1), context.Variable.Resolve(Me.Picture2), Me.OverlayResultPicture, context.Variable.Resolve(Me.ResultPicture), context.Runner, Differenz)

        ' The dictionary is shared by all steps of the run and keyed by the resolved result
        ' picture path. A path recorded again keeps the last count.
        If context.RunInfo("Zeichnungsfehler") Is Nothing Then
            context.RunInfo("Zeichnungsfehler") = New Dictionary(Of String, Double)
        End If

        ' The stored value is the absolute count of differing pixels within the compared area, not
        ' a rate.
        If Differenz >= 0 Then
            Dim fehlerliste As Dictionary(Of String, Double) = context.RunInfo("Zeichnungsfehler")
            fehlerliste(context.Variable.Resolve(Me.ResultPicture)) = Differenz
            context.RunInfo("Zeichnungsfehler") = fehlerliste
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when both images have the same size and identical 32bpp ARGB bytes.
    ''' Otherwise it compares the shared top-left area pixel by pixel, saves the difference picture
    ''' when resultPicture is non-empty and sets Rueckgabe_PixelDiff to the mismatch count.
    ''' </summary>
    Private Function ComparePictures(pic1 As String, pic2 As String, OverlayResultPicture As Boolean, resultPicture As String, Runner As IRunner, ByRef Rueckgabe_PixelDiff As Double) As Boolean

        ' If the second file fails to load, the first bitmap is disposed before the exception
        ' propagates, so its file is not left open.
        Dim firstBitmap As Bitmap = Image.FromFile(pic1)
        Dim secondBitmap As Bitmap
        Try
            secondBitmap = Image.FromFile(pic2)
        Catch
            firstBitmap.Dispose()
            Throw
        End Try

        ' Get the bitmap data.
        Dim bitmapData1 As BitmapData = firstBitmap.LockBits(New Rectangle(New Point(0, 0), firstBitmap.Size), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
        Dim bitmapData2 As BitmapData = secondBitmap.LockBits(New Rectangle(New Point(0, 0), secondBitmap.Size), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)

        Dim imagesAreEqual As Boolean = False

        Try
            Dim b1scan0 As IntPtr = bitmapData1.Scan0
            Dim b2scan0 As IntPtr = bitmapData2.Scan0

            ' Compare both IMAGES with memCmp()
            Dim memlength As Integer = bitmapData1.Stride() * firstBitmap.Height
            ' The byte length comes from the first image's stride times its height, and memcmp is
            ' only called when both sizes match; otherwise imagesAreEqual stays False.
            If firstBitmap.Size = secondBitmap.Size Then
                imagesAreEqual = (memcmp(b1scan0, b2scan0, memlength) = 0)
            End If
        Finally
            ' The bits must be unlocked here because Clone and GetPixel below work on the bitmaps
            ' directly.
            firstBitmap.UnlockBits(bitmapData1)
            secondBitmap.UnlockBits(bitmapData2)
        End Try


        Dim result As Boolean = True

        Dim ImageSizeDiffCount As Integer = 0 ' Holds the number of compared pixels
        Dim ImageDiffCount As Integer = 0 ' Holds our pixel-differences

        If firstBitmap.Size <> secondBitmap.Size OrElse Not imagesAreEqual Then
            ' Images have different size or different content. 
            ' Create output bitmap - for the minimum size to avoid exceptions
            result = False

            ' Only the shared top-left area is compared: for 100x80 and 120x60 images, x runs 0 to
            ' 99 and y 0 to 59, so 6000 pixels are counted.
            Dim maxWidth As Integer = Math.Min(firstBitmap.Width, secondBitmap.Width)
            Dim maxHeight As Integer = Math.Min(firstBitmap.Height, secondBitmap.Height)

            Dim diffBmp As Bitmap
            ' With overlay, the result is a full-size copy of the first image, so matching pixels
            ' and anything outside the compared area keep their original colour. Without it, a new
            ' bitmap of the compared size is painted white and red.
            If OverlayResultPicture Then
                diffBmp = firstBitmap.Clone(firstBitmap.GetBounds(GraphicsUnit.Pixel), PixelFormat.Format32bppArgb)
            Else
                diffBmp = New Bitmap(maxWidth, maxHeight)
            End If

            Dim matchClr As Color = Color.White
            Dim diffClr As Color = Color.Red

            For x As Integer = 0 To maxWidth - 1
                For y As Integer = 0 To maxHeight - 1
                    ' Cancellation is checked for every pixel; it disposes all three bitmaps and
                    ' returns before anything is saved and before the difference count is
                    ' reported.
                    If Runner.CancellationPending Then
                        diffBmp.Dispose()
                        firstBitmap.Dispose()
                        secondBitmap.Dispose()
                        Return result
                    End If
                    ImageSizeDiffCount += 1
                    If firstBitmap.GetPixel(x, y).Equals(secondBitmap.GetPixel(x, y)) Then
                        ' Pixels are equal, make it white
                        If Not OverlayResultPicture Then
                            diffBmp.SetPixel(x, y, matchClr)
                        End If
                    Else
                        ' Pixels are different, make it red
                        diffBmp.SetPixel(x, y, diffClr)
                        ImageDiffCount += 1
                    End If
                Next
            Next

            ' Save result
            If resultPicture IsNot Nothing AndAlso resultPicture.Length > 0 AndAlso Not result Then
                diffBmp.Save(resultPicture)
            End If

            ' Image sizes are different.. 
            If firstBitmap.Width <> secondBitmap.Width OrElse firstBitmap.Height <> secondBitmap.Height Then
                ' The minimum part is compared, but difference is returned..
                result = False
            End If

            ' Clean up
            diffBmp.Dispose()
        End If

        ' Identical images arrive here with ImageSizeDiffCount still 0, so Rueckgabe_PixelDiff
        ' keeps the caller's value.
        firstBitmap.Dispose()
        secondBitmap.Dispose()
        'Return Pixeldifferenzrate
        If ImageSizeDiffCount > 0 Then Rueckgabe_PixelDiff = ImageDiffCount

        Return result
    End Function

    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Top)>
    <DisplayName("ComparePictures_Pic1_DisplayName")>
    <Description("ComparePictures_Pic1_Description")>
    <PropertyOrder(1)>
    <Required>
    <Variable(False)>
    Public Property Picture1 As String = ""


    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Top)>
    <DisplayName("ComparePictures_Pic2_DisplayName")>
    <Description("ComparePictures_Pic2_Description")>
    <PropertyOrder(2)>
    <Required>
    <Variable(False)>
    Public Property Picture2 As String = ""

    ''' <summary>
    ''' When True, differences are drawn over a copy of the first image instead of on a white
    ''' background.
    ''' </summary>
    <CategoryOrder("Global_Category_Options", CategoryOrderAttribute.CategoryPosition.Middle)>
    <DisplayName("ComparePictures_OverlappingOfOriginal_DisplayName")>
    <Description("ComparePictures_OverlappingOfOriginal_Description")>
    <System.ComponentModel.DefaultValue(True)>
    <PropertyOrder(1)>
    Public Property OverlayResultPicture As Boolean = True

    ''' <summary>
    ''' Resolved in Run to give the path of the difference picture and the dictionary key. If it
    ''' resolves to empty, no picture is written.
    ''' </summary>
    <CategoryOrder("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Last)>
    <DisplayName("ComparePictures_ComparisonPicture_DisplayName")>
    <Description("ComparePictures_ComparisonPicture_Description")>
    <PropertyOrder(1)>
    Public Property ResultPicture As String = ""
End Class
