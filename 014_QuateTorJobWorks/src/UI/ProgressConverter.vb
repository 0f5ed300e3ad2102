' Value converter that scales numbers by the binding's ConverterParameter. It divides on the way
' to the view and multiplies on the way back. Int32 values stay Int32 and Double values stay
' Double; every other type passes through unchanged.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace UI
Class ProgressConverter
    Implements IValueConverter

    Friend Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' A missing value or parameter returns the value untouched rather than failing.
        If value Is Nothing Or parameter Is Nothing Then Return value

        Dim divideBy = CType(parameter, Double)
        Dim typeOfValue = value.[GetType]()

        ' Only exact Int32 and Double are scaled, so a Single or Long is returned as is.
        If typeOfValue Is GetType(Int32) Then
            ' The quotient is rounded back to Integer, for example 1234 with parameter 100 gives
            ' 12.34 and then 12.
            Return CInt(value / divideBy)
        ElseIf typeOfValue Is GetType(Double) Then
            Return value / divideBy
        End If

        Return value
    End Function

    Friend Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        If value Is Nothing Or parameter Is Nothing Then Return value

        Dim multiplier = CType(parameter, Double)
        Dim typeOfValue = value.[GetType]()

        ' This mirrors Convert, so 12 with parameter 100 comes back as 1200 and the precision lost
        ' to rounding stays lost.
        If typeOfValue Is GetType(Int32) Then
            Return CInt(value * multiplier)
        ElseIf typeOfValue Is GetType(Double) Then
            Return value * multiplier
        End If

        Return value
    End Function
End Class
End Namespace
