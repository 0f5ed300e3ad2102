' Extends DataTable with a public field for an associated DbDataAdapter.
Imports System.Data.Common

Friend Class DTA
    Inherits DataTable

    Public m_DBDataAdapter As DbDataAdapter = Nothing

    Public Sub New()
        MyBase.New()
    End Sub

End Class
