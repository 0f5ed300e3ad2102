Imports QuateTor.Interfaces

Namespace QuateTor
    ''' <summary>
    ''' The engine's own action: loads another job file and runs it on this thread. The sub-job
    ''' writes into the same log; its final Parameter list goes back to the variable Result.
    ''' </summary>
    <Action(JobInJob.IdAction, Name:="JobInJob", Title:="JobInJob_Title", Description:="JobInJob_Description", Category:="JobInJob_Category")>
    Public Class JobInJob
        Implements IAction

        Public Const IdAction As String = "{6BAAC3FE-E64B-4AD9-8B6C-C069DB88E6DB}"

        Private _context As IRunContext

        ''' <summary>Job file (.dpsjob); a relative path is taken from the folder of the running job.</summary>
        <Variable>
        <File(FileAttribute.FileDialog.Open, Nothing, "QuateTor (*.dpsjob)|*.dpsjob")>
        Public Property FilePath As String = ""

        ''' <summary>PARAMETER of the sub-job: a list variable "%LIST%" gives its items, other text one value.</summary>
        <Variable>
        Public Property Parameter As String = ""

        <Variable(True)>
        Public Property Result As String = ""

        ''' <summary>FilePath with its variables resolved while the action runs; else as entered.</summary>
        Public Function GetFilePathResolved() As String
            If _context Is Nothing Then Return FilePath
            Return _context.Variable.Resolve(FilePath)
        End Function

        Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
            _context = context
            Dim file As String = context.PathCompletion(GetFilePathResolved())
            Dim subJob As Job = JobFile.Load(file, False)
            If subJob Is Nothing OrElse subJob.ActionItems.Count = 0 Then
                Throw New ApplicationException(String.Format(My.Resources.Language.JobInJob_Msg_NotLoaded, file))
            End If
            Dim err As Exception = Nothing
            Using subJob
                subJob.Async = False
                subJob.IsJobInJob = True
                subJob.JobInJob = True
                subJob.LogFileRename = False
                subJob.LogFileId = DirectCast(context, RunContext).LogHelper.LogFileId
                subJob.Trigger = If(context.Variable.Get("TRIGGER"), "").ToString
                If Parameter.StartsWith("%") AndAlso Parameter.EndsWith("%") AndAlso Parameter.Count(Function(c) c = "%"c) = 2 Then
                    Dim value = context.Variable.Get(Parameter)
                    If TypeOf value Is IEnumerable AndAlso Not TypeOf value Is String Then
                        subJob.Parameter.AddRange(DirectCast(value, IEnumerable).Cast(Of Object))
                    ElseIf value IsNot Nothing Then
                        subJob.Parameter.Add(value)
                    End If
                ElseIf Parameter.Length > 0 Then
                    subJob.Parameter.Add(context.Variable.Resolve(Parameter))
                End If
                AddHandler subJob.Completed, Sub(s, e) err = e.Error
                subJob.Run()
                If Result.Length > 0 Then context.Variable.Set(Result, subJob.Return.ToList)
            End Using
            If err IsNot Nothing Then Throw New ApplicationException(err.Message, err)
        End Sub
    End Class
End Namespace
