' Gives Telerik grid cells special content. The cell's Tag holds a StructuredClassColumn and a
' Column, which locate the field in the row of the cell's StructuredClassNodeViewModel. Icon
' columns get an image through IdentifierToImageConverter, and Boolean fields get the raw value.
' Every other case gives Nothing.
Imports System.Windows
Imports SOLROTIA.WPF
Imports System.Windows.Data
Imports Telerik.Windows.Controls.GridView
Imports ViewBox.ViewModels

Namespace Converter
Public Class GridViewCellConverter
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert

        Dim cell As GridViewCell = TryCast(value, GridViewCell)
        If cell IsNot Nothing Then
            ' The Tag list must hold the StructuredClassColumn at 0 and the Column at 1.
            Dim tag As List(Of Object) = TryCast(cell.Tag, List(Of Object))
            If tag IsNot Nothing Then
                Dim sclc As StructuredClassColumn = CType(tag(0), StructuredClassColumn)
                Dim col As Column = CType(tag(1), Column)
                Dim col2 As Telerik.Windows.Controls.GridViewColumn = cell.Column

                Dim scnvm As StructuredClassNodeViewModel = TryCast(cell.DataContext, StructuredClassNodeViewModel)
                ' DBNull fields fall through to Nothing.
                If scnvm IsNot Nothing AndAlso IsDBNull(scnvm.Row(sclc.FieldnameStructure)) = False Then
                    Try
                        ' The first true case wins, so an icon column yields an image even if its
                        ' field is Boolean.
                        Select Case True
                            Case col.Icon
                                Dim ic As IdentifierToImageConverter = New IdentifierToImageConverter()
                                Return ic.Convert(scnvm.Row.Item(sclc.FieldnameStructure).ToString, targetType, Nothing, culture)
                            Case col.Field.Type Is GetType(Boolean)
                                Return scnvm.Row.Item(sclc.FieldnameStructure)
                        End Select
                    Catch ex As Exception
                    End Try
                End If
            End If
        End If

        Return Nothing

    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return Nothing
    End Function
End Class
End Namespace
