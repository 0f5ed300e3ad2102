Imports System.IO
Imports System.Xml.Linq
Imports QuateTor

''' <summary>
''' Runs a job file made for a test through the engine, as the program runs one, and keeps what
''' the job logged. The test projects of the plug-ins link this file; DbJob, SwoodJob and BetaJob add
''' their SQL Server replacement to it.
''' </summary>
Friend Class JobRun

    Private Shared ReadOnly Memory As New NLog.Targets.MemoryTarget("test") With {.Layout = "${message}"}

    Shared Sub New()
        Dim config = If(NLog.LogManager.Configuration, New NLog.Config.LoggingConfiguration())
        config.AddRuleForAllLevels(Memory)
        NLog.LogManager.Configuration = config
    End Sub

    Public ReadOnly Job As Job
    Public Completed As CompletedEventArgs
    Public ReadOnly Log As String

    ''' <summary>A step of the job file: its action type, properties (name, value, ...) and child steps.</summary>
    Public Shared Function [Step](assembly As String, type As String, props As Object(), ParamArray children As XElement()) As XElement
        Dim p As New XElement("Properties")
        For i As Integer = 0 To props.Length - 1 Step 2
            p.Add(New XElement(CStr(props(i)), Convert.ToString(props(i + 1), Globalization.CultureInfo.InvariantCulture)))
        Next
        Return New XElement("Step", New XAttribute("Assembly", assembly), New XAttribute("Type", type), p, children)
    End Function

    Public Shared Function [Step](assembly As String, type As String, ParamArray props As Object()) As XElement
        Return [Step](assembly, type, props, New XElement() {})
    End Function

    Public Shared Function Act(type As String, ParamArray props As Object()) As XElement
        Return [Step]("QuateTor.Actions.Common", type, props)
    End Function

    ''' <summary>A step of the SolidWorks plug-in.</summary>
    Public Shared Function Sw(type As String, ParamArray props As Object()) As XElement
        Return [Step]("QuateTor.Actions.SolidWorks", type, props)
    End Function

    Public Shared Function Load(ParamArray steps As XElement()) As Job
        Return Load(Nothing, steps)
    End Function

    ''' <summary>
    ''' Writes the steps as a .dpsjob file (flattened with ID and Parent) and loads it: test.dpsjob in the
    ''' folder, or a temp file deleted after loading when folder is Nothing.
    ''' </summary>
    Public Shared Function Load(folder As String, ParamArray steps As XElement()) As Job
        Dim root As New XElement("SOLROTIAJob", New XAttribute("Version", "7"), New XAttribute("Culture", "de-DE"))
        Dim n As Integer = 0
        Dim all As New List(Of XElement)
        Dim add As Action(Of XElement, String) = Nothing
        add = Sub(s, parent)
                  n += 1
                  all.Add(s)
                  Dim id As String = "step" & n.ToString()
                  root.Add(New XElement("Action", New XElement("ID", id), New XElement("Parent", parent), New XElement("Title", s.@Type),
                                        New XElement("Enabled", "True"), New XElement("AssemblyName", s.@Assembly), New XElement("ActionType", s.@Type), s.Element("Properties")))
                  For Each c In s.Elements("Step")
                      add(c, id)
                  Next
              End Sub
        For Each s In steps
            add(s, "")
        Next
        Dim file As String = If(folder Is Nothing, Path.Combine(Path.GetTempPath(), "test-" & Guid.NewGuid().ToString("N") & ".dpsjob"), Path.Combine(folder, "test.dpsjob"))
        ' Entitized line breaks keep the CR LF of multi-line properties (alias lists), as in a job file saved on Windows.
        Using w = Xml.XmlWriter.Create(file, New Xml.XmlWriterSettings With {.NewLineHandling = Xml.NewLineHandling.Entitize, .Indent = True})
            root.Save(w)
        End Using
        Dim job As Job
        Try
            job = JobFile.Load(file, False)
        Finally
            If folder Is Nothing Then IO.File.Delete(file)
        End Try
        If job.HasNotLoadedActions() Then Throw New InvalidOperationException("A step's action was not found.")
        ' A job file holds passwords encrypted: they are set on the loaded steps as the editor would.
        For i As Integer = 0 To all.Count - 1
            Dim instance = job.ActionItems(i).ActionInstance
            For Each p In all(i).Element("Properties").Elements()
                Dim pi = instance.GetType().GetProperty(p.Name.LocalName)
                If pi?.GetCustomAttributes(GetType(ComponentModel.PasswordPropertyTextAttribute), True).Length > 0 Then pi.SetValue(instance, p.Value)
            Next
        Next
        Return job
    End Function

    Public Sub New(ParamArray steps As XElement())
        Me.New(Load(steps))
    End Sub

    ''' <summary>Runs the steps; vars are variables handed to the job before it starts, as the job list does.</summary>
    Public Sub New(vars As Dictionary(Of String, Object), ParamArray steps As XElement())
        Me.New(Load(steps), vars)
    End Sub

    Public Sub New(job As Job, Optional vars As Dictionary(Of String, Object) = Nothing)
        Me.Job = job
        job.Async = False
        AddHandler job.Completed, Sub(sender, e) Completed = e
        Dim handler As Job.JobListEventHandler = Sub(sender, e)
                                                     For Each kv In If(vars, New Dictionary(Of String, Object))
                                                         e.VariablesUser(kv.Key) = kv.Value
                                                     Next
                                                 End Sub
        AddHandler job.JobList, handler
        SyncLock Memory
            Memory.Logs.Clear()
            Try
                job.Run()
            Finally
                RemoveHandler job.JobList, handler
            End Try
            NLog.LogManager.Flush()
            Log = String.Join(vbLf, Memory.Logs)
        End SyncLock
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

    ''' <summary>A new empty folder for the files of one test.</summary>
    Public Shared Function TempDir() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "qt-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

End Class
