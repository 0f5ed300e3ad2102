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

    Public ReadOnly Job As Job
    Public [Error] As Exception

    Public Shared Function Act(type As String, ParamArray props As Object()) As XElement
        Return [Step]("QuateTor.Actions.Beta", type, props)
    End Function

    Public Shared Function Sw(type As String, ParamArray props As Object()) As XElement
        Return [Step]("QuateTor.Actions.SolidWorks", type, props)
    End Function

    ''' <summary>A step: its plug-in, action type and properties (name, value, ...).</summary>
    Public Shared Function [Step](assembly As String, type As String, ParamArray props As Object()) As XElement
        Dim p As New XElement("Properties")
        For i = 0 To props.Length - 1 Step 2
            p.Add(New XElement(CStr(props(i)), Convert.ToString(props(i + 1), Globalization.CultureInfo.InvariantCulture)))
        Next
        Return New XElement("Action", New XElement("Title", type), New XElement("Enabled", "True"),
                            New XElement("AssemblyName", assembly), New XElement("ActionType", type), p)
    End Function

    ''' <summary>The Datasource step of the database actions, pointing at the replacement (variable DS).</summary>
    Public Shared Function DatasourceStep() As XElement
        Return [Step]("QuateTor.Actions.Database", "Datasource", "Connector", "MicrosoftSqlServer", "Server", Server, "Database", Database,
                      "IntegratedSecurity", False, "User", "sa", "Password", "x", "Datasource", "%DS%")
    End Function

    Public Sub New(ParamArray steps As XElement())
        Me.New(Load(steps))
    End Sub

    ''' <summary>The steps written as a job file and loaded by the engine.</summary>
    Public Shared Function Load(ParamArray steps As XElement()) As Job
        Dim root As New XElement("SOLROTIAJob", New XAttribute("Version", "7"), New XAttribute("Culture", "en-US"))
        For i = 0 To steps.Length - 1
            steps(i).AddFirst(New XElement("ID", i + 1), New XElement("Parent", ""))
            root.Add(steps(i))
        Next
        Dim file = Path.Combine(TempDir(), "test.dpsjob")
        ' Entitized line breaks keep the CR LF of multi-line properties (alias lists) through the job file.
        Using w = Xml.XmlWriter.Create(file, New Xml.XmlWriterSettings With {.NewLineHandling = Xml.NewLineHandling.Entitize})
            root.Save(w)
        End Using
        Dim job = JobFile.Load(file, False)
        If job.HasNotLoadedActions() Then Throw New InvalidOperationException("A step's action was not found.")
        Return job
    End Function

    ''' <summary>Runs the job; variables are handed in as the program hands in those of its job list.</summary>
    Public Sub New(job As Job, Optional variables As Dictionary(Of String, Object) = Nothing)
        Me.Job = job
        job.Async = False
        AddHandler job.Completed, Sub(s, e) [Error] = e.Error
        Dim hand As Job.JobListEventHandler = Sub(s, e)
                                                  If variables IsNot Nothing Then
                                                      For Each v In variables
                                                          e.VariablesUser(v.Key) = v.Value
                                                      Next
                                                  End If
                                              End Sub
        AddHandler Job.JobList, hand
        Try
            job.Run()
        Finally
            RemoveHandler Job.JobList, hand
        End Try
    End Sub

    Public Function Var(name As String) As Object
        Return Job.RunContext.Variable.Get(name)
    End Function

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

    Public Shared Function TempDir() As String
        Dim dir = Path.Combine(Path.GetTempPath(), "qt-beta-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

End Class
