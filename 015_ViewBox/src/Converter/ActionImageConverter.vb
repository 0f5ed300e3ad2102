' Turns a System.Drawing image into a WPF BitmapImage by encoding it as PNG into a memory stream.
Imports System.Globalization
Imports System.IO
Imports System.Windows.Data

Namespace Converter
    Public Class ActionImageConverter
        Implements IValueConverter

        ' Methods
        Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.Convert


            ' A null value passes through unchanged.
            If value Is Nothing Then Return value

            Using imageMemoryStream As MemoryStream = New IO.MemoryStream()
                ' Late-bound call: the value must provide Save(Stream, ImageFormat), or this fails
                ' at run time.
                value.Save(imageMemoryStream, System.Drawing.Imaging.ImageFormat.Png)
                imageMemoryStream.Position = 0
                Dim bitmapImage As System.Windows.Media.Imaging.BitmapImage = New System.Windows.Media.Imaging.BitmapImage()
                bitmapImage.BeginInit()
                bitmapImage.StreamSource = imageMemoryStream
                ' OnLoad makes EndInit read the whole stream, so the image stays usable after the
                ' stream is disposed.
                bitmapImage.CacheOption = System.Windows.Media.Imaging.BitmapCacheOption.OnLoad
                bitmapImage.EndInit()
                Return bitmapImage
            End Using
        End Function

        ''' <summary>
        ''' Passes the value back unchanged.
        ''' </summary>
        Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Return value
        End Function

    End Class
End Namespace
