' Keeps selected items, filter values and a sort column and direction together.
Imports System.ComponentModel
Imports ViewBox.Controls

Public Class Selection
    Public Property Id As String = String.Empty
    Public Property Index As String = String.Empty
    Public Property SelectedItem As String = String.Empty
    Public ReadOnly Property SelectedItems As New List(Of String)
    Public ReadOnly Property FilteredItems As New List(Of FilterValue)
    Public Property SortColumnName As String = String.Empty
    Public Property SortColumnDirection As ListSortDirection = CType(-1, ListSortDirection)
    ''' <summary>
    ''' Only the selection and filters are reset; Id, Index and both sort settings stay as they are.
    ''' </summary>
    Public Sub Clear()
        SelectedItem = String.Empty
        SelectedItems.Clear()
        FilteredItems.Clear()
    End Sub

End Class
