' Converts between an enum value and a Boolean so that several controls can bind to one enum
' property, each control naming its enum member in ConverterParameter.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Public Class EnumBooleanConverter 
    Implements IValueConverter
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.Convert
        Dim parameterString As String = TryCast(parameter, String)
        If parameterString Is Nothing Then
            Return DependencyProperty.UnsetValue
        End If

        ' A value that is not a defined member gives UnsetValue rather than False.
        If [Enum].IsDefined(value.[GetType](), value) = False Then
            Return DependencyProperty.UnsetValue
        End If

        Dim parameterValue As Object = [Enum].Parse(value.[GetType](), parameterString)
        Return parameterValue.Equals(value)
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
        Dim parameterString As String = TryCast(parameter, String)
        If parameterString Is Nothing Then
            Return DependencyProperty.UnsetValue
        End If

        ' An unchecked control returns DoNothing, so the source keeps the value set by whichever
        ' control was checked.
        If Not True.Equals(value) Then
            Return Binding.DoNothing
        End If

        ' Parse throws if the parameter names no member of targetType.
        Return [Enum].Parse(targetType, parameterString)
    End Function
End Class
