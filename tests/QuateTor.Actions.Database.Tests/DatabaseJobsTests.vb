Imports System.IO
Imports Xunit
Imports QuateTor.Actions.Database.Tests.DbJob

''' <summary>
''' The tests build steps of the database plug-in and run them through DbJob. Server, Database and
''' DatasourceStep come from the imported DbJob members.
''' </summary>
Public Class DatabaseJobsTests

    ''' <summary>
    ''' The same as Act, but for the database plug-in's assembly.
    ''' </summary>
    Private Shared Function Db(type As String, ParamArray props As Object()) As Xml.Linq.XElement
        Return [Step]("QuateTor.Actions.Database", type, props)
    End Function

    ''' <summary>Batches of a .sql file split on GO and ";" lines run on one connection; the last one's table is kept.</summary>
    <Fact>
    Public Sub SqlCommandDatasourceWritesAndReadsRows()
        Dim dir = TempDir()
        ' A GO line and a " ; " line split the file into three batches. %MIN% inside the file
        ' resolves to 1, so the final SELECT returns both rows ordered by Nr.
        File.WriteAllText(Path.Combine(dir, "fill.sql"), "INSERT INTO Parts VALUES (1, N'Nut')" & vbCrLf & "GO" & vbCrLf & "INSERT INTO Parts VALUES (2, N'Bolt')" & vbCrLf & " ; " & vbCrLf & "SELECT Nr, Name FROM Parts WHERE Nr >= %MIN% ORDER BY Nr")
        ' The CREATE is given inline as the statement, while the fill batches are named by file.
        ' fill.sql lies in dir, the folder handed to DbJob.
        Dim run As New DbJob(dir, DatasourceStep(),
            Db("SqlCommandDatasource", "Datasource", "%DS%", "Datatable", "%T%", "SqlStatement", "CREATE TABLE Parts (Nr int, Name nvarchar(50))"),
            [Step]("QuateTor.Actions.Common", "SetVariable", "Name", "%MIN%", "Value", "1"),
            Db("SqlCommandDatasource", "Datasource", "%DS%", "Datatable", "%T%", "SqlStatement", "fill.sql"),
            Db("ResultlistInfo", "Datatable", "%T%", "Type", "RowCount", "Variable", "%ROWS%"),
            Db("Resultlist", "Datatable", "%T%", "Row", "2", "Column", """Name""", "Variable", "%NAME%"))
        Assert.Null(run.Error)
        ' Both inserted rows were kept, and row 2 of the ordered result, read from the quoted
        ' column name, is "Bolt".
        Assert.Equal(2, run.Var("ROWS"))
        Assert.Equal("Bolt", run.Var("NAME"))
    End Sub

    <Fact>
    Public Sub QuateTorServerJobCreateInsertsJob()
        ' The job name holds a variable reference, and the parameter has two lines, one with an
        ' apostrophe.
        Dim run As New DbJob(TempDir(), DatasourceStep(),
            Db("QuateTorServerJobCreate", "Datasource", "%DS%", "JobName", "Print %JOB_ID%x", "Parameter", "a" & Environment.NewLine & "O'Neil",
               "User", "me", "Machine", "pc1", "Priority", 3, "JobId", "%ID%"),
            Db("SqlCommandDatasource", "Datasource", "%DS%", "Datatable", "%T%", "SqlStatement", "SELECT JOB_TYP, JOB_PARAMETER, JOB_FROMMACHINE, JOB_STATE, JOB_PRIORITY FROM JOBLIST WHERE JOB_ID = %ID%"))
        Assert.Null(run.Error)
        Dim row = CType(run.Var("T"), DataTable).Rows(0)
        Assert.True(CInt(run.Var("ID")) > 0)
        ' Each parameter line is wrapped in "<:" and ":>" and joined, with the apostrophe kept.
        ' State 0 and priority 3 come back as text.
        Assert.Equal({"CUST", "<:a:><:O'Neil:>", "pc1", "0", "3"}, row.ItemArray.Select(Function(v) v.ToString()))
        ' This step has neither a job name nor a datasource, yet the name error comes first. The
        ' next job, with a name, gets the datasource error, which shows the order of the checks.
        Assert.Equal("The property ""Job name"" has no contents.", New DbJob(TempDir(), Db("QuateTorServerJobCreate", "JobName", "")).Error.Message)
        Assert.Equal("The variable ""Datasource"" holds no datasource.", New DbJob(TempDir(), Db("QuateTorServerJobCreate", "JobName", "x")).Error.Message)
    End Sub

    ''' <summary>The older step with its own connection properties; its errors tell the connection from the statement.</summary>
    <Fact>
    Public Sub SqlCommandConnectorsAndErrors()
        ' The helper builds a SqlCommand step that brings its own connection settings instead of a
        ' datasource variable.
        Dim inline = Function(connector As String, sql As String) Db("SqlCommand", "Connector", connector, "Server", Server, "Database", DbJob.Database,
                                                                     "IntegratedSecurity", False, "User", "sa", "Password", "x", "SqlStatement", sql, "Datatable", "%T%")
        Dim run As New DbJob(TempDir(), inline("MicrosoftSqlServer", "SELECT COUNT(*) AS N FROM MetaData"))
        Assert.Null(run.Error)
        ' COUNT(*) always returns exactly one row.
        Assert.Equal(1, CType(run.Var("T"), DataTable).Rows.Count)

        Dim bad As New DbJob(TempDir(), inline("MicrosoftSqlServer", "SELECT * FROM NoSuchTable"))
        ' The message carries the statement that failed.
        Assert.Equal("Error running the SQL statement: SELECT * FROM NoSuchTable", bad.Error.Message)
        ' A statement ending in .sql is taken as a file name, so a missing file is reported
        ' instead of being run as SQL.
        Assert.Equal("The SQL file ""none.sql"" was not found.", New DbJob(TempDir(), inline("MicrosoftSqlServer", "none.sql")).Error.Message)
    End Sub

    ''' <summary>ODBC through unixODBC and the SQLite driver; the data source is a DSN of an odbc.ini.</summary>
    <Fact>
    Public Sub OdbcDatasource()
        Dim dir = TempDir()
        ' odbc.ini defines the DSN qtodbc with its database file in dir. ODBCINI points the driver
        ' manager at it for the rest of the process.
        File.WriteAllText(Path.Combine(dir, "odbc.ini"), "[qtodbc]" & vbLf & "Driver=SQLite3" & vbLf & "Database=" & Path.Combine(dir, "odbc.db") & vbLf)
        Environment.SetEnvironmentVariable("ODBCINI", Path.Combine(dir, "odbc.ini"))
        ' Lines holding only ";" split the file into three statements.
        File.WriteAllText(Path.Combine(dir, "odbc.sql"), "CREATE TABLE t (a int)" & vbCrLf & ";" & vbCrLf & "INSERT INTO t VALUES (7)" & vbCrLf & ";" & vbCrLf & "SELECT a FROM t")
        ' For Odbc, Server holds the driver name and Database holds the DSN name.
        Dim run As New DbJob(dir,
            Db("Datasource", "Connector", "Odbc", "Server", "SQLite3", "Database", "qtodbc", "Datasource", "%ODBC%"),
            Db("SqlCommandDatasource", "Datasource", "%ODBC%", "Datatable", "%T%", "SqlStatement", "odbc.sql"),
            Db("Resultlist", "Datatable", "%T%", "Row", "1", "Column", "1", "Variable", "%A%"))
        Assert.Null(run.Error)
        Assert.Equal(7, CInt(run.Var("A")))
    End Sub

    ''' <summary>Row and column rules of the result list steps, on a table of one row and columns Nr and "3".</summary>
    <Fact>
    Public Sub ResultlistRules()
        ' The one-row table has columns Nr and "3". This lets a column number be told apart from a
        ' column whose name is a number.
        Dim read = Function(row As String, column As String) New DbJob(TempDir(), DatasourceStep(),
            Db("SqlCommandDatasource", "Datasource", "%DS%", "Datatable", "%T%", "SqlStatement", "SELECT 5 AS Nr, N'five' AS [3]"),
            Db("ResultlistInfo", "Datatable", "%T%", "Type", "ColumnCount", "Variable", "%C%"),
            Db("Resultlist", "Datatable", "%T%", "Row", row, "Column", column, "Variable", "%R%"))
        ' Quotes make "3" a column name, so the value is "five", not the value of a third column.
        Dim ok = read("1", """3""")
        Assert.Null(ok.Error)
        Assert.Equal(2, ok.Var("C"))
        Assert.Equal("five", ok.Var("R"))
        ' Row "Column name", matched in either case, returns the name of column 2, which is "3".
        Assert.Equal("3", read("Column name", "2").Var("R"))
        Assert.Equal("3", read("column name", "2").Var("R"))
        ' An unquoted Nr is also taken as a name and returns the integer 5.
        Assert.Equal(5, read("1", "Nr").Var("R"))
        Assert.NotNull(read("1", "NoSuchColumn").Error)
        Assert.Equal("The row must be a whole number.", read("1.5", "1").Error.Message)
        ' In a one-row table, row 2 is rejected. Row 0 is caught by its own message below.
        Assert.Equal("The row index 2 is not below the row count 1.", read("2", "1").Error.Message)
        Assert.Equal("The row must be greater than zero (0).", read("0", "1").Error.Message)
        ' With two columns, column 3 is rejected.
        Assert.Equal("The column index 3 is not below the column count 2.", read("1", "3").Error.Message)
        ' A quoted name with a quote inside it is rejected.
        Assert.Equal("The column must be a number or a name in quotes.", read("1", """a""b""").Error.Message)
    End Sub

End Class
