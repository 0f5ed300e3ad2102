Imports System.IO
Imports System.Xml.Linq
Imports QuateTor

''' <summary>
''' Runs a job file made for a test through the engine, as the program runs one. Each test gets a vault
''' of its own in the vault stand-in's folder (PDM_VAULTS), made before the job logs in.
''' </summary>
Friend Class JobRun

    Public Shared ReadOnly Vaults As String = Path.Combine(Path.GetTempPath(), "qt-vaults-" & Guid.NewGuid().ToString("N"))

    Shared Sub New()
        Environment.SetEnvironmentVariable("PDM_VAULTS", Vaults)
    End Sub

    Public ReadOnly Job As Job
    Public Completed As CompletedEventArgs

    ''' <summary>A new vault (its view folder) with the lines of Admin.txt; returns its name.</summary>
    Public Shared Function NewVault(ParamArray admin As String()) As String
        Dim name As String = "V" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Directory.CreateDirectory(Path.Combine(Vaults, name))
        Directory.CreateDirectory(Path.Combine(Vaults, name & ".vault"))
        File.WriteAllLines(Path.Combine(Vaults, name & ".vault", "Admin.txt"), admin)
        Return name
    End Function

    ''' <summary>A step of the job: the action's class name and its properties (name, value, ...).</summary>
    Public Shared Function Act(type As String, ParamArray props As Object()) As XElement
        Dim p As New XElement("Properties")
        For i As Integer = 0 To props.Length - 1 Step 2
            p.Add(New XElement(CStr(props(i)), Convert.ToString(props(i + 1), Globalization.CultureInfo.InvariantCulture)))
        Next
        Return New XElement("Action", New XElement("Title", type), New XElement("Enabled", "True"),
                            New XElement("AssemblyName", "QuateTor.Actions.EPDM"), New XElement("ActionType", type), p)
    End Function

    ''' <summary>The login step: the vault session goes into %PDMP% (or the given variable).</summary>
    Public Shared Function Login(vault As String, Optional user As String = "anna", Optional epdm As String = "PDMP") As XElement
        Return Act("clsEPDM_IDFromFilename", "Vaultname", vault, "Username", user, "Password", "geheim", "EPDM", epdm, "RootFolderPath", "%ROOT%")
    End Function

    Public Sub New(ParamArray steps As XElement())
        Me.New(Nothing, steps)
    End Sub

    ''' <summary>Runs the steps; vars are variables handed to the job before it starts, as the job list does.</summary>
    Public Sub New(vars As Dictionary(Of String, Object), ParamArray steps As XElement())
        Dim root As New XElement("SOLROTIAJob", New XAttribute("Version", "7"), New XAttribute("Culture", "de-DE"))
        For i As Integer = 0 To steps.Length - 1
            steps(i).AddFirst(New XElement("ID", "step" & i), New XElement("Parent", ""))
            root.Add(steps(i))
        Next
        Dim file As String = Path.Combine(Path.GetTempPath(), "test-" & Guid.NewGuid().ToString("N") & ".dpsjob")
        root.Save(file)
        Job = JobFile.Load(file, False)
        IO.File.Delete(file)
        Job.Async = False
        AddHandler Job.Completed, Sub(sender, e) Completed = e
        Dim handler As Job.JobListEventHandler = Sub(sender, e)
                                                     For Each kv In If(vars, New Dictionary(Of String, Object))
                                                         e.VariablesUser(kv.Key) = kv.Value
                                                     Next
                                                 End Sub
        AddHandler Job.JobList, handler
        Try
            Job.Run()
        Finally
            RemoveHandler Job.JobList, handler
        End Try
    End Sub

    ''' <summary>The message of the error the job ended with, Nothing when it ended well.</summary>
    Public ReadOnly Property [Error] As String
        Get
            Return Completed?.Error?.Message
        End Get
    End Property

    Public Function Var(name As String) As Object
        Return Job.RunContext.Variable.Get(name)
    End Function

    Public Shared Function TempDir() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "qt-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ''' <summary>A local file with the given text, to be added to a vault.</summary>
    Public Shared Function LocalFile(name As String, text As String) As String
        Dim f As String = Path.Combine(TempDir(), name)
        File.WriteAllText(f, text)
        Return f
    End Function

End Class
