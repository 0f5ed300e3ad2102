Imports System.IO
Imports System.Xml.Linq
Imports QuateTor

''' <summary>Runs steps of QuateTor.Actions.ViewBox as a job file through the engine.</summary>
Friend Class JobRun

    Public ReadOnly Job As Job
    ''' <summary>
    ''' Holds the message of the error that Completed reported, or Nothing when the job finished
    ''' without one.
    ''' </summary>
    Public [Error] As String

    ''' <summary>A step: the action type and its properties (name, value, ...).</summary>
    Public Shared Function Act(type As String, ParamArray props As Object()) As XElement
        Dim p As New XElement("Properties")
        For i As Integer = 0 To props.Length - 1 Step 2
            ' Props alternate name and value. Values are turned into text with the invariant
            ' culture, so True is written as "True" and numbers carry no local separators.
            p.Add(New XElement(CStr(props(i)), Convert.ToString(props(i + 1), Globalization.CultureInfo.InvariantCulture)))
        Next
        Return New XElement("Action", New XElement("Parent"), New XElement("Title", type), New XElement("Enabled", "True"),
                            New XElement("AssemblyName", "QuateTor.Actions.ViewBox"), New XElement("ActionType", type), p)
    End Function

    ''' <summary>Writes the steps as a .dpsjob file into folder and returns its path.</summary>
    Public Shared Function Save(folder As String, ParamArray steps As XElement()) As String
        Dim root As New XElement("SOLROTIAJob", New XAttribute("Version", "7"), New XAttribute("Culture", "de-DE"))
        For i = 0 To steps.Length - 1
            ' IDs are 1-based in step order and go first in each Action. The passed element itself
            ' is changed, so an element saved twice would carry two IDs.
            steps(i).AddFirst(New XElement("ID", (i + 1).ToString()))
            root.Add(steps(i))
        Next
        ' A GUID name keeps several job files in the same folder apart.
        Dim file = Path.Combine(folder, Guid.NewGuid().ToString("N") & ".dpsjob")
        root.Save(file)
        Return file
    End Function

    Public Sub New(parameter As List(Of Object), ParamArray steps As XElement())
        Dim file = Save(Path.GetTempPath(), steps)
        Job = JobFile.Load(file, False)
        ' The file is deleted right after loading, and the job runs from the loaded object.
        IO.File.Delete(file)
        ' Because Async is False, the constructor returns only after the job has finished and
        ' Error is set.
        Job.Async = False
        ' Fills the job's parameter list before the run; the editor test hands its arguments in
        ' this way.
        If parameter IsNot Nothing Then Job.Parameter.AddRange(parameter)
        AddHandler Job.Completed, Sub(s, e) [Error] = e.Error?.Message
        Job.Run()
    End Sub

    Public Sub New(ParamArray steps As XElement())
        Me.New(Nothing, steps)
    End Sub

    Public Function Var(name As String) As Object
        Return Job.RunContext.Variable.Get(name)
    End Function

End Class
