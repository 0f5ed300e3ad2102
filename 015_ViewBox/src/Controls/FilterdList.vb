' Holds a column name, a filter string and a list of items. The constructor starts both strings
' empty and leaves the list unset.
Namespace Controls
    Friend Class FilterdList

        Public Sub New()
            ColumnName = String.Empty
            Me.Filter = String.Empty
            ListItems = Nothing
        End Sub

        Public Property ColumnName As String
        Public Property Filter As String
        Public Property ListItems As List(Of Object)
    End Class
End Namespace
