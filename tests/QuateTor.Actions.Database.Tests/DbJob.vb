Imports System.IO
Imports System.Xml.Linq
Imports QuateTor
Imports SOLROTIA.FrameWork.Common.DPSTools

''' <summary>
''' The SQL Server replacement started once in-process on a free port, with the server database
''' (JOBLIST, MetaData, ParentChild) made by the framework's Database.Create, and a job file made
''' for a test run through the engine.
''' </summary>
Friend Class DbJob
    Inherits JobRun

    Public Shared ReadOnly Server As String
    Public Const Database As String = "QuateTor"
    Private Shared ReadOnly Tds As Global.SqlServer.TdsServer

    Shared Sub New()
        Tds = New Global.SqlServer.TdsServer(0, TempDir())
        Tds.Start()
        Server = "127.0.0.1," & Tds.Port
        Dim ex As Exception = Nothing
        If Global.SOLROTIA.FrameWork.Common.DPSTools.Database.Create(Server, Database, False, "sa", "x", Global.SOLROTIA.FrameWork.Common.DPSTools.Database.SolrotiaTool.Server, ex) <> 0 Then Throw ex
    End Sub

    ''' <summary>The error the job ended with, Nothing when it ended well.</summary>
    Public Shadows ReadOnly Property [Error] As Exception
        Get
            Return Completed?.Error
        End Get
    End Property

    ''' <summary>The Datasource step of the database actions, pointing at the replacement.</summary>
    Public Shared Function DatasourceStep() As XElement
        Return [Step]("QuateTor.Actions.Database", "Datasource", "Connector", "MicrosoftSqlServer", "Server", Server, "Database", Database,
                      "IntegratedSecurity", False, "User", "sa", "Password", "x", "Datasource", "%DS%")
    End Function

    ''' <summary>Writes the steps as a .dpsjob file in the folder and runs it through the engine.</summary>
    Public Sub New(folder As String, ParamArray steps As XElement())
        MyBase.New(Load(folder, steps))
    End Sub

End Class
