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

    Public ReadOnly Job As Job
    Public [Error] As Exception

    ''' <summary>A step: its assembly, action type and properties (name, value, ...).</summary>
    Public Shared Function [Step](assembly As String, type As String, ParamArray props As Object()) As XElement
        Dim p As New XElement("Properties")
        For i = 0 To props.Length - 1 Step 2
            p.Add(New XElement(CStr(props(i)), Convert.ToString(props(i + 1), Globalization.CultureInfo.InvariantCulture)))
        Next
        Return New XElement("Action", New XElement("Title", type), New XElement("Enabled", "True"),
                            New XElement("AssemblyName", assembly), New XElement("ActionType", type), p)
    End Function

    ''' <summary>The Datasource step of the database actions, pointing at the replacement.</summary>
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
        ' Line breaks inside property values are kept as written (CR LF), as in a job file saved on Windows.
        Using w = Xml.XmlWriter.Create(file, New Xml.XmlWriterSettings With {.NewLineHandling = Xml.NewLineHandling.Entitize, .Indent = True})
            root.Save(w)
        End Using
        Job = JobFile.Load(file, False)
        ' A job file holds passwords encrypted: they are set on the loaded steps as the editor would.
        For i = 0 To steps.Length - 1
            Dim instance = Job.ActionItems(i).ActionInstance
            For Each p In steps(i).Element("Properties").Elements()
                Dim pi = instance.GetType().GetProperty(p.Name.LocalName)
                If pi?.GetCustomAttributes(GetType(ComponentModel.PasswordPropertyTextAttribute), True).Length > 0 Then pi.SetValue(instance, p.Value)
            Next
        Next
        Job.Async = False
        AddHandler Job.Completed, Sub(s, e) [Error] = e.Error
        Job.Run()
    End Sub

    Public Function Var(name As String) As Object
        Return Job.RunContext.Variable.Get(name)
    End Function

    Public Shared Function TempDir() As String
        Dim dir = Path.Combine(Path.GetTempPath(), "qt-db-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

End Class
