Partial Class MSSQLConnection

    ''' <summary>Writes a failure of the connection helpers to the trace, with the place it happened.</summary>
    Private Shared Sub LogException(ex As Exception, source As String)
        Trace.TraceError(source & ": " & ex.ToString)
    End Sub

End Class
