Imports System.IO
Imports System.Xml.Linq
Imports QuateTor
Imports SOLROTIA.FrameWork.Common.DPSTools

''' <summary>
''' A job made for a test, written as a .dpsjob file and run through the engine. The SQL Server
''' replacement is started once in-process on a free port, with the temp tables MetaData and
''' ParentChild made by the framework's Database.Create.
''' </summary>
Friend Class BetaJob
    Inherits JobRun

    Public Const Database As String = "Beta"
    Private Shared ReadOnly _server As New Lazy(Of String)(
        Function()
            Dim tds As New Global.SqlServer.TdsServer(0, TempDir())
            tds.Start()
            Dim server = "127.0.0.1," & tds.Port
            Dim ex As Exception = Nothing
            If Global.SOLROTIA.FrameWork.Common.DPSTools.Database.Create(server, Database, False, "sa", "x", Global.SOLROTIA.FrameWork.Common.DPSTools.Database.SolrotiaTool.Server, ex) <> 0 Then Throw ex
            Return server
        End Function)

    Public Shared ReadOnly Property Server As String
        Get
            Return _server.Value
        End Get
    End Property

    ''' <summary>The error the job ended with, Nothing when it ended well.</summary>
    Public Shadows ReadOnly Property [Error] As Exception
        Get
            Return Completed?.Error
        End Get
    End Property

    Public Shared Shadows Function Act(type As String, ParamArray props As Object()) As XElement
        Return [Step]("QuateTor.Actions.Beta", type, props)
    End Function

    ''' <summary>The Datasource step of the database actions, pointing at the replacement (variable DS).</summary>
    Public Shared Function DatasourceStep() As XElement
        Return [Step]("QuateTor.Actions.Database", "Datasource", "Connector", "MicrosoftSqlServer", "Server", Server, "Database", Database,
                      "IntegratedSecurity", False, "User", "sa", "Password", "x", "Datasource", "%DS%")
    End Function

    Public Sub New(ParamArray steps As XElement())
        MyBase.New(steps)
    End Sub

    ''' <summary>Runs the job; variables are handed in as the program hands in those of its job list.</summary>
    Public Sub New(job As Job, Optional variables As Dictionary(Of String, Object) = Nothing)
        MyBase.New(job, variables)
    End Sub

    ''' <summary>Runs SQL on the replacement, with its values as parameters @p0, @p1, ...</summary>
    Public Shared Sub Sql(command As String, ParamArray values As Object())
        Using cn As New SqlClient.SqlConnection($"Data Source={Server};User ID=sa;Password=x;Initial Catalog={Database}"),
              cmd As New SqlClient.SqlCommand(command, cn)
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            cn.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

End Class
