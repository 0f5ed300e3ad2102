Imports System.Data.SqlClient
Imports SOLROTIA.FrameWork.Common
Imports SOLROTIA.FrameWork.Common.SOLROTIATools
Imports QuateTor.Interfaces

''' <summary>
''' Wraps one SQL Server target: connection details copied from a settings object, a database check
''' or create step that reports through message boxes, and helpers that read and write the
''' ConfigValues table keyed by CFG_NAME and CFG_JOBNAME.
''' </summary>
Public Class QuateTorDatabase

    ''' <summary>
    ''' Only read in LoadSettings, so later edits to the settings object reach this class only after
    ''' LoadSettings is called again.
    ''' </summary>
    Private Property Settings As QuateTorServerSettings
    ''' <summary>
    ''' The public connection properties are filled right away, so GetNewConnection can be used
    ''' directly after construction.
    ''' </summary>
    Public Sub New(settings As QuateTorServerSettings)
        Me.Settings = settings
        LoadSettings()
    End Sub

    Public Property Database As String = ""
    Public Property Server As String = ""
    Public Property User As String = ""
    Public Property Password As String = ""
    Public Property IntegratedSecurity As Boolean = False
    ''' <summary>
    ''' Set to True by DbCheckOrCreate when a check or create reports OK; nothing in this class sets
    ''' it back to False.
    ''' </summary>
    Public Property OK As Boolean = False

    ''' <summary>
    ''' Copies each setting into the matching property; WindowsAuthentication feeds
    ''' IntegratedSecurity.
    ''' </summary>
    Public Sub LoadSettings()
        Server = Settings.Server
        IntegratedSecurity = Settings.WindowsAuthentication
        User = Settings.User
        Password = Settings.Password
        Database = Settings.Database
    End Sub

    ''' <summary>
    ''' Rebuilt on every read from the current property values, so a change to Server, Database or
    ''' the credentials takes effect on the next GetNewConnection call.
    ''' </summary>
    Private ReadOnly Property Connectionstring As String
        Get
            Dim result As String = ""
            Try
                Dim sqlConnectionSB As New SqlConnectionStringBuilder
                sqlConnectionSB.PersistSecurityInfo = True
                ' With integrated security, user name and password are left out of the string;
                ' otherwise SQL login credentials are set and IntegratedSecurity keeps its builder
                ' default.
                If Not IntegratedSecurity Then
                    sqlConnectionSB.UserID = User
                    sqlConnectionSB.Password = Password
                Else
                    sqlConnectionSB.IntegratedSecurity = IntegratedSecurity
                End If

                sqlConnectionSB.InitialCatalog = Database
                sqlConnectionSB.DataSource = Server
                ' Timeout is in seconds; MultipleActiveResultSets lets several readers stay open
                ' on one connection.
                sqlConnectionSB.ConnectTimeout = 15
                sqlConnectionSB.MultipleActiveResultSets = True
                result = sqlConnectionSB.ConnectionString
            Catch ex As Exception
                'do nothing
            End Try
            ' If the builder rejected a value, the empty result is returned and the connection
            ' built from it carries no settings.
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Returns a new, unopened connection on each call; the caller opens and disposes it, as the
    ''' config methods below do with Using.
    ''' </summary>
    Public Function GetNewConnection() As SqlConnection
        Return New SqlConnection(Connectionstring)
    End Function

    ''' <summary>
    ''' Passes this object's current Server, Database, IntegratedSecurity, User and Password to the
    ''' full overload.
    ''' </summary>
    Public Function DbCheckOrCreate(create As Boolean, Optional ByRef errorMsg As String = "", Optional showMessageBox As Boolean = True) As Boolean
        Return DbCheckOrCreate(create, Server, Database, IntegratedSecurity, User, Password, errorMsg, showMessageBox)
    End Function

    ''' <summary>
    ''' Returns True only for an OK result. Each failure result fills errorMsg and, when
    ''' showMessageBox is True, also shows a critical message box with the same text split over two
    ''' lines. Any result not listed in the Select leaves errorMsg unchanged and returns False.
    ''' </summary>
    Public Function DbCheckOrCreate(create As Boolean, server As String, database As String, integratedSecurity As Boolean, user As String, password As String, Optional ByRef errorMsg As String = "", Optional showMessageBox As Boolean = True) As Boolean
        Dim result As Boolean = False
        Dim res As SOLROTIATools.Database.Result
        Dim ex As Exception = Nothing
        ' Every check and create is run as the Server tool module.
        Dim moduleName As SOLROTIATools.Database.SolrotiaTool = SOLROTIATools.Database.SolrotiaTool.Server
        If create = True Then
            res = SOLROTIATools.Database.Create(server, database, integratedSecurity, user, password, moduleName, ex)
        Else
            Dim whatDatabase As SOLROTIATools.Database.Message = SOLROTIATools.Database.Message.Application
            ' The LocalDB message kind is used only when both server and database equal the
            ' standard LocalDB values exactly (String.Equals is case-sensitive); a differently
            ' cased server name falls back to Application.
            If server.Equals(SOLROTIATools.Standard.LocalDb.Server) AndAlso database.Equals(SOLROTIATools.Standard.LocalDb.Database) Then whatDatabase = SOLROTIATools.Database.Message.LocalDB
            res = SOLROTIATools.Database.Check(server, database, integratedSecurity, user, password, moduleName, whatDatabase, ex)
        End If

        Select Case res
            Case SOLROTIATools.Database.Result.ErrorConnecting
                ' ex is the exception filled in by the check or create call above.
                errorMsg = My.Resources.Language.Msg_ErrorConnectingDatabase & ": " & ex.Message
                If showMessageBox = True Then
                    MsgBox(My.Resources.Language.Msg_ErrorConnectingDatabase & Environment.NewLine & ex.Message, MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
                End If
            Case SOLROTIATools.Database.Result.ErrorCreating
                errorMsg = My.Resources.Language.Msg_ErrorCreatingDatabase & ": " & ex.Message
                If showMessageBox = True Then
                    MsgBox(My.Resources.Language.Msg_ErrorCreatingDatabase & Environment.NewLine & ex.Message, MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
                End If
            Case SOLROTIATools.Database.Result.ErrorCreatingTables
                errorMsg = My.Resources.Language.Msg_ErrorCreatingTables & ": " & ex.Message
                If showMessageBox = True Then
                    MsgBox(My.Resources.Language.Msg_ErrorCreatingTables & Environment.NewLine & ex.Message, MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
                End If
            Case SOLROTIATools.Database.Result.NotExists
                ' This case carries no exception text; the message template is formatted with the
                ' database name instead.
                errorMsg = String.Format(My.Resources.Language.Msg_ErrorDatabaseNotExists, database)
                If showMessageBox = True Then
                    MsgBox(String.Format(My.Resources.Language.Msg_ErrorDatabaseNotExists, database), MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
                End If
            Case SOLROTIATools.Database.Result.OK
                OK = True
                result = True
                ' A success message appears only after a create, never after a plain check.
                If create = True AndAlso showMessageBox = True Then
                    MsgBox(String.Format(My.Resources.Language.Msg_DatabaseSuccessfullyCreated, database), MsgBoxStyle.Information, My.Resources.Language.Global_Title)
                End If
        End Select

        Return result
    End Function

    ''' <summary>
    ''' Looks up the value for the given job first and, if none is found, for the GLOBAL job;
    ''' returns True only when a row was found. paramValue gets defaultValue when no row matches or
    ''' on any error, including a Nothing jobName.
    ''' </summary>
    Public Function GetConfigValue(paramName As String, jobName As String, ByRef paramValue As String, Optional defaultValue As String = "") As Boolean
        Using Connection As SqlConnection = GetNewConnection()
            Try
                Connection.Open()
                ' Example: " de " trims to "de" (length 2), so the lookup goes straight to GLOBAL
                ' and the fallback below is skipped.
                If jobName.Trim.Length = 2 Then jobName = "GLOBAL" ' LC ISO Sprache
                Dim dSel As String = "SELECT CFG_VALUE FROM ConfigValues WHERE CFG_NAME = @name AND CFG_JOBNAME = @job"
                Dim dad As New SqlDataAdapter(dSel, Connection)
                ' A Nothing paramName is sent as an empty string rather than NULL, so the WHERE
                ' clause stays a plain equality test.
                dad.SelectCommand.Parameters.AddWithValue("@name", If(paramName, ""))
                dad.SelectCommand.Parameters.AddWithValue("@job", jobName)
                Dim dtVal As New DataTable
                dad.Fill(dtVal)
                ' Set before the row check so the no-match path ends with the default.
                paramValue = defaultValue
                If dtVal.Rows.Count > 0 Then
                    ' If several rows match, only the first one returned is used.
                    paramValue = ("") & dtVal.Rows(0)("CFG_VALUE")
                    Return True
                Else
                    ' The fallback runs only when the job was not already GLOBAL, which avoids
                    ' repeating the same query.
                    If Not jobName.Equals("GLOBAL") Then
                        ' A new adapter is built because the first one's @job parameter is bound
                        ' to the original job name.
                        dad = New SqlDataAdapter(dSel, Connection)
                        dad.SelectCommand.Parameters.AddWithValue("@name", If(paramName, ""))
                        dad.SelectCommand.Parameters.AddWithValue("@job", "GLOBAL")
                        dtVal = New DataTable
                        dad.Fill(dtVal)
                        If dtVal.Rows.Count > 0 Then
                            paramValue = ("") & dtVal.Rows(0)("CFG_VALUE")
                            Return True
                        End If
                    End If
                End If
            Catch ex As Exception
                paramValue = defaultValue
                Utils.Log(IRunContext.LogLevel.Warning, "GetConfigValue Error", ex)

            Finally
                ' Close errors are ignored so they cannot replace the method's return value or the
                ' logged error.
                If Connection IsNot Nothing Then
                    Try
                        Connection.Close()
                    Catch ex As Exception

                    End Try
                End If
            End Try
        End Using
        ' Reached when neither lookup found a row, or after an error.
        Return False
    End Function

    ''' <summary>
    ''' Returns every job's value for one setting name, keyed by CFG_JOBNAME; unlike GetConfigValue,
    ''' no GLOBAL substitution is done. On any error an empty dictionary is returned, never Nothing.
    ''' </summary>
    Public Function GetConfigList(paramName As String) As Dictionary(Of String, String)
        Using Connection As SqlConnection = GetNewConnection()
            Try
                Connection.Open()
                Dim dSel As String = "SELECT CFG_VALUE, CFG_JOBNAME FROM ConfigValues WHERE CFG_NAME = @name"
                Dim dad As New SqlDataAdapter(dSel, Connection)
                dad.SelectCommand.Parameters.AddWithValue("@name", If(paramName, ""))
                Dim dtVal As New DataTable
                dad.Fill(dtVal)
                ' Keys compare ignoring case under the current culture, so "Job1" and "JOB1" count
                ' as one entry.
                Dim dict As New Dictionary(Of String, String)(StringComparer.CurrentCultureIgnoreCase)
                For Each row As DataRow In dtVal.Rows
                    ' For duplicate job names the first row returned keeps its value and each
                    ' later one is only logged.
                    If Not dict.Keys.Contains(row("CFG_JOBNAME").ToString) Then
                        dict.Add(row("CFG_JOBNAME").ToString, row("CFG_VALUE").ToString)
                    Else
                        Utils.Log(IRunContext.LogLevel.Warning, $"ConfigValues from CFG_NAME = '{paramName}' has more then one row with CFG_JOBNAME '{row("CFG_JOBNAME").ToString}'", Nothing)
                    End If
                Next
                Return dict
            Catch ex As Exception
                Utils.Log(IRunContext.LogLevel.Warning, "GetConfigList Error", ex)
                Return New Dictionary(Of String, String)(StringComparer.CurrentCultureIgnoreCase)
            Finally
                If Connection IsNot Nothing Then
                    Try
                        Connection.Close()
                    Catch ex As Exception

                    End Try
                End If
            End Try
        End Using
    End Function

    ''' <summary>
    ''' A SELECT first decides between updating the existing row and inserting a new one with an
    ''' empty CFG_DESCRIPTION_GER. Returns True when at least one row was affected; errors are
    ''' logged and give False.
    ''' </summary>
    Public Function SetConfigValue(paramName As String, jobName As String, value As String) As Boolean
        Using Connection As SqlConnection = GetNewConnection()
            Try
                Connection.Open()
                ' Same two-letter rule as GetConfigValue, so two-letter job names read and write
                ' the same GLOBAL row.
                If jobName.Trim.Length = 2 Then jobName = "GLOBAL" ' LC ISO Sprache
                Dim dSel As String = "SELECT CFG_VALUE FROM ConfigValues WHERE CFG_NAME = @name AND CFG_JOBNAME = @job"
                Dim dad As New SqlDataAdapter(dSel, Connection)
                dad.SelectCommand.Parameters.AddWithValue("@name", If(paramName, ""))
                dad.SelectCommand.Parameters.AddWithValue("@job", jobName)
                Dim dtVal As New DataTable
                dad.Fill(dtVal)
                ' If several rows share this name and job, the UPDATE changes all of them.
                If dtVal.Rows.Count > 0 Then
                    dSel = "UPDATE ConfigValues SET CFG_VALUE=@value WHERE CFG_NAME = @name AND CFG_JOBNAME = @job"
                Else
                    dSel = "INSERT INTO ConfigValues (CFG_JOBNAME, CFG_NAME,  CFG_VALUE, CFG_DESCRIPTION_GER) VALUES ( @job, @name, @value, '')"
                End If
                ' One parameter set serves both statements, since UPDATE and INSERT both use @job,
                ' @name and @value.
                Using Command As SqlClient.SqlCommand = New SqlClient.SqlCommand(dSel, Connection)
                    Command.Parameters.AddWithValue("@job", jobName)
                    Command.Parameters.AddWithValue("@name", If(paramName, ""))
                    ' Nothing values are stored as empty strings.
                    Command.Parameters.AddWithValue("@value", If(value, ""))
                    If Command.ExecuteNonQuery > 0 Then
                        Return True
                    End If
                End Using
            Catch ex As Exception
                Utils.Log(IRunContext.LogLevel.Warning, "SetConfigValue Error", ex)
            Finally
                If Connection IsNot Nothing Then
                    Try
                        Connection.Close()
                    Catch ex As Exception

                    End Try
                End If
            End Try
        End Using
        Return False
    End Function

    ''' <summary>
    ''' Removes all rows for the name and job (after the two-letter GLOBAL rule) and returns True if
    ''' any were deleted. Errors, including a failed open, are swallowed without logging and give
    ''' False.
    ''' </summary>
    Public Function DeleteConfig(paramName As String, jobName As String) As Boolean
        Using Connection As SqlConnection = GetNewConnection()
            Try
                Connection.Open()
                If jobName.Trim.Length = 2 Then jobName = "GLOBAL" ' LC ISO Sprache
                Dim Selection As String = "DELETE FROM ConfigValues WHERE CFG_NAME = @name AND CFG_JOBNAME = @job"
                Using Command As SqlClient.SqlCommand = New SqlClient.SqlCommand(Selection, Connection)
                    Command.Parameters.AddWithValue("@name", If(paramName, ""))
                    Command.Parameters.AddWithValue("@job", jobName)
                    If Command.ExecuteNonQuery > 0 Then
                        Return True
                    End If
                End Using
            Catch ex As Exception
            Finally
                If Connection IsNot Nothing Then
                    Try
                        Connection.Close()
                    Catch ex As Exception

                    End Try
                End If
            End Try
        End Using
        Return False
    End Function

    ''' <summary>
    ''' Asks the tools library for the database names on Server using the current credentials. An
    ''' error is shown in a message box, and a Nothing list is replaced by an empty one, so callers
    ''' always get a list.
    ''' </summary>
    Public Function GetDatabases() As List(Of String)
        Dim errEx As Exception = Nothing
        Dim result As List(Of String) = SOLROTIATools.Database.GetList(Server, IntegratedSecurity, User, Password, errEx)
        If errEx IsNot Nothing Then
            MsgBox(errEx.Message, MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
        End If
        If result Is Nothing Then result = New List(Of String)
        Return result
    End Function

End Class
