' WPF binding converter that shows a value as its trimmed string; Nothing stays Nothing, and
' values written back from the target pass through unchanged and untrimmed.
Imports System.Globalization
Imports System.Windows.Data

Namespace QuateTor
Friend Class TrimConverter
    Implements IValueConverter

    Private Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        If value Is Nothing Then
            Return Nothing
        Else
            Return value.ToString.Trim
        End If
    End Function


    Private Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return value
    End Function
End Class
End Namespace
