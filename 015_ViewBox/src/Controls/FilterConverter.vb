' Finds, for a binding, the filter entry of one column. Convert takes an observable collection of
' FilterValue items and returns the first whose ColumnName equals parameter.ToString(). It returns
' Nothing when the value isn't such a collection, the parameter is missing or nothing matches.
Imports System.Globalization
Imports System.Windows.Data
Imports System.Collections.ObjectModel

Namespace Controls
    Public Class FilterConverter


        Implements IValueConverter

        Private _filters As ObservableCollection(Of FilterValue)

        Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.Convert

            _filters = TryCast(value, ObservableCollection(Of FilterValue))

            Dim stat As Object
            If _filters IsNot Nothing AndAlso parameter IsNot Nothing Then

                Dim currentFilter As FilterValue = _filters.FirstOrDefault(Function(f) f.ColumnName.Equals(parameter.ToString()))

                If currentFilter IsNot Nothing Then

                    stat = currentFilter
                Else
                    stat = Nothing

                End If
            Else
                stat = Nothing


            End If


            Return stat
        End Function

        ''' <summary>
        ''' Gives back the collection remembered by the most recent Convert call, whatever value is
        ''' passed in.
        ''' </summary>
        Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Return _filters
        End Function

    End Class
End Namespace
