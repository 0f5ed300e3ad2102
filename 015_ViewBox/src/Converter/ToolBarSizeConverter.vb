Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Converter
Public Class ToolBarSizeConverter
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object,
                            ByVal culture As CultureInfo) As Object Implements IValueConverter.Convert

        Dim wi As Double
        Dim he As Double

        ' RenderSize of Canvas is a Size
        If TypeOf value Is Size Then
            wi = CType(value, Size).Width
            he = CType(value, Size).Height
        ElseIf TypeOf value Is System.Drawing.Size Then
            wi = CType(value, System.Drawing.Size).Width
            he = CType(value, System.Drawing.Size).Height
        Else
            ' Any other value, including Nothing, gives Nothing instead of throwing.
            Convert = Nothing
            Exit Function
        End If
        ' The parameter is matched regardless of case, and a missing parameter becomes an empty
        ' string that falls to the width case. For a 200×30 size, "Height" gives 40 and no
        ' parameter gives 214.
        Select Case If(parameter, String.Empty).ToString.ToLower
            Case "height"
                Convert = he + 10
            Case Else
                Convert = wi + 14
        End Select
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object,
                                ByVal culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return value
    End Function
End Class
End Namespace
