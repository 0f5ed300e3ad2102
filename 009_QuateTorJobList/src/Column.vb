''' <summary>A column of the job list grids: a parameter alias with its place, visibility and sorting.</summary>
Public Class Column

    Public Enum SortTypeEnum
        Asc = 0
        Desc = 1
    End Enum

    Public Property Name As String = ""
    Public Property Visible As Boolean = True
    ''' <summary>The place among the columns; -1 has none yet.</summary>
    Public Property Order As Integer = -1
    ''' <summary>1, 2, … sort by this column in that rank; 0 does not sort.</summary>
    Public Property SortOrder As Integer = 0
    Public Property SortType As SortTypeEnum = SortTypeEnum.Asc

End Class

''' <summary>A column of the server queue grids: the field of the query and its caption.</summary>
Public Class ColumnQuateTorServer

    Public ReadOnly Property Field As String
    Public ReadOnly Property Name As String

    Public Sub New(field As String, name As String)
        Me.Field = field
        Me.Name = name
    End Sub

End Class
