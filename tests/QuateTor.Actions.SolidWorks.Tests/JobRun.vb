Imports System.IO
Imports System.Xml.Linq
Imports QuateTor

''' <summary>Runs a job file made for a test through the engine, as the program runs one.</summary>
Friend Class JobRun

    Public ReadOnly Job As Job
    Public Completed As CompletedEventArgs

    ''' <summary>A step of the SolidWorks plug-in: its action type and properties (name, value, ...).</summary>
    Public Shared Function Sw(type As String, ParamArray props As Object()) As XElement
        Dim p As New XElement("Properties")
        For i As Integer = 0 To props.Length - 1 Step 2
            p.Add(New XElement(CStr(props(i)), Convert.ToString(props(i + 1), Globalization.CultureInfo.InvariantCulture)))
        Next
        Return New XElement("Action", New XElement("Title", type), New XElement("Enabled", "True"),
                            New XElement("AssemblyName", "QuateTor.Actions.SolidWorks"), New XElement("ActionType", type), p)
    End Function

    Public Sub New(ParamArray steps As XElement())
        Dim root As New XElement("SOLROTIAJob", New XAttribute("Version", "7"), New XAttribute("Culture", "en-US"))
        For i As Integer = 0 To steps.Length - 1
            steps(i).AddFirst(New XElement("ID", "step" & i), New XElement("Parent", ""))
            root.Add(steps(i))
        Next
        Dim file As String = Path.Combine(Path.GetTempPath(), "sw-" & Guid.NewGuid().ToString("N") & ".dpsjob")
        ' Entitized line breaks keep the CR LF of multi-line properties (alias lists) through the job file.
        Using w = Xml.XmlWriter.Create(file, New Xml.XmlWriterSettings With {.NewLineHandling = Xml.NewLineHandling.Entitize})
            root.Save(w)
        End Using
        Job = JobFile.Load(file, False)
        Job.Async = False
        AddHandler Job.Completed, Sub(sender, e) Completed = e
        Job.Run()
        IO.File.Delete(file)
    End Sub

    Public Function Var(name As String) As Object
        Return Job.RunContext.Variable.Get(name)
    End Function

End Class
