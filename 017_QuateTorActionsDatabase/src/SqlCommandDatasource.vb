' Runs SQL text against a database described by a datasource dictionary held in a run-context
' variable, and stores the resulting DataTable in another variable. Run resolves the statement and
' loads it from a file when it ends in .sql. It then splits the text into batches at separator
' lines, builds one connection through the database class chosen by the Connector entry, and
' executes every batch in order on that connection. CheckDatasource is the gate the dictionary
' must pass before any connection values are read from it.
Imports System.Data
Imports System.IO
Imports System.ComponentModel
Imports System.Security
Imports QuateTor.Interfaces

<Action("{D7DE5D3A-09C3-4476-80A2-462E0B19EFDD}",
      Name:="SQL Command Datasource",
      Title:="SqlCommandDatasource_Title",
      Description:="SqlCommand_Description",
      Category:="SqlCommand_Category",
      Position:=2,
      AllowSubAction:=False)>
Public Class SqlCommandDatasource
    Implements IAction

#Region "Properties"

    ''' <summary>
    ''' the sql statement
    ''' </summary>
    ''' <returns></returns>
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayNameAttribute("SqlCommand_SqlStatement_DisplayName")>
    <DescriptionAttribute("SqlCommand_SqlStatement_Description")>
    <Required()>
    <File(QuateTor.Interfaces.FileAttribute.FileDialog.OpenFileDialog, "SqlCommand_SqlStatement_DialogTitle", "SqlCommand_SqlStatement_DialogFilter")>
    <SyntaxEditor(SyntaxEditorAttribute.SyntaxType.SQL, SyntaxEditorAttribute.IoType.File, False, "SqlCommand_SqlStatement_DisplayName", "SqlCommand_SqlStatement_DialogTitle", "SqlCommand_SqlStatement_DialogFilter")>
    <PropertyOrder(2)>
    Public Property SqlStatement() As String = ""


    'concrete data
    ''' <summary>
    ''' Datasource name
    ''' </summary>
    ''' <returns></returns>
    <CategoryOrder("Global_Category_Datasource", 2)>
    <DisplayNameAttribute("Global_Datasource_DisplayName")>
    <DescriptionAttribute("Global_Datasource_Description")>
    <DefaultValueAttribute("Global_Datasource_DefaultValue")>
    <PropertyOrder(1)>
    <Variable(True)>
    <Required()>
    Public Property Datasource() As String = My.Resources.Language.Global_Datasource_DefaultValue


    'Extended options
    ''' <summary>
    ''' http://www.connectionstrings.com/sql2005
    ''' CommandTimeout = 0 kein Timeout
    ''' </summary>
    ''' <returns></returns>
    <CategoryOrder("Global_Category_ExtendedOptions", 3)>
    <DisplayNameAttribute("SqlCommand_CommandTimeout_DisplayName")>
    <DescriptionAttribute("SqlCommand_CommandTimeout_Description")>
    <PropertyOrder(1)>
    Public Property CommandTimeout() As Integer = 3600


    'output variables
    ''' <summary>
    ''' Gefüllte Datatable der abfrage
    ''' </summary>
    ''' <returns></returns>
    <CategoryOrder("Global_Category_Output", 4)>
    <DisplayNameAttribute("SqlCommand_Datatable_DisplayName")>
    <DescriptionAttribute("SqlCommand_Datatable_Description")>
    <DefaultValueAttribute("SqlCommand_Datatable_DefaultValue")>
    <Required()>
    <Variable(True)>
    <PropertyOrder(1)>
    Public Property Datatable() As String = My.Resources.Language.SqlCommand_Datatable_DefaultValue

#End Region

    ''' <summary>
    ''' Both the statement and the output variable name are checked before anything is resolved,
    ''' read or opened.
    ''' </summary>
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        'Read sqlstatement
        If String.IsNullOrEmpty(SqlStatement) Then Throw New ApplicationException(My.Resources.Language.SqlCommand_Run_NoSqlStatement)
        If String.IsNullOrEmpty(Datatable) Then Throw New ApplicationException(My.Resources.Language.SqlCommand_Run_NoResultListVariable)
        'sqlstatement may point to file
        Dim sqlText As String = context.Variable.Resolve(SqlStatement)
        ' A resolved value such as queries\load.sql is passed through PathCompletion and read with
        ' its encoding taken from any byte order mark. Its content is then resolved again, so
        ' variable references inside the file are replaced too.
        If sqlText.EndsWith(".sql", StringComparison.OrdinalIgnoreCase) Then
            Dim sqlPath As String = context.PathCompletion(sqlText)
            If Not File.Exists(sqlPath) Then Throw New ApplicationException(String.Format(My.Resources.Language.SqlCommand_Run_SqlFileNotFound, sqlText))
            Using sr As StreamReader = New StreamReader(sqlPath, True)
                sqlText = sr.ReadToEnd
                sr.Close()
            End Using
            sqlText = context.Variable.Resolve(sqlText)
            'nehme sqlstatement aus der in die datei
            context.Log(IRunContext.LogLevel.Info, String.Format("{0} ({1}): {2}", My.Resources.Language.SqlCommandDatasource_Title, sqlPath, sqlText))
        Else
            context.Log(IRunContext.LogLevel.Info, String.Format("{0}: {1}", My.Resources.Language.SqlCommandDatasource_Title, sqlText))
        End If

        'Read datasource
        Dim source As Dictionary(Of String, Object) = context.Variable.Get(Me.Datasource)
        ' CheckDatasource requires the six connection keys; Provider is optional and defaults to
        ' an empty string below.
        If source Is Nothing OrElse Not CheckDatasource(source) Then Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Me.Datasource))
        Dim connector As String = If(source.ContainsKey("Connector"), source.Item("Connector").ToString, "")
        Dim server As Object = If(source.ContainsKey("Server"), source.Item("Server"), "")
        Dim databaseName As Object = If(source.ContainsKey("Database"), source.Item("Database"), "")
        Dim trustedConnection As Object = If(source.ContainsKey("IntegratedSecurity"), source.Item("IntegratedSecurity"), "")
        Dim user As Object = If(source.ContainsKey("User"), source.Item("User"), "")
        Dim password As SecureString = If(source.ContainsKey("Password"), source.Item("Password"), "")
        ' The SecureString password is turned into a plain String through NetworkCredential for
        ' BuildConnection.
        Dim unsecurePassword As String = New System.Net.NetworkCredential(String.Empty, password).Password
        Dim providerString As Object = If(source.ContainsKey("Provider"), source.Item("Provider"), "")


        'Wandle den Sqlstatement in eine Liste zum abarbeiten der Schritte
        Dim Sqlstatements As New List(Of String)
        Dim currentStatement As String = String.Empty
        ' A GO line is appended so the last batch is always flushed. Lines are split on CRLF and
        ' compared with spaces removed and in upper case, so go, GO; and a lone ; each end a
        ' batch. For example, SELECT 1, GO, SELECT 2 yields the two statements SELECT 1 and SELECT
        ' 2.
        For Each line As String In Split(String.Format("{0}{1}GO", sqlText, vbCrLf), vbCrLf)
            Dim GoLine As String = line.Replace(" ", "").ToUpper
            If GoLine = "GO" OrElse GoLine = "GO;" OrElse GoLine = ";" Then
                ' Batches made only of line breaks are dropped, so repeated separators add no
                ' empty statements; trailing line breaks are then trimmed from each kept batch.
                If Not String.IsNullOrWhiteSpace(Replace(currentStatement, vbCrLf, "")) Then
                    'Entferne vor und ende enters
                    While currentStatement.EndsWith(vbCrLf)
                        currentStatement = currentStatement.Substring(0, currentStatement.Length - vbCrLf.Length)
                    End While
                    'Füge sqlstament hinzu
                    Sqlstatements.Add(currentStatement)
                    currentStatement = String.Empty
                End If
            Else
                currentStatement &= line & vbCrLf
            End If
        Next
        Dim db As IDatabase = Nothing
        Dim connection As IDbConnection = Nothing
        Dim resultTable As DataTable = Nothing
        ' Connector 1 picks the MsSql class, 2 picks OleDb and 3 picks Odbc; the value is compared
        ' as text.
        Select Case connector
            Case "1" : db = New DatabaseMsSql()
            Case "2" : db = New DatabaseOleDb()
            Case "3" : db = New DatabaseOdbc()
        End Select
        'Verbindung öffnen 
        Try
            ' Connection errors are wrapped in a general message, and the original exception is
            ' kept as the inner exception.
            connection = db.BuildConnection(providerString, server, databaseName, user, unsecurePassword, trustedConnection)
        Catch ex As Exception
            Throw New ApplicationException(My.Resources.Language.SqlCommand_Run_ConnectionError, ex)
        End Try
        'Sqlstatement Ausführen 
        Try
            ' Each batch overwrites resultTable, so only the table from the last batch is kept,
            ' and the output variable is set only when that table is not Nothing; with three
            ' batches, the third one's result is stored.
            For Each sql As String In Sqlstatements
                resultTable = db.Read(connection, sql, CommandTimeout)
            Next
        Catch ex As Exception
            ' The message quotes the whole SQL text, not just the batch that failed.
            Throw New ApplicationException(String.Format(My.Resources.Language.SqlCommand_Run_SqlError, sqlText), ex)
        Finally
            ' Runs after both success and failure of the batches, so the connection is closed and
            ' disposed before Run continues or rethrows.
            connection.Close()
            connection.Dispose()
            GC.Collect()
        End Try
        'Datatable zuweisen
        If Not resultTable Is Nothing Then context.Variable.Set(Me.Datatable, resultTable)
    End Sub

    ''' <summary>
    ''' Returns True only when all six keys are present; their values are not examined, and extra
    ''' keys such as Provider are ignored.
    ''' </summary>
    Public Shared Function CheckDatasource(datasource As Dictionary(Of String, Object)) As Boolean
        Dim expectedKeys As New List(Of String) From {
            "Connector",
            "Server",
            "Database",
            "IntegratedSecurity",
            "User",
            "Password"
        }
        For Each key As String In expectedKeys
            If Not datasource.Keys.Contains(key) Then Return False
        Next
        Return True
    End Function
End Class
