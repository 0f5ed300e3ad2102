Imports System.Data.SqlClient
Imports System.IO
Imports SOLROTIA.FrameWork.Common
Imports Xunit

''' <summary>The SQL Server stand-in, started in-process on a free port, through System.Data.SqlClient.</summary>
Public Class ServerTests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "sqlserver-tests-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _server As New Global.SqlServer.TdsServer(0, _folder)

    Public Sub New()
        _server.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _server.Stop()
        SqlConnection.ClearAllPools()
    End Sub

    Private ReadOnly Property Server As String
        Get
            Return "127.0.0.1," & _server.Port
        End Get
    End Property

    Private Function Open(database As String) As SqlConnection
        Dim cn As New SqlConnection($"Data Source={Server};User ID=sa;Password=x;Initial Catalog={database};MultipleActiveResultSets=True")
        cn.Open()
        Return cn
    End Function

    Private Shared Function Exec(cn As SqlConnection, sql As String, Optional tx As SqlTransaction = Nothing) As Integer
        Using cmd As New SqlCommand(sql, cn, tx)
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    <Fact>
    Public Sub IdentityParametersTopIsNullGetDateAndErrors()
        Using cn = Open("master")
            Exec(cn, "CREATE DATABASE [Jobs]")
        End Using
        Using cn = Open("Jobs")
            Exec(cn, "CREATE TABLE [dbo].[JOBLIST] ([JOB_ID] [int] IDENTITY(1,1) NOT NULL, [JOB_NAME] [nvarchar](255) NULL, [JOB_STATE] [int] NULL, CONSTRAINT [PK_JOBLIST] PRIMARY KEY CLUSTERED ([JOB_ID] ASC)) ON [PRIMARY]")
            Dim ids As New List(Of Integer)
            For Each name In {"first", "second", Nothing}
                Using cmd As New SqlCommand("INSERT INTO JOBLIST (JOB_NAME, JOB_STATE) VALUES (@name, @state); " & vbNewLine & " SELECT SCOPE_IDENTITY() AS [SCOPE_IDENTITY];", cn)
                    cmd.Parameters.AddWithValue("@name", If(name, CObj(DBNull.Value)))
                    cmd.Parameters.AddWithValue("@state", 0)
                    ids.Add(CInt(cmd.ExecuteScalar()))
                End Using
            Next
            Assert.Equal({1, 2, 3}, ids)

            Using cmd As New SqlCommand("SELECT TOP(2) JOB_ID, ISNULL(JOB_NAME, N'-') AS Name, Stamp = GETDATE() FROM dbo.JOBLIST WHERE ISNULL(JOB_STATE,0)=0 ORDER BY JOB_ID DESC", cn)
                Dim dt As New DataTable
                dt.Load(cmd.ExecuteReader())
                Assert.Equal(2, dt.Rows.Count)
                Assert.Equal(3, dt.Rows(0)("JOB_ID"))
                Assert.Equal("-", dt.Rows(0)("Name"))
                Assert.Equal("second", dt.Rows(1)("Name"))
                Assert.InRange(CDate(dt.Rows(0)("Stamp")), Now.AddMinutes(-1), Now.AddMinutes(1))
            End Using

            ' The default collation compares text without case.
            Assert.Equal(1, Exec(cn, "UPDATE JOBLIST SET JOB_STATE=2 WHERE JOB_NAME='FIRST'"))

            Dim ex = Assert.Throws(Of SqlException)(Sub() Exec(cn, "SELECT * FROM NoSuchTable"))
            Assert.Equal(208, ex.Number)
            ' The connection stays usable after an error.
            Assert.Equal(1, Exec(cn, "DELETE FROM JOBLIST WHERE JOB_ID=1"))
        End Using
        Using cn As New SqlConnection($"Data Source={Server};User ID=sa;Password=x;Initial Catalog=Missing;ConnectRetryCount=0")
            Assert.Equal(4060, Assert.Throws(Of SqlException)(Sub() cn.Open()).Number)
        End Using
    End Sub

    <Fact>
    Public Sub CommandBuilderInsertUpdateAndTransactions()
        ' The pattern of the actions' SqlUtil: schema from "WHERE 1=0", rows through SqlCommandBuilder.
        Using cn = Open("master")
            Exec(cn, "CREATE DATABASE Temp")
        End Using
        Using cn = Open("Temp")
            Exec(cn, "CREATE TABLE MetaData (GUID nvarchar(255) NOT NULL, DPSGUID nvarchar(255) NOT NULL, Level int NULL, Attribute01 nvarchar(max) NULL, CONSTRAINT PK_MetaData PRIMARY KEY (GUID, DPSGUID))")
            Dim dt As New DataTable
            Using da As New SqlDataAdapter("SELECT * FROM [MetaData] WHERE 1=0", cn), builder As New SqlCommandBuilder(da)
                da.Fill(dt)
                For i = 1 To 3
                    dt.Rows.Add("task", "item" & i, DBNull.Value, "Teil " & i)
                Next
                Assert.Equal(3, da.Update(dt))
                da.SelectCommand.CommandText = "SELECT * FROM [MetaData] WHERE GUID='task'"
                dt = New DataTable
                da.Fill(dt)
                dt.Rows(1)("Level") = 2
                Assert.Equal(1, da.Update(dt))
            End Using
            Using cmd As New SqlCommand("SELECT Level FROM MetaData WHERE DPSGUID='item2'", cn)
                Assert.Equal(2, cmd.ExecuteScalar())
            End Using

            Using tx = cn.BeginTransaction()
                Assert.Equal(3, Exec(cn, "DELETE FROM MetaData", tx))
                tx.Rollback()
            End Using
            Using tx = cn.BeginTransaction()
                Exec(cn, "DELETE FROM MetaData WHERE DPSGUID='item3'", tx)
                tx.Commit()
            End Using
            Using cmd As New SqlCommand("SELECT COUNT(*) FROM MetaData", cn)
                Assert.Equal(2, cmd.ExecuteScalar())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub XmlNodesValueExistAndTimeInACommonTableExpression()
        ' The job server's form: a job runs where one of its Timeframes covers the day and time, or where it has none.
        Using cn = Open("master")
            Exec(cn, "CREATE DATABASE Timers")
        End Using
        Using cn = Open("Timers")
            Exec(cn, "CREATE TABLE ConfigValues (CFG_JOBNAME nvarchar(255) NOT NULL, CFG_NAME nvarchar(255) NOT NULL, CFG_VALUE nvarchar(max) NULL)")
            Dim frames = "<?xml version=""1.0"" encoding=""UTF-8""?><QuateTorTimer><Timeframes><Timeframe Weekday=""{0}"" StartTime=""01/01/0001 08:00:00"" EndTime=""01/01/0001 12:30:00"" /><Timeframe Weekday=""3"" StartTime=""01/01/0001 13:00:00"" EndTime=""01/01/0001 14:00:00"" /></Timeframes></QuateTorTimer>"
            Exec(cn, "INSERT INTO ConfigValues VALUES ('Morning', 'TIMER', '" & String.Format(frames, 2) & "'), ('Monday', 'TIMER', '" & String.Format(frames, 1) & "'), ('Plain', 'TIMER', '<QuateTorTimer><Timer Every=""1"" /></QuateTorTimer>')")
            Dim cte = "WITH XmlTimer AS (SELECT CFG_JOBNAME AS job, CAST(CAST(CFG_VALUE AS TEXT) AS xml) doc FROM ConfigValues WHERE CFG_NAME='TIMER') "
            Dim due = Function(weekday As Integer, time As String)
                          Using cmd As New SqlCommand(cte & "SELECT job FROM XmlTimer WHERE EXISTS (SELECT * FROM XmlTimer T CROSS APPLY T.doc.nodes('/QuateTorTimer/Timeframes/Timeframe') X(TimeFrame) WHERE T.job = XmlTimer.job" &
                                                      $" AND {weekday}=TimeFrame.value('@Weekday', 'Int') AND CAST('{time}' AS time) BETWEEN CONVERT(Time,TimeFrame.value('@StartTime', 'VarChar(255)'),101) AND CONVERT(Time,X.TimeFrame.value('@EndTime', 'VarChar(255)'),101))" &
                                                      " OR doc.exist('/QuateTorTimer/Timeframes/Timeframe')=0 ORDER BY job", cn), rd = cmd.ExecuteReader()
                              Dim jobs As New List(Of String)
                              While rd.Read() : jobs.Add(rd.GetString(0)) : End While
                              Return String.Join(" ", jobs)
                          End Using
                      End Function
            Assert.Equal("Morning Plain", due(2, "12:30"))
            Assert.Equal("Plain", due(2, "12:31"))
            Assert.Equal("Monday Plain", due(1, "08:00"))
            Assert.Equal("Monday Morning Plain", due(3, "13:59"))
            Assert.Equal(1, Exec(cn, cte & "UPDATE ConfigValues SET CFG_NAME='DONE' WHERE CFG_JOBNAME=(SELECT TOP(1)* FROM (SELECT job FROM XmlTimer WHERE doc.exist('/QuateTorTimer/Timer')=1) J)"))
        End Using
    End Sub

    <Fact>
    Public Sub DatabaseCreateAndCheckRunTheSchemaFiles()
        Dim ex As Exception = Nothing
        Dim tools = SOLROTIATools.Database.SolrotiaTool.Server
        Assert.Equal(SOLROTIATools.Database.Result.NotExists, SOLROTIATools.Database.Check(Server, "SOLROTIATools", False, "sa", "x", tools, SOLROTIATools.Database.Message.Simple, ex))
        Assert.Equal(SOLROTIATools.Database.Result.OK, SOLROTIATools.Database.Create(Server, "SOLROTIATools", False, "sa", "x", tools, ex))
        Assert.Null(ex)
        Assert.Contains("SOLROTIATools", SOLROTIATools.Database.GetList(Server, False, "sa", "x", ex))
        Assert.Equal(SOLROTIATools.Database.Result.TablesNotExists, DPSTools.Database.Check(Server, "SOLROTIATools", False, "sa", "x", DPSTools.Database.DpsTool.DataSource, DPSTools.Database.Message.ShowErrors, ex))
        Assert.Equal(DPSTools.Database.Result.Created, DPSTools.Database.Check(Server, "SOLROTIATools", False, "sa", "x", DPSTools.Database.DpsTool.DataSource, DPSTools.Database.Message.ShowAll, ex))
        Using cn = Open("SOLROTIATools"), cmd As New SqlCommand("SELECT name FROM sys.tables", cn), rd = cmd.ExecuteReader()
            Dim names As New List(Of String)
            While rd.Read() : names.Add(rd.GetString(0)) : End While
            Assert.Subset(New HashSet(Of String)(names), New HashSet(Of String)({"JOBLIST", "JOBLOG", "ConfigValues", "MetaData", "ParentChild", "ViewBox_Users", "ViewBox_Settings"}))
        End Using
    End Sub

End Class
