' Lists the SQL Server instances that SqlDataSourceEnumerator finds, as "server" or
' "server\instance" strings, and returns an empty collection if the enumeration throws.
Imports System.Collections.ObjectModel
Imports System.Data.Sql

Module basFunction
    '/ <summary>
    '/ Returns a collection of the available local server instances
    '/ </summary>
    '/ <returns>Collection of instance name</returns>
    Public Function GetDatabaseServers() As Collection(Of String)
        Dim lstDatabaseServers As New Collection(Of String)
        Dim odataTable As DataTable
        Dim ServerName As String
        Dim InstanceName As String

        Try
            odataTable = SqlDataSourceEnumerator.Instance.GetDataSources()

            ServerName = ""
            InstanceName = ""
            For x As Integer = 0 To odataTable.Rows.Count - 1
                Dim dr As DataRow = odataTable.Rows(x)
                ServerName = dr("ServerName")
                InstanceName = ""
                ' A DBNull instance name leaves the bare server name; otherwise server SRV and
                ' instance SQL01 become "SRV\SQL01".
                If dr("InstanceName") IsNot DBNull.Value Then InstanceName = "\" & dr("InstanceName")

                lstDatabaseServers.Add(ServerName & InstanceName)

                dr = Nothing
            Next
            Return lstDatabaseServers
        Catch ex As Exception
            ' An empty result therefore looks the same whether the enumeration failed or found no
            ' servers.
            Return New Collection(Of String)
        End Try
    End Function
End Module
