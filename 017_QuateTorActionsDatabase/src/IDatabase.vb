''' <summary>
''' Abstracts a database backend: builds an IDbConnection from connection settings and runs SQL,
''' returning a DataTable.
''' </summary>
Friend Interface IDatabase
    Function Read(ByVal cn As IDbConnection, ByVal sql As String, commandTimeout As Integer) As DataTable
    Function BuildConnection(provider As String, server As String, database As String, user As String, password As String, integratedSecurity As Boolean) As IDbConnection
End Interface
