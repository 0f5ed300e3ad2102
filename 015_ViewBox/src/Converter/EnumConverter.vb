' Shows an enum as its integer value and turns the bound value back into the target enum type.
Imports System.ComponentModel
Imports System.Windows.Data
Namespace Converter
Public Class EnumConverter
    Implements IValueConverter
    Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert

        If value Is Nothing = False Then
            Try
                ' A value that cannot become an Integer gives Nothing.
                Return CType(value, Integer)
            Catch
            End Try
        End If
        Return Nothing

    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack

        ' Parse accepts names or numeric text; IsDefined then rejects numbers with no named
        ' member, so "99" gives Nothing unless 99 is defined.
        If ((value Is Nothing = False) AndAlso [Enum].IsDefined(targetType, [Enum].Parse(targetType, value))) Then
            Return [Enum].Parse(targetType, value)
        End If

        Return Nothing

    End Function
End Class
End Namespace
