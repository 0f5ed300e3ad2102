' Pass-through converter that breaks into the debugger on every conversion in either direction, so
' binding values can be inspected.
Imports System.Windows.Data
Namespace Converter
Public Class DebugStopper
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert
        Debugger.Break()
        Return value
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
        Debugger.Break()
        Return value
    End Function
End Class

End Namespace
