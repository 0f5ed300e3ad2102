Imports System.IO
Imports System.Xml.Linq
Imports QuateTor

''' <summary>
''' Runs a job file made for a test through the engine, as the program runs one, and keeps what
''' the job logged.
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

    Public Shared Function Act(type As String, ParamArray props As Object()) As XElement
        Return [Step]("QuateTor.Actions.Common", type, props)
    End Function

    ''' <summary>Writes the steps as a .dpsjob file (flattened with ID and Parent) and loads it.</summary>
    Public Shared Function Load(ParamArray steps As XElement()) As Job
        Dim root As New XElement("SOLROTIAJob", New XAttribute("Version", "7"), New XAttribute("Culture", "de-DE"))
        Dim n As Integer = 0
        Dim add As Action(Of XElement, String) = Nothing
        add = Sub(s, parent)
                  n += 1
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
        Dim file As String = Path.Combine(Path.GetTempPath(), "test-" & Guid.NewGuid().ToString("N") & ".dpsjob")
        root.Save(file)
        Try
            Return JobFile.Load(file, False)
        Finally
            IO.File.Delete(file)
        End Try
    End Function

    Public Sub New(ParamArray steps As XElement())
        Me.New(Load(steps))
    End Sub

    Public Sub New(job As Job)
        Me.Job = job
        job.Async = False
        AddHandler job.Completed, Sub(sender, e) Completed = e
        SyncLock Memory
            Memory.Logs.Clear()
            job.Run()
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
