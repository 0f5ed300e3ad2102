' Looks up an icon by its GUID text in IconList and returns a 16 by 16 picture of it as a WPF
' BitmapImage, converted through a PNG memory stream.
Imports System.Windows
Imports SOLROTIA.WPF
Imports System.Windows.Media.Imaging
Imports System.Windows.Data

Namespace Converter
Public Class IconGuidToImageConverter
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert

        If value Is Nothing Then Return Nothing

        ' Surrounding spaces are trimmed, so " abc " is looked up as "abc"; blank text gives
        ' Nothing.
        Dim iconGuid As String = value.ToString.Trim
        If String.IsNullOrEmpty(iconGuid) Then Return Nothing

        Dim iconItem As Icon = IconList.GetIconByGuid(iconGuid)
        ' An unknown GUID gives Nothing, not an error.
        If iconItem Is Nothing Then Return Nothing

        Dim bmp As System.Drawing.Bitmap = iconItem.Picture(16, 16)
        Dim bitmapImage As System.Windows.Media.Imaging.BitmapImage = New System.Windows.Media.Imaging.BitmapImage()
        Using imageMemoryStream As IO.MemoryStream = New IO.MemoryStream()
            bmp.Save(imageMemoryStream, System.Drawing.Imaging.ImageFormat.Png)
            imageMemoryStream.Position = 0
            bitmapImage.BeginInit()
            bitmapImage.StreamSource = imageMemoryStream
            ' OnLoad reads the stream fully in EndInit, so the image outlives the Using block.
            bitmapImage.CacheOption = System.Windows.Media.Imaging.BitmapCacheOption.OnLoad
            bitmapImage.EndInit()
        End Using

        Return bitmapImage
    End Function

    ''' <summary>
    ''' Passes the value back unchanged.
    ''' </summary>
    Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return value
    End Function
End Class
End Namespace
