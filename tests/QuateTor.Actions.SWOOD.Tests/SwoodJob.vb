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

    Public ReadOnly Job As Job
    Public [Error] As Exception

    ''' <summary>A step of the SWOOD actions: its action type and properties (name, value, ...).</summary>
    Public Shared Function Sw(type As String, ParamArray props As Object()) As XElement
        Return [Step]("QuateTor.Actions.SWOOD", type, props)
    End Function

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

    ''' <summary>Writes the steps as a .dpsjob file in the folder and runs it through the engine.</summary>
    Public Sub New(folder As String, ParamArray steps As XElement())
        Dim root As New XElement("SOLROTIAJob", New XAttribute("Version", "7"), New XAttribute("Culture", "en-US"))
        For i = 0 To steps.Length - 1
            steps(i).AddFirst(New XElement("ID", i + 1), New XElement("Parent", ""))
            root.Add(steps(i))
        Next
        Dim file = Path.Combine(folder, "test.dpsjob")
        ' Entitized line breaks keep the CR LF of multi-line properties (alias lists) through the job file.
        Using w = Xml.XmlWriter.Create(file, New Xml.XmlWriterSettings With {.NewLineHandling = Xml.NewLineHandling.Entitize})
            root.Save(w)
        End Using
        Job = JobFile.Load(file, False)
        If Job.HasNotLoadedActions() Then Throw New InvalidOperationException("A step's action was not found.")
        Job.Async = False
        AddHandler Job.Completed, Sub(s, e) [Error] = e.Error
        Job.Run()
    End Sub

    Public Function Var(name As String) As Object
        Return Job.RunContext.Variable.Get(name)
    End Function

    ''' <summary>The rows of a task as the SQL Server replacement holds them.</summary>
    Public Shared Function Rows(table As String, task As String) As DataTable
        Dim dt As New DataTable
        Using cn As New SqlClient.SqlConnection($"Data Source={Server};User ID=sa;Password=x;Initial Catalog={Database}"),
              da As New SqlClient.SqlDataAdapter($"SELECT * FROM {table} WHERE GUID='{task}'", cn)
            da.Fill(dt)
        End Using
        Return dt
    End Function

    Public Shared Function TempDir() As String
        Dim dir = Path.Combine(Path.GetTempPath(), "qt-swood-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

End Class
