Imports System.IO
Imports System.Xml.Linq
Imports QuateTor
Imports SOLROTIA.FrameWork.Common.DPSTools

''' <summary>
''' The SQL Server replacement started once in-process on a free port, with the database of the
''' SWOOD tool made by the framework's Database.Create, and a job made for a test run through the
''' engine. The test data (SWOOD XML, control files) lies in out/SwoodTestData.
''' </summary>
Friend Class SwoodJob
    Inherits JobRun

    Public Shared ReadOnly Server As String
    Public Const Database As String = "Swood"
    Public Shared ReadOnly DataDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SwoodTestData")
    Private Shared ReadOnly Tds As Global.SqlServer.TdsServer

    Shared Sub New()
        Tds = New Global.SqlServer.TdsServer(0, TempDir())
        Tds.Start()
        Server = "127.0.0.1," & Tds.Port
        Dim ex As Exception = Nothing
        If Global.SOLROTIA.FrameWork.Common.DPSTools.Database.Create(Server, Database, False, "sa", "x", Global.SOLROTIA.FrameWork.Common.DPSTools.Database.DpsTool.Swood, ex) <> 0 Then Throw ex
    End Sub

    ''' <summary>The error the job ended with, Nothing when it ended well.</summary>
    Public Shadows ReadOnly Property [Error] As Exception
        Get
            Return Completed?.Error
        End Get
    End Property

    ''' <summary>A step of the SWOOD actions: its action type and properties (name, value, ...).</summary>
    Public Shared Shadows Function Sw(type As String, ParamArray props As Object()) As XElement
        Return [Step]("QuateTor.Actions.SWOOD", type, props)
    End Function

    ''' <summary>The Datasource step of the database actions, pointing at the replacement (variable DS).</summary>
    Public Shared Function DatasourceStep() As XElement
        Return [Step]("QuateTor.Actions.Database", "Datasource", "Connector", "MicrosoftSqlServer", "Server", Server, "Database", Database,
                      "IntegratedSecurity", False, "User", "sa", "Password", "x", "Datasource", "%DS%")
    End Function

    ''' <summary>Writes the steps as a .dpsjob file in the folder and runs it through the engine.</summary>
    Public Sub New(folder As String, ParamArray steps As XElement())
        MyBase.New(Load(folder, steps))
    End Sub

    ''' <summary>The rows of a task as the SQL Server replacement holds them.</summary>
    Public Shared Function Rows(table As String, task As String) As DataTable
        Dim dt As New DataTable
        Using cn As New SqlClient.SqlConnection($"Data Source={Server};User ID=sa;Password=x;Initial Catalog={Database}"),
              da As New SqlClient.SqlDataAdapter($"SELECT * FROM {table} WHERE GUID='{task}'", cn)
            da.Fill(dt)
        End Using
        Return dt
    End Function

End Class
