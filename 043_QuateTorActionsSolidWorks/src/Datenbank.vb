''' <summary>
''' Wraps ADO.NET access to a SQL Server database for several tasks: opening a connection, reading a
''' query into a DataTable, writing that table's changes back, running plain statements, and making
''' sure a result table exists with the expected columns. DatenLesen stores its SELECT text in the
''' table's ExtendedProperties under "SELECT", and DatenSchreiben reads it back from there. Only a
''' table that carries that property can be written back. When SqlCommandBuilder cannot produce
''' UPDATE and DELETE commands, DatenSchreiben_DA_MSSQL builds them by parsing the builder's INSERT
''' text with three small string scanners. TabellePrüfen uses DatenLesen and DatenSQL to add missing
''' columns or create the table, and ConnectionAufbauen supplies the opened connection the other
''' methods take as their first argument.
''' </summary>
Friend Class Datenbank

#Region "Methoden..."
    ''' <summary>
    ''' Returns Nothing instead of throwing for any failure, such as a bad query or a missing table.
    ''' This happens because the outer Catch swallows what the inner Catch rethrows, and
    ''' TabellePrüfen relies on this to detect an unreadable table.
    ''' </summary>
    Public Function DatenLesen(ByVal cn As SqlClient.SqlConnection, ByVal SQL As String) As DataTable

        Dim objTab As DataTable = New DataTable

        Try
            ' The query text is kept on the table itself so that DatenSchreiben can later rebuild
            ' the same SELECT for its command builder.
            objTab.ExtendedProperties.Add("SELECT", SQL)

            Using objCmd As New SqlClient.SqlCommand
                Using objDa As New SqlClient.SqlDataAdapter

                    Try
                        objCmd.Connection = cn
                        ' The timeout is in seconds, so a query may run for up to one hour before
                        ' it is aborted.
                        objCmd.CommandTimeout = 3600
                        objCmd.CommandType = CommandType.Text
                        objCmd.CommandText = SQL

                        objDa.SelectCommand = objCmd
                        objDa.Fill(objTab)

                    Catch ex As Exception
                        Throw ex
                    End Try

                End Using
            End Using

        Catch ex As Exception
            objTab = Nothing
        End Try

        Return objTab

    End Function
    ''' <summary>
    ''' Writes the inserted, changed and deleted rows of Tabelle back with SqlDataAdapter.Update. It
    ''' returns True once the update completes, and every failure propagates as an exception rather
    ''' than as False.
    ''' </summary>
    Public Function DatenSchreiben(ByVal cn As SqlClient.SqlConnection, ByVal Tabelle As DataTable) As Boolean

        Using objCmd As New SqlClient.SqlCommand
            Using objDa As New SqlClient.SqlDataAdapter
                Using objCb As New SqlClient.SqlCommandBuilder(objDa)

                    Try
                        objCmd.Connection = cn
                        objCmd.CommandTimeout = 3600
                        objCmd.CommandType = CommandType.Text
                        ' The SELECT stored by DatenLesen tells the command builder which table
                        ' and columns to target, and the builder derives its INSERT, UPDATE and
                        ' DELETE statements from it.
                        objCmd.CommandText = CStr(Tabelle.ExtendedProperties("SELECT"))
                        objDa.SelectCommand = objCmd
                        objDa.InsertCommand = objCb.GetInsertCommand

                        ' SqlCommandBuilder throws when the SELECT exposes no key or unique
                        ' column. In that case both commands are built by hand, while the
                        ' builder's INSERT is kept.
                        Try
                            objDa.UpdateCommand = objCb.GetUpdateCommand
                            objDa.DeleteCommand = objCb.GetDeleteCommand
                        Catch ex As Exception
                            DatenSchreiben_DA_MSSQL(cn, objDa)
                        End Try

                        ' Update applies each row according to its RowState, using the insert,
                        ' update or delete command set above.
                        objDa.Update(Tabelle)

                    Catch ex As Exception
                        Throw ex
                    End Try

                End Using
            End Using
        End Using

        Return True

    End Function
    Private Sub DatenSchreiben_DA_MSSQL(ByVal cn As SqlClient.SqlConnection, ByVal da As SqlClient.SqlDataAdapter)

        Dim UPDATE As String
        Dim WHERE As String
        Dim TBNAME As String
        Dim FELDER As String
        Dim WERTE As String
        Dim iPos1 As Integer
        Dim iPos2 As Integer
        Dim iPosInsert As Integer
        Dim Wert As String
        Dim Feld As String

        Dim dtTabellenschema As DataTable = New DataTable

        ' FillSchema runs the adapter's SELECT to get column metadata, so that AllowDBNull is
        ' known for each column when the WHERE clause is built below.
        da.FillSchema(dtTabellenschema, SchemaType.Source)

        '//////// ermittle Felder und Datenquellen aus InsertCommand des DataAdapters
        ' z.B. INSERT INTO table (x,y,z) VALUES ( @x, @y, @z) 
        'Es ist nicht möglich, mittels der Framework-Routinen UPDATE- und DELETE-Command zu erzeugen
        Wert = da.InsertCommand.CommandText

        ' iPosInsert ends on the closing bracket of the table name. The next scan therefore finds
        ' the parenthesized column list, and the scan after that finds the VALUES list.
        iPosInsert = 1
        TBNAME = DatenSchreiben_DA_GetNextKlammerwert(Wert, iPosInsert)
        If TBNAME = "" Then Exit Sub
        FELDER = DatenSchreiben_DA_GetNextListe(Wert, iPosInsert)
        If FELDER = "" Then Exit Sub
        WERTE = DatenSchreiben_DA_GetNextListe(Wert, iPosInsert)
        If WERTE = "" Then Exit Sub

        da.DeleteCommand = New SqlClient.SqlCommand
        da.DeleteCommand.Connection = cn
        da.UpdateCommand = New SqlClient.SqlCommand
        da.UpdateCommand.Connection = cn

        'Felderzuordnung
        UPDATE = "UPDATE [" & TBNAME & "] SET "

        ' WHERE-Bedingung aufbauen
        WHERE = " WHERE 0=0 "
        'Startposition bestimmen
        iPos1 = 1
        ' iPos1 walks the field list and iPos2 walks the parameter list in step, so the n-th
        ' parameter is paired with the n-th bracketed column name.
        iPos2 = 1
        Do
            'Parametername referenzieren
            Wert = DatenSchreiben_DA_GetNextKommawert(WERTE, iPos2)
            ' An empty result ends the loop. After the last parameter iPos2 points past the end of
            ' WERTE, so the next call yields an empty string.
            If Wert = "" Then Exit Do
            'zugehörigen (Klammer-begrenzten) Spaltennamen finden
            Feld = DatenSchreiben_DA_GetNextKlammerwert(FELDER, iPos1)
            If Feld = "" Then Exit Do
            ' The parameter is looked up by name in the builder's INSERT command to copy its type,
            ' size and source column.
            With da.InsertCommand.Parameters(Wert)
                ' Both commands bind this parameter to the row's Original values, so they match
                ' the row as it was read, not as it is now.
                da.DeleteCommand.Parameters.Add(Wert, .SqlDbType, .Size, .SourceColumn).SourceVersion = DataRowVersion.Original
                da.UpdateCommand.Parameters.Add(Wert, .SqlDbType, .Size, .SourceColumn).SourceVersion = DataRowVersion.Original

                ' Plain equality never matches NULL, so for a nullable column the condition also
                ' accepts both sides being NULL. For nullable column a with @p1 it adds AND (([a]
                ' IS NULL AND @p1 IS NULL) OR ([a]=@p1)).
                If dtTabellenschema.Columns.Item(.SourceColumn).AllowDBNull Then
                    WHERE = WHERE & " AND (([" & Feld & "] IS NULL AND " & Wert & " IS NULL) OR ([" & Feld & "]=" & Wert & ")) "
                Else
                    WHERE = WHERE & " AND ([" & Feld & "]=" & Wert & ") "
                End If

                ' The new value gets a second parameter with the suffix neu, bound to Current. For
                ' example, @p1neu gives SET [a]=@p1neu while WHERE still compares with @p1.
                da.UpdateCommand.Parameters.Add(Wert & "neu", .SqlDbType, .Size, .SourceColumn).SourceVersion = DataRowVersion.Current
                UPDATE = UPDATE & " [" & Feld & "]=" & Wert & "neu,"
            End With
        Loop

        ' WHERE 0=0 lets every appended condition begin with AND. Mid drops the loop's trailing
        ' comma from UPDATE, so for columns a and b the result is UPDATE [T] SET [a]=@p1neu,
        ' [b]=@p2neu WHERE 0=0 AND ...
        da.DeleteCommand.CommandText = "DELETE FROM [" & TBNAME & "] " & WHERE
        da.UpdateCommand.CommandText = Mid(UPDATE, 1, Len(UPDATE) - 1) & WHERE

    End Sub
    ''' <summary>
    ''' Returns the text between the next [ at or after iPosition and the following ], leaving
    ''' iPosition on that ]. For "[a], [b]" from position 1 it returns a with iPosition 3, and the
    ''' next call returns b with iPosition 8. With no [ it returns an empty string and leaves
    ''' iPosition unchanged; with a [ but no ] it sets iPosition to 0.
    ''' </summary>
    Private Function DatenSchreiben_DA_GetNextKlammerwert(ByVal sSearch As String, ByRef iPosition As Integer) As String

        Dim iPos As Integer

        iPos = InStr(iPosition, sSearch, "[")
        If iPos <> 0 Then
            iPosition = InStr(iPos, sSearch, "]")
            If iPosition <> 0 Then
                Return Mid(sSearch, iPos + 1, iPosition - iPos - 1)
            End If
        End If

        Return ""

    End Function
    ''' <summary>
    ''' Uses the same scan as DatenSchreiben_DA_GetNextKlammerwert, but between ( and the next ), so
    ''' the returned list ends at the first closing parenthesis.
    ''' </summary>
    Private Function DatenSchreiben_DA_GetNextListe(ByVal sSearch As String, ByRef iPosition As Integer) As String

        Dim iPos As Integer

        iPos = InStr(iPosition, sSearch, "(")
        If iPos <> 0 Then
            iPosition = InStr(iPos, sSearch, ")")
            If iPosition <> 0 Then
                Return Mid(sSearch, iPos + 1, iPosition - iPos - 1)
            End If
        End If

        Return ""

    End Function
    Private Function DatenSchreiben_DA_GetNextKommawert(ByVal sSearch As String, ByRef iPosition As Integer) As String

        Dim iPos2 As Integer

        iPos2 = InStr(iPosition, sSearch, ",")
        If iPos2 = 0 Then
            DatenSchreiben_DA_GetNextKommawert = Trim(Mid(sSearch, iPosition, Len(sSearch) + 1 - iPosition))
            iPosition = Len(sSearch) + 1
        Else
            DatenSchreiben_DA_GetNextKommawert = Trim(Mid(sSearch, iPosition, iPos2 - iPosition))
            iPosition = iPos2 + 1
        End If

    End Function
    ''' <summary>
    ''' Runs a statement that returns no rows and returns ExecuteNonQuery's count of affected rows,
    ''' which is -1 for statements such as CREATE or ALTER TABLE. Errors propagate to the caller.
    ''' </summary>
    Public Function DatenSQL(ByVal cn As SqlClient.SqlConnection, ByVal SQL As String) As Integer

        Dim RowCount As Integer

        Using objCmd As New SqlClient.SqlCommand

            Try
                objCmd.Connection = cn
                objCmd.CommandTimeout = 3600
                objCmd.CommandType = CommandType.Text
                objCmd.CommandText = SQL
                RowCount = objCmd.ExecuteNonQuery

            Catch ex As Exception
                Throw ex
            End Try

        End Using

        Return RowCount

    End Function
    ''' <summary>
    ''' Returns an already opened connection, which the caller must close. With Windows
    ''' authentication, benutzer and kennwort are not used.
    ''' </summary>
    Public Function ConnectionAufbauen(ByVal server As String, ByVal datenbank As String, ByVal benutzer As String, ByVal kennwort As String, ByVal windowsAuthentifizierung As Boolean) As SqlClient.SqlConnection

        Dim sb As SqlClient.SqlConnectionStringBuilder = New SqlClient.SqlConnectionStringBuilder()
        Dim cn As SqlClient.SqlConnection = New SqlClient.SqlConnection()

        With sb
            ' PersistSecurityInfo keeps the password readable in the connection's ConnectionString
            ' after opening.
            .PersistSecurityInfo = True
            .IntegratedSecurity = windowsAuthentifizierung
            If Not windowsAuthentifizierung Then
                .UserID = benutzer
                .Password = kennwort
            End If
            .InitialCatalog = datenbank
            .DataSource = server
            ' ConnectTimeout is in seconds. us_english fixes the session language, which governs
            ' how date strings are interpreted, and MultipleActiveResultSets allows several open
            ' readers on this one connection.
            .ConnectTimeout = 15
            .CurrentLanguage = "us_english"
            .MultipleActiveResultSets = True
        End With

        cn.ConnectionString = sb.ConnectionString

        Try
            ' Only SqlException is caught and rethrown here; any other exception from Open
            ' propagates unchanged.
            cn.Open()
        Catch ex As SqlClient.SqlException
            Throw ex
        End Try

        Return cn

    End Function
    ''' <summary>
    ''' Makes sure the result table exists with the expected columns. If the table can be read,
    ''' missing columns are added one by one; otherwise the table is created. It returns False when
    ''' an ALTER throws, while an error during CREATE TABLE is thrown to the caller.
    ''' </summary>
    Public Function TabellePrüfen(ByVal cn As SqlClient.SqlConnection, ByVal TabellenName As String) As Boolean

        Dim Tabelle As DataTable = Nothing
        Dim sSQL As String
        ' Doubling ] lets a name that contains ] stand inside the bracket-delimited identifiers
        ' used below, so a]b becomes [a]]b].
        Dim sTab As String = Replace(TabellenName, "]", "]]")

        Try
            ' WHERE 1=0 returns no rows but still the full column list. Nothing here means the
            ' read failed, and the table is then treated as absent.
            Tabelle = DatenLesen(cn, "SELECT * FROM [" & sTab & "] WHERE 1=0")
            If Not Tabelle Is Nothing Then
                ' Each check adds one column the table may lack. Every added column is nullable,
                ' so existing rows stay valid.
                If Tabelle.Columns.Contains("Konfiguration") = False Then
                    sSQL = "ALTER TABLE [" & sTab & "] ADD [Konfiguration] [varchar](255) NULL "
                    If DatenSQL(cn, sSQL) = -2 Then
                        Return False
                    End If
                End If
                If Tabelle.Columns.Contains("JobLaufGUID") = False Then
                    sSQL = "ALTER TABLE [" & sTab & "] ADD [JobLaufGUID] [varchar](50) NULL "
                    If DatenSQL(cn, sSQL) = -2 Then
                        Return False
                    End If
                End If
                If Tabelle.Columns.Contains("JobLaufStart") = False Then
                    sSQL = "ALTER TABLE [" & sTab & "] ADD [JobLaufStart] [datetime] NULL "
                    If DatenSQL(cn, sSQL) = -2 Then
                        Return False
                    End If
                End If
                If Tabelle.Columns.Contains("Ladezeit") = False Then
                    sSQL = "ALTER TABLE [" & sTab & "] ADD [Ladezeit] [Decimal](38,4) NULL "
                    If DatenSQL(cn, sSQL) = -2 Then
                        Return False
                    End If
                End If
                If Tabelle.Columns.Contains("Dateigroesse") = False Then
                    sSQL = "ALTER TABLE [" & sTab & "] ADD [Dateigroesse] [bigint] NULL "
                    If DatenSQL(cn, sSQL) = -2 Then
                        Return False
                    End If
                End If
                If Tabelle.Columns.Contains("Zeichnungsfehler") = False Then
                    sSQL = "ALTER TABLE [" & sTab & "] ADD [Zeichnungsfehler] [float] NULL "
                    If DatenSQL(cn, sSQL) = -2 Then
                        Return False
                    End If
                End If
                If Tabelle.Columns.Contains("WhatsWrongText") = False Then
                    sSQL = "ALTER TABLE [" & sTab & "] ADD [WhatsWrongText] [varchar](MAX) NULL "
                    If DatenSQL(cn, sSQL) = -2 Then
                        Return False
                    End If
                End If
            End If
        Catch ex As Exception
            Return False
        End Try

        Try
            ' A failure in the checks above returns False, so Tabelle is Nothing here unless the
            ' read succeeded.
            If Tabelle Is Nothing Then
                'doch, die Tabelle muss angelegt werden
                sSQL = "CREATE TABLE [" & sTab & "] ( "
                ' GUID is the only NOT NULL column and becomes the clustered primary key. The
                ' columns checked above are part of the definition, so a newly created table needs
                ' no ALTER.
                sSQL = sSQL & vbTab & "[GUID] [varchar](50) NOT NULL, "
                sSQL = sSQL & vbTab & "[Datum] [datetime] NULL,"
                sSQL = sSQL & vbTab & "[JobName] [varchar](255) NULL,"
                sSQL = sSQL & vbTab & "[JobDatei] [varchar](255) NULL,"
                sSQL = sSQL & vbTab & "[Dokument] [varchar](255) NULL,"
                sSQL = sSQL & vbTab & "[DokumentPfad] [varchar](255) NULL,"
                sSQL = sSQL & vbTab & "[Konfiguration] [varchar](255) NULL,"
                sSQL = sSQL & vbTab & "[JobLaufGUID] [varchar](50) NULL,"
                sSQL = sSQL & vbTab & "[JobLaufStart] [datetime] NULL,"
                sSQL = sSQL & vbTab & "[Dichte] [float] NULL,"
                sSQL = sSQL & vbTab & "[Masse] [float] NULL,"
                sSQL = sSQL & vbTab & "[Volumen] [float] NULL,"
                sSQL = sSQL & vbTab & "[Oberflaeche] [float] NULL,"
                sSQL = sSQL & vbTab & "[Massenmittelpunkt_X] [float] NULL,"
                sSQL = sSQL & vbTab & "[Massenmittelpunkt_Y] [float] NULL,"
                sSQL = sSQL & vbTab & "[Massenmittelpunkt_Z] [float] NULL,"
                sSQL = sSQL & vbTab & "[Traegheitsmomente_Lxx] [float] NULL,"
                sSQL = sSQL & vbTab & "[Traegheitsmomente_Lxy] [float] NULL,"
                sSQL = sSQL & vbTab & "[Traegheitsmomente_Lxz] [float] NULL,"
                sSQL = sSQL & vbTab & "[Traegheitsmomente_Lyx] [float] NULL,"
                sSQL = sSQL & vbTab & "[Traegheitsmomente_Lyy] [float] NULL,"
                sSQL = sSQL & vbTab & "[Traegheitsmomente_Lyz] [float] NULL,"
                sSQL = sSQL & vbTab & "[Traegheitsmomente_Lzx] [float] NULL,"
                sSQL = sSQL & vbTab & "[Traegheitsmomente_Lzy] [float] NULL,"
                sSQL = sSQL & vbTab & "[Traegheitsmomente_Lzz] [float] NULL,"
                sSQL = sSQL & vbTab & "[Zeichnungsfehler] [float] NULL,"
                sSQL = sSQL & vbTab & "[WhatsWrong] [int] NULL,"
                sSQL = sSQL & vbTab & "[WhatsWrongText] [varchar](MAX) NULL,"
                sSQL = sSQL & vbTab & "[TotalRebuildTime] [float] NULL,"
                sSQL = sSQL & vbTab & "[Ladezeit] [Decimal](38,4) NULL,"
                sSQL = sSQL & vbTab & "[Dateigroesse] [bigint] NULL,"
                sSQL = sSQL & vbTab & "[SW_Version] [int] NULL,"
                sSQL = sSQL & vbTab & "[SW_SP] [float] NULL,"
                sSQL = sSQL & vbTab & "[SW_CurrentVersion] [varchar](255) NULL,"
                sSQL = sSQL & vbTab & "[SW_HotFixes] [varchar](255) NULL,"
                ' The constraint name is built from the table name, so each table gets its own
                ' primary key name.
                sSQL = sSQL & "   CONSTRAINT [PK_" & sTab & "] PRIMARY KEY CLUSTERED ([GUID]))"
                If DatenSQL(cn, sSQL) = -2 Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return True
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Function
#End Region


End Class
