' Tells a header whether its column is the last one in its row of headers, returning the strings
' "true" or "false" rather than Booleans. values(0) is the column header and values(1) its display
' index. The result is "true" when the nearest DataGridCellsPanel above the header has exactly
' index + 1 children.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media
Imports System.Windows.Data

Namespace Converter
Public Class CheckDisplayIndexIsLastConverter
    Implements IMultiValueConverter

    Public Function Convert(ByVal values() As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IMultiValueConverter.Convert
        ' Any other combination of input types yields "false".
        If (TypeOf values(0) Is DataGridColumnHeader AndAlso TypeOf values(1) Is Integer) = False Then
            Return "false"
        End If

        ' the header of the last visible column
        Dim vlColumnHeaderPrecedent As DataGridColumnHeader = values(0)

        If Not vlColumnHeaderPrecedent Is Nothing Then
            'Give me the parent's panel
            Dim cellsPanel = FindParentOfType(Of DataGridCellsPanel)(vlColumnHeaderPrecedent)
            If (Not cellsPanel Is Nothing) Then
                ' With 4 children, index 3 gives "true" and index 2 gives "false".
                If (cellsPanel.Children.Count = (values(1) + 1)) Then
                    Return "true"
                Else
                    Return "false"
                End If
            End If
        End If

        Return "false"

    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetTypes() As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object() Implements System.Windows.Data.IMultiValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Walks up visual parents, without testing the child itself, and returns Nothing once the root
    ''' is passed without a match.
    ''' </summary>
    Public Shared Function FindParentOfType(Of T As DependencyObject)(ByVal child As DependencyObject) As T
        Dim parent = child
        Do
            parent = VisualTreeHelper.GetParent(parent)

            Dim result = TryCast(parent, T)
            If result IsNot Nothing Then
                Return result

            End If
        Loop While parent IsNot Nothing

        Return Nothing
    End Function

End Class
End Namespace
