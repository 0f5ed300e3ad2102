' A WPF value converter that returns the value unchanged in both directions and ignores the target
' type, parameter and culture, so a binding using it acts as if it had no converter.
Imports System.Globalization
Imports System.Windows.Data

Namespace Controls
    Public Class NothingConverter
        Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
            Return value
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Return value
        End Function
    End Class
End Namespace
