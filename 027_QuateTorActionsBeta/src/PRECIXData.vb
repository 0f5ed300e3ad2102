' Reads and edits order rows in com_cde and their line rows in com_cdelig through the shared
' MSSQLConnection instance, building each SQL statement as text. Each member follows one pattern:
' check that the instance exists, create a command on its connection, open, run one statement,
' close, and turn any exception into a sentinel result (-1, 0, False or Nothing) instead of
' throwing. New order and line numbers are derived from the current maximum read by NoCdeMax and
' NoLigneMax, so NewCommand and NewLine depend on those reads. Callers then set a line's article
' and quantity by order and line number.
Imports QuateTor.Actions.CRL
Imports EFICAD.SWOOD.SWOODCenter.SharedInterfaces
Imports EFI.Interop.DPSAPI.CRL

Friend Class PRECIXData
    ''' <summary>
    ''' Returns the highest order number in com_cde, 0 when the table is empty, and -1 when the
    ''' instance is missing or the query fails; NewCommand relies on the -1 to refuse the insert.
    ''' </summary>
    Public Shared ReadOnly Property NoCdeMax As Long
        Get
            Try
                Dim ReturnID As Integer = -1
                ' The thrown exception is caught by the outer Try, so a missing instance yields -1
                ' rather than reaching the caller.
                If MSSQLConnection.ConnectionInstance Is Nothing Then
                    Throw New Exception("Client non connecté")
                End If
                Dim SQLCmd As System.Data.Common.DbCommand = MSSQLConnection.ConnectionInstance.m_DbConnection.CreateCommand()
                SQLCmd.CommandText = "SELECT Max(no_cde) FROM com_cde"
                ' Open comes after the command is built and Close after the inner Try, so a failed
                ' query still reaches Close.
                MSSQLConnection.ConnectionInstance.Open()
                Try
                    Dim Objt As Object = SQLCmd.ExecuteScalar()
                    ' MAX over no rows returns DBNull, which is mapped to 0 so numbering starts at
                    ' 1; e.g. an empty com_cde gives 0 here and NewCommand inserts order 1.
                    If Objt.GetType Is GetType(DBNull) Then
                        ReturnID = 0
                    Else
                        ReturnID = CLng(Objt)
                    End If
                Catch excep As System.Exception
                    ReturnID = -1
                End Try
                MSSQLConnection.ConnectionInstance.Close()
                Return ReturnID
            Catch e As Exception
                Return -1
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Works like NoCdeMax but with MIN: 0 for an empty table and -1 on a missing instance or a
    ''' failed query, so an empty table reads the same as an order numbered 0.
    ''' </summary>
    Public Shared ReadOnly Property NoCdeMin As Long
        Get
            Try
                Dim ReturnID As Integer = -1
                If MSSQLConnection.ConnectionInstance Is Nothing Then
                    Throw New Exception("Client non connecté")
                End If
                Dim SQLCmd As System.Data.Common.DbCommand = MSSQLConnection.ConnectionInstance.m_DbConnection.CreateCommand()
                SQLCmd.CommandText = "SELECT Min(no_cde) FROM com_cde"
                MSSQLConnection.ConnectionInstance.Open()
                Try
                    Dim Objt As Object = SQLCmd.ExecuteScalar()
                    If Objt.GetType Is GetType(DBNull) Then
                        ReturnID = 0
                    Else
                        ReturnID = CLng(Objt)
                    End If
                Catch excep As System.Exception
                    ReturnID = -1
                End Try
                MSSQLConnection.ConnectionInstance.Close()
                Return ReturnID
            Catch e As Exception
                Return -1
            End Try
        End Get
    End Property

    Public Shared ReadOnly Property NoLigneMax(ByVal CID As Integer) As Long
        Get
            Try
                Dim ReturnID As Integer = -1
                If MSSQLConnection.ConnectionInstance Is Nothing Then
                    Throw New Exception("Client non connecté")
                End If
                Dim SQLCmd As System.Data.Common.DbCommand = MSSQLConnection.ConnectionInstance.m_DbConnection.CreateCommand()
                SQLCmd.CommandText = "SELECT Max(no_lig) FROM com_cdelig WHERE no_cde=" & CID
                MSSQLConnection.ConnectionInstance.Open()
                Try
                    Dim Objt As Object = SQLCmd.ExecuteScalar()
                    If Objt.GetType Is GetType(DBNull) Then
                        ReturnID = 0
                    Else
                        ReturnID = CLng(Objt)
                    End If
                Catch excep As System.Exception
                    ReturnID = -1
                End Try
                MSSQLConnection.ConnectionInstance.Close()
                Return ReturnID
            Catch e As Exception
                Return -1
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Returns the lowest line number of order CID, using the same 0-for-no-lines and
    ''' -1-for-failure results as NoLigneMax.
    ''' </summary>
    Public Shared ReadOnly Property NoLigneMin(ByVal CID As Integer) As Long
        Get
            Try
                Dim ReturnID As Integer = -1
                If MSSQLConnection.ConnectionInstance Is Nothing Then
                    Throw New Exception("Client non connecté")
                End If
                Dim SQLCmd As System.Data.Common.DbCommand = MSSQLConnection.ConnectionInstance.m_DbConnection.CreateCommand()
                SQLCmd.CommandText = "SELECT Min(no_lig) FROM com_cdelig WHERE no_cde=" & CID
                MSSQLConnection.ConnectionInstance.Open()
                Try
                    Dim Objt As Object = SQLCmd.ExecuteScalar()
                    If Objt.GetType Is GetType(DBNull) Then
                        ReturnID = 0
                    Else
                        ReturnID = CLng(Objt)
                    End If
                Catch excep As System.Exception
                    ReturnID = -1
                End Try
                MSSQLConnection.ConnectionInstance.Close()
                Return ReturnID
            Catch e As Exception
                Return -1
            End Try
        End Get
    End Property

    Public Shared Function LinesForCommandDTA(IdCommand As Integer, Optional ByVal Condition As String = "") As DTA
        Try
            If MSSQLConnection.ConnectionInstance Is Nothing Then Return Nothing
            Dim ReturnDS As New DTA()
            ReturnDS.m_DBDataAdapter = MSSQLConnection.ConnectionInstance.m_DBFactory.CreateDataAdapter()
            ReturnDS.m_DBDataAdapter.SelectCommand = MSSQLConnection.ConnectionInstance.m_DbConnection.CreateCommand()
            ReturnDS.m_DBDataAdapter.SelectCommand.CommandText = "SELECT no_lig FROM  com_cdelig WHERE " _
                                                                & " no_cde = " & IdCommand
            If (Condition IsNot Nothing) AndAlso (Condition <> "") Then
                ReturnDS.m_DBDataAdapter.SelectCommand.CommandText &= " AND " & Condition
            End If
            ReturnDS.Clear()
            ReturnDS.m_DBDataAdapter.Fill(ReturnDS)
            ' Fill opens the connection itself when it is closed and restores that state
            ' afterward, so this member never calls the instance's Open; the explicit Close leaves
            ' the connection closed.
            ReturnDS.m_DBDataAdapter.SelectCommand.Connection.Close()
            Return ReturnDS
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Inserts a new com_cde row that sets only no_cde, numbered one above the current maximum;
    ''' e.g. with orders up to 41 present, order 42 is inserted. It returns True when a row was
    ''' inserted but does not return the new number.
    ''' </summary>
    Public Shared Function NewCommand() As Boolean
        Try
            Dim ReturnValue As Boolean = True
            If MSSQLConnection.ConnectionInstance Is Nothing Then
                Throw New Exception("Client non connecté")
            End If
            ' NoCdeMax opens and closes the connection on its own, so it is read here before this
            ' method opens the connection, and the two opens do not overlap.
            Dim Iden As Integer = NoCdeMax + 1
            ' NoCdeMax returns -1 on failure, which gives 0 here; no order is inserted then.
            If Iden < 1 Then Return False
            Dim SQLCmd As System.Data.Common.DbCommand = MSSQLConnection.ConnectionInstance.m_DbConnection.CreateCommand()
            SQLCmd.CommandText = "INSERT INTO com_cde (no_cde) VALUES (" & Iden & ")"
            MSSQLConnection.ConnectionInstance.Open()
            Try
                ReturnValue = SQLCmd.ExecuteNonQuery() > 0
            Catch excep As System.Exception
                ReturnValue = False
            End Try
            MSSQLConnection.ConnectionInstance.Close()
            Return ReturnValue
        Catch e As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Removes an order together with its var_cdelig and com_cdelig rows. It returns True when the
    ''' batch affected at least one row in total, so an order with no lines still returns True if
    ''' its com_cde row existed, and an unknown order returns False.
    ''' </summary>
    Public Shared Function DeleteCommand(ByVal CMDID As Integer) As Boolean
        Try
            Dim ReturnValue As Boolean = True
            If MSSQLConnection.ConnectionInstance Is Nothing Then
                Throw New Exception("Client non connecté")
            End If
            Dim SQLCmd As System.Data.Common.DbCommand = MSSQLConnection.ConnectionInstance.m_DbConnection.CreateCommand()
            ' The three DELETE statements go out as one batch separated by line breaks, with the
            ' line-level tables emptied before the com_cde row.
            SQLCmd.CommandText = "DELETE FROM var_cdelig WHERE(no_cde =" & CMDID & ")" & vbCrLf _
                               & "DELETE FROM com_cdelig WHERE(no_cde =" & CMDID & ")" & vbCrLf _
                               & "DELETE FROM com_cde WHERE(no_cde =" & CMDID & ")"
            MSSQLConnection.ConnectionInstance.Open()
            Try
                ReturnValue = SQLCmd.ExecuteNonQuery() > 0
            Catch excep As System.Exception
                ReturnValue = False
            End Try
            MSSQLConnection.ConnectionInstance.Close()
            Return ReturnValue
        Catch e As Exception
            Return False
        End Try
    End Function

    Public Shared Function NewLine(ByVal CMDID As Integer) As Boolean
        Try
            Dim ReturnValue As Boolean = True
            If MSSQLConnection.ConnectionInstance Is Nothing Then
                Throw New Exception("Client non connecté")
            End If
            Dim Iden As Integer = NoLigneMax(CMDID) + 1
            ' A -1 from NoLigneMax makes Iden 0, so a failed read inserts nothing and returns
            ' False.
            If Iden < 1 Then Return False
            Dim SQLCmd As System.Data.Common.DbCommand = MSSQLConnection.ConnectionInstance.m_DbConnection.CreateCommand()
            SQLCmd.CommandText = "INSERT INTO com_cdelig (no_cde,no_lig,no_art,sc_error,sc_status) VALUES (" & CMDID & "," & Iden & ",'','',0)"
            MSSQLConnection.ConnectionInstance.Open()
            Try
                ReturnValue = SQLCmd.ExecuteNonQuery() > 0
            Catch excep As System.Exception
                ReturnValue = False
            End Try
            MSSQLConnection.ConnectionInstance.Close()
            Return ReturnValue
        Catch e As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes one line's var_cdelig rows and then its com_cdelig row in a single batch, returning
    ''' True when the batch affected any row.
    ''' </summary>
    Public Shared Function DeleteLine(ByVal CMDID As Integer, ByVal LINEID As Integer) As Boolean
        Try
            Dim ReturnValue As Boolean = True
            If MSSQLConnection.ConnectionInstance Is Nothing Then
                Throw New Exception("Client non connecté")
            End If
            Dim SQLCmd As System.Data.Common.DbCommand = MSSQLConnection.ConnectionInstance.m_DbConnection.CreateCommand()
            SQLCmd.CommandText = "DELETE FROM var_cdelig WHERE(no_cde =" & CMDID & " AND no_lig=" & LINEID & ")" & vbCrLf _
                               & "DELETE FROM com_cdelig WHERE(no_cde =" & CMDID & " AND no_lig=" & LINEID & ")"
            MSSQLConnection.ConnectionInstance.Open()
            Try
                ReturnValue = SQLCmd.ExecuteNonQuery() > 0
            Catch excep As System.Exception
                ReturnValue = False
            End Try
            MSSQLConnection.ConnectionInstance.Close()
            Return ReturnValue
        Catch e As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the no_art of one line with trailing spaces removed, or Nothing when the instance is
    ''' missing, the query fails, or no text value is found; e.g. a stored "AB12  " comes back as
    ''' "AB12".
    ''' </summary>
    Public Shared Function GetArticle(ByVal IdCommand As Integer, ByVal IdLigne As Integer) As String
        Try
            If MSSQLConnection.ConnectionInstance Is Nothing Then Return Nothing
            Dim SQLCmd As System.Data.Common.DbCommand = MSSQLConnection.ConnectionInstance.m_DbConnection.CreateCommand()
            SQLCmd.CommandText = "SELECT no_art FROM com_cdelig WHERE ( no_cde= " & IdCommand & " AND no_lig = " & IdLigne & " )"
            MSSQLConnection.ConnectionInstance.Open()
            Dim retvalue As String = Nothing
            Try
                ' TryCast gives Nothing for DBNull or for no matching row, so the trim runs only
                ' on real text.
                retvalue = TryCast(SQLCmd.ExecuteScalar(), String)
                If retvalue IsNot Nothing Then retvalue = retvalue.TrimEnd(New Char() {" "c})
            Catch
            End Try
            ' The inner Catch swallows query errors, so Close is reached whether or not the query
            ' failed.
            MSSQLConnection.ConnectionInstance.Close()
            Return retvalue
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Shared Function SetArticle(ByVal IdCommand As Integer, ByVal IdLigne As Integer, ByVal Article As String) As Boolean
        Try
            Dim r As Integer = 0
            If MSSQLConnection.ConnectionInstance Is Nothing Then Return False
            Dim SQLCmd As System.Data.Common.DbCommand = MSSQLConnection.ConnectionInstance.m_DbConnection.CreateCommand()
            SQLCmd.CommandText = "UPDATE com_cdelig SET  no_art = @no_art WHERE ( no_cde= " & IdCommand & " AND no_lig = " & IdLigne & " )"
            Dim ArticleParam As System.Data.Common.DbParameter = SQLCmd.CreateParameter()
            ArticleParam.ParameterName = "@no_art"
            ArticleParam.Value = If(Article, "")
            SQLCmd.Parameters.Add(ArticleParam)
            MSSQLConnection.ConnectionInstance.Open()
            Try
                r = SQLCmd.ExecuteNonQuery()
            Catch
            End Try
            MSSQLConnection.ConnectionInstance.Close()
            Return r > 0
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns the quantity of one line, or 0 when the instance is missing. When no line matches,
    ''' ExecuteScalar returns Nothing, which converts to 0. A NULL quantity fails the conversion and
    ''' a failed query throws, and both cases leave the starting value of 1.
    ''' </summary>
    Public Shared Function GetQuantity(ByVal IdCommand As Integer, ByVal IdLigne As Integer) As Integer
        Try
            Dim Ret As Integer = 1
            If MSSQLConnection.ConnectionInstance Is Nothing Then Return 0
            Dim SQLCmd As System.Data.Common.DbCommand = MSSQLConnection.ConnectionInstance.m_DbConnection.CreateCommand()
            SQLCmd.CommandText = "SELECT quantity FROM com_cdelig WHERE ( no_cde= " & IdCommand & " AND no_lig = " & IdLigne & " )"
            MSSQLConnection.ConnectionInstance.Open()
            Try
                Ret = SQLCmd.ExecuteScalar()
            Catch
            End Try
            MSSQLConnection.ConnectionInstance.Close()
            Return Ret
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Stores Nb as the quantity of one line and returns Nb whether the update changed a row,
    ''' matched nothing or failed. The missing-instance branch returns Nothing, which is 0 for
    ''' Integer, and an outer exception also gives 0, so a result of Nb does not confirm the write.
    ''' </summary>
    Public Shared Function SetQuantity(ByVal IdCommand As Integer, ByVal IdLigne As Integer, ByVal Nb As Integer) As Integer
        Try
            If MSSQLConnection.ConnectionInstance Is Nothing Then Return Nothing
            Dim SQLCmd As System.Data.Common.DbCommand = MSSQLConnection.ConnectionInstance.m_DbConnection.CreateCommand()
            SQLCmd.CommandText = "UPDATE com_cdelig SET  quantity = " & Nb & " WHERE ( no_cde= " & IdCommand & " AND no_lig = " & IdLigne & " )"
            MSSQLConnection.ConnectionInstance.Open()
            Try
                SQLCmd.ExecuteNonQuery()
            Catch

            End Try
            MSSQLConnection.ConnectionInstance.Close()
            Return Nb
        Catch ex As Exception
            Return 0
        End Try
    End Function

End Class
