Imports System.Data.SqlClient

''' <summary>
''' The rest of SqlUtil (the class itself is built from the SolidWorks actions' SqlUtil.vb):
''' the statements of an import, run one after another on one connection.
''' </summary>
Partial Public Class SqlUtil

  Public Function Execute(commands As List(Of String)) As Integer
    Dim ret = 0
    Try
      Connection.Open()
      For Each command As String In commands
        Using cmd = New SqlCommand
          cmd.Connection = Connection
          cmd.CommandTimeout = 3600
          cmd.CommandText = command
          ret += Math.Max(cmd.ExecuteNonQuery(), 0)
        End Using
      Next
    Finally
      Connection.Close()
    End Try
    Return ret
  End Function

End Class
