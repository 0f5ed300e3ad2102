' Wraps a job object from the QuateTor library, which is loaded at runtime and reached only
' through late binding and reflection. Job creates or loads the underlying job, passes its
' properties and methods through, and subscribes its own private handlers to the job's Completed,
' ProgressChanged and JobList events. Those handlers re-raise the events with this assembly's own
' argument types and record the cancel and error state that Run returns. Handlers must be detached
' before a job is replaced or disposed, so Load, LoadXml and Dispose pair RemoveEvents with the
' disposal of the old job.
Imports System.Collections.Generic
Imports System.Reflection

Public Class Job
    Implements IDisposable

    ''' <summary>
    ''' Typed as Object so that every member access on it is late-bound against the library's job
    ''' type. It stays Nothing if construction fails in non-quiet mode or a load fails.
    ''' </summary>
    Private _job As Object = Nothing
    ''' <summary>
    ''' Written by Job_Completed and read back by Run; Run and RunAsync reset it so that a previous
    ''' run's outcome is not reported again.
    ''' </summary>
    Private _jobCancelled As Boolean = False
    Private _jobError As Object = Nothing
    ''' <summary>
    ''' Case-insensitive under the current culture, so "Path" and "PATH" are one entry; its contents
    ''' are pushed into the running job whenever the job raises JobList.
    ''' </summary>
    Private ReadOnly _jobVariablesUser As New Dictionary(Of String, Object)(StringComparer.CurrentCultureIgnoreCase)

    Public Class JobRunResult
        Private ReadOnly _cancelled As Boolean
        Private ReadOnly _error As Exception

        Friend Sub New(cancelled As Boolean, [error] As Exception)
            _cancelled = cancelled
            _error = [error]
        End Sub

        Public ReadOnly Property Cancelled As Boolean
            Get
                Return _cancelled
            End Get
        End Property

        Public ReadOnly Property [Error] As Exception
            Get
                Return _error
            End Get
        End Property

    End Class

    Public Delegate Sub ProgressChangedEventHandler(sender As Object, e As ProgressChangedEventArgs)
    Public Delegate Sub CompletedEventHandler(sender As Object, e As CompletedEventArgs)

    Public Event ProgressChanged As ProgressChangedEventHandler
    Public Event Completed As CompletedEventHandler

    ''' <summary>
    ''' In quiet mode a failure is wrapped and rethrown. Otherwise a message box is shown and the
    ''' object is still constructed with no job, so later members throw "No Job initialized" and
    ''' JobOk returns False.
    ''' </summary>
    Public Sub New(quiet As Boolean, Optional pathToQuateTorLib As String = "")

        Try
            QuateTorLib.Initialize(quiet, pathToQuateTorLib)

            _job = QuateTorLib.NewJob()
            AddEvents()
        Catch ex As Exception
            If (quiet) Then
                Throw New Exception("Fehler bei der Initialisierung der QuateTor", ex)
            Else
                MsgBox($"Fehler bei der Initialisierung der QuateTor{vbCrLf}{vbCrLf}{ex.Message}")
            End If
        End Try
    End Sub

    Public ReadOnly Property Parameter As List(Of Object)
        Get
            Return JobInstance.Parameter
        End Get
    End Property

    Public Property Trigger As String
        Get
            Return JobInstance.Trigger
        End Get
        Set(value As String)
            JobInstance.Trigger = value
        End Set
    End Property
    Public Property GlobalTimeout As Integer
        Get
            Return JobInstance.GlobalTimeout
        End Get
        Set(value As Integer)
            JobInstance.GlobalTimeout = value
        End Set
    End Property

    Public Property LogFileId As String
        Get
            Return JobInstance.LogFileId
        End Get
        Set(value As String)
            JobInstance.LogFileId = value
        End Set
    End Property
    Public Property LogFileRename As Boolean
        Get
            Return JobInstance.LogFileRename
        End Get
        Set(value As Boolean)
            JobInstance.LogFileRename = value
        End Set
    End Property


    Public ReadOnly Property LibPath As String
        Get
            Return QuateTorLib.LibPath
        End Get
    End Property

    ''' <summary>
    ''' Gatekeeper for nearly every pass-through member; Save and SaveXml bypass it and hand _job to
    ''' the library as it is.
    ''' </summary>
    Private ReadOnly Property JobInstance As Object
        Get
            If _job Is Nothing Then
                Throw New Exception("No Job initialized")
            End If

            Return _job
        End Get
    End Property

    ''' <summary>
    ''' Synchronous run. The result holds whatever Job_Completed recorded while Run executed. If no
    ''' Completed event arrives, the result reports not cancelled and no error because of the reset
    ''' above.
    ''' </summary>
    Public Function Run() As JobRunResult
        _jobCancelled = False
        _jobError = Nothing

        ' Async must be set on every call because RunAsync may have left it True on the same job
        ' instance.
        JobInstance.Async = False
        JobInstance.Run()

        Return New JobRunResult(_jobCancelled, _jobError)
    End Function

    ''' <summary>
    ''' Returns at once with no result; callers learn the outcome from the Completed event, which
    ''' also updates the fields that the next synchronous Run resets.
    ''' </summary>
    Public Sub RunAsync()
        _jobCancelled = False
        _jobError = Nothing

        JobInstance.Async = True
        JobInstance.Run()
    End Sub

    Public Sub [Stop](query As Boolean)
        JobInstance.Stop(query)
    End Sub

    ''' <summary>
    ''' Any exception is swallowed. If the library load throws, the old job has already been
    ''' disposed and _job is Nothing, so JobOk afterwards is the only way to tell whether loading
    ''' worked.
    ''' </summary>
    Public Sub Load([file] As String, withMessage As Boolean)
        Try
            If _job IsNot Nothing Then
                _job.Dispose()
                RemoveEvents()
                _job = Nothing
            End If

            ' The new job needs its own subscriptions; without AddEvents, Completed and
            ' ProgressChanged would never fire and user variables would not be injected.
            _job = QuateTorLib.JobFile.Load([file], withMessage)
            AddEvents()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same replacement sequence as Load, but the job definition comes from an XML string, such as
    ''' one produced by SaveXml.
    ''' </summary>
    Public Sub LoadXml(xml As String, withMessage As Boolean)
        Try
            If _job IsNot Nothing Then
                _job.Dispose()
                RemoveEvents()
                _job = Nothing
            End If

            _job = QuateTorLib.JobFile.LoadXml(xml, withMessage)
            AddEvents()
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Save(jobFile As String)
        QuateTorLib.JobFile.Save(_job, jobFile)
    End Sub

    Public Function SaveXml() As String
        Return QuateTorLib.JobFile.SaveXml(_job)
    End Function

    ''' <summary>
    ''' Subscribes by reflection because the library's event handler types are only known at
    ''' runtime. For each event, a delegate of that event's handler type is bound to this instance's
    ''' private handler of the matching name. The handler names must stay in step with the strings
    ''' used here, or GetMethod returns Nothing.
    ''' </summary>
    Private Sub AddEvents()
        Dim jobType As Type = QuateTorLib.Ass.GetType("QuateTor.Job")

        If _job IsNot Nothing Then
            Dim eventInfo As EventInfo = jobType.GetEvent("Completed")
            Dim eventHandlerType As Type = eventInfo.EventHandlerType
            Dim handlerMethodInfo As MethodInfo = GetType(Job).GetMethod("Job_Completed", BindingFlags.Instance Or BindingFlags.NonPublic)
            ' CreateDelegate requires the private handler's signature to be compatible with the
            ' library's delegate; the handlers take Object arguments for that reason.
            Dim handlerDelegate As [Delegate] = [Delegate].CreateDelegate(eventHandlerType, Me, handlerMethodInfo)
            Dim [addHandler] As MethodInfo = eventInfo.GetAddMethod()
            Dim addHandlerArgs As Object() = {handlerDelegate}

            [addHandler].Invoke(_job, addHandlerArgs)
        End If

        If _job IsNot Nothing Then
            Dim eventInfo As EventInfo = jobType.GetEvent("ProgressChanged")
            Dim eventHandlerType As Type = eventInfo.EventHandlerType
            Dim handlerMethodInfo As MethodInfo = GetType(Job).GetMethod("Job_ProgressChanged", BindingFlags.Instance Or BindingFlags.NonPublic)
            Dim handlerDelegate As [Delegate] = [Delegate].CreateDelegate(eventHandlerType, Me, handlerMethodInfo)
            Dim [addHandler] As MethodInfo = eventInfo.GetAddMethod()
            Dim addHandlerArgs As Object() = {handlerDelegate}

            [addHandler].Invoke(_job, addHandlerArgs)
        End If

        If _job IsNot Nothing Then
            Dim eventInfo As EventInfo = jobType.GetEvent("JobList")
            Dim eventHandlerType As Type = eventInfo.EventHandlerType
            Dim handlerMethodInfo As MethodInfo = GetType(Job).GetMethod("Job_JobList", BindingFlags.Instance Or BindingFlags.NonPublic)
            Dim handlerDelegate As [Delegate] = [Delegate].CreateDelegate(eventHandlerType, Me, handlerMethodInfo)
            Dim [addHandler] As MethodInfo = eventInfo.GetAddMethod()
            Dim addHandlerArgs As Object() = {handlerDelegate}

            [addHandler].Invoke(_job, addHandlerArgs)
        End If
    End Sub

    ''' <summary>
    ''' Builds fresh delegates instead of keeping the ones AddEvents created. Removal still works
    ''' because .NET delegate equality compares the target instance and the method, not object
    ''' identity.
    ''' </summary>
    Private Sub RemoveEvents()
        Dim jobType As Type = QuateTorLib.Ass.GetType("QuateTor.Job")

        If _job IsNot Nothing Then
            Dim eventInfo As EventInfo = jobType.GetEvent("Completed")
            Dim eventHandlerType As Type = eventInfo.EventHandlerType
            Dim handlerMethodInfo As MethodInfo = GetType(Job).GetMethod("Job_Completed", BindingFlags.Instance Or BindingFlags.NonPublic)
            Dim handlerDelegate As [Delegate] = [Delegate].CreateDelegate(eventHandlerType, Me, handlerMethodInfo)
            Dim [removeHandler] As MethodInfo = eventInfo.GetRemoveMethod()
            Dim removeHandlerArgs As Object() = {handlerDelegate}

            [removeHandler].Invoke(_job, removeHandlerArgs)
        End If

        If _job IsNot Nothing Then
            Dim eventInfo As EventInfo = jobType.GetEvent("ProgressChanged")
            Dim eventHandlerType As Type = eventInfo.EventHandlerType
            Dim handlerMethodInfo As MethodInfo = GetType(Job).GetMethod("Job_ProgressChanged", BindingFlags.Instance Or BindingFlags.NonPublic)
            Dim handlerDelegate As [Delegate] = [Delegate].CreateDelegate(eventHandlerType, Me, handlerMethodInfo)
            Dim [removeHandler] As MethodInfo = eventInfo.GetRemoveMethod()
            Dim removeHandlerArgs As Object() = {handlerDelegate}

            [removeHandler].Invoke(_job, removeHandlerArgs)
        End If

        If _job IsNot Nothing Then
            Dim eventInfo As EventInfo = jobType.GetEvent("JobList")
            Dim eventHandlerType As Type = eventInfo.EventHandlerType
            Dim handlerMethodInfo As MethodInfo = GetType(Job).GetMethod("Job_JobList", BindingFlags.Instance Or BindingFlags.NonPublic)
            Dim handlerDelegate As [Delegate] = [Delegate].CreateDelegate(eventHandlerType, Me, handlerMethodInfo)
            Dim [removeHandler] As MethodInfo = eventInfo.GetRemoveMethod()
            Dim removeHandlerArgs As Object() = {handlerDelegate}

            [removeHandler].Invoke(_job, removeHandlerArgs)
        End If
    End Sub

    ''' <summary>
    ''' Reads JobInstance only for its exception. A missing job makes the getter throw, which is
    ''' caught, and False is returned.
    ''' </summary>
    Public Function JobOk() As Boolean
        Try
            If JobInstance IsNot Nothing Then
                Return True
            End If
        Catch ex As Exception
        End Try

        Return False
    End Function

    Public Function HasNotLoadedActions() As Boolean
        Return JobInstance.HasNotLoadedActions()
    End Function

    ''' <summary>
    ''' Looks the name up in the job's run context, so the value reflects the running job rather
    ''' than VariablesUser.
    ''' </summary>
    Public Function VariableGet(name As String) As Object
        Return JobInstance.RunContext.Variable.Get(name)
    End Function

    Public ReadOnly Property VariablesUser As Dictionary(Of String, Object)
        Get
            Return _jobVariablesUser
        End Get
    End Property

    Public Function GetNewLogFileId(Optional jobFileName As String = "") As String
        Return JobInstance.GetNewLogFileId(jobFileName)
    End Function

    ''' <summary>
    ''' Stores the outcome before raising Completed, so a synchronous Run and any subscriber see the
    ''' same cancel and error values.
    ''' </summary>
    Private Sub Job_Completed(sender As Object, e As Object)
        _jobCancelled = e.Cancelled
        _jobError = e.[Error]
        RaiseEvent Completed(Me, New CompletedEventArgs(e.Cancelled, e.[Error]))
    End Sub

    Private Sub Job_ProgressChanged(sender As Object, e As Object)
        RaiseEvent ProgressChanged(Me, New ProgressChangedEventArgs(e.ProgressPercentage))
    End Sub

    ''' <summary>
    ''' Merges user variables into the job's own collection: missing keys are added and existing
    ''' ones overwritten. For example, with VariablesUser {"A": 1} and a job collection {"A": 0,
    ''' "B": 2}, the result is {"A": 1, "B": 2}. Whether keys match depends on the comparer of the
    ''' job's collection, not on this dictionary's.
    ''' </summary>
    Private Sub Job_JobList(sender As Object, e As Object)
        If _jobVariablesUser.Count > 0 Then
            For Each itemKey As String In _jobVariablesUser.Keys
                If e.VariablesUser.ContainsKey(itemKey) = False Then
                    e.VariablesUser.Add(itemKey, _jobVariablesUser.Item(itemKey))
                Else
                    e.VariablesUser(itemKey) = _jobVariablesUser.Item(itemKey)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Safe to call twice: the second call finds _job Nothing and only clears the user variables.
    ''' Events are removed before disposal so the disposed job holds no reference back to this
    ''' instance.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If _job IsNot Nothing Then
            RemoveEvents()
            _job.Dispose()
            _job = Nothing
        End If

        _jobVariablesUser.Clear()
    End Sub

End Class

''' <summary>
''' Created only inside this assembly (Friend constructor), so consumers receive progress but cannot
''' forge it.
''' </summary>
Public Class ProgressChangedEventArgs
    Inherits EventArgs
    Public ReadOnly ProgressPercentage As Integer

    Friend Sub New(progressPercentage As Integer)
        Me.ProgressPercentage = progressPercentage
    End Sub
End Class
''' <summary>
''' Carries the same pair of values that JobRunResult exposes, for callers using RunAsync.
''' </summary>
Public Class CompletedEventArgs
    Inherits EventArgs
    Public ReadOnly [Error] As Exception
    Public ReadOnly Cancelled As Boolean

    Friend Sub New(cancelled As Boolean, [error] As Exception)
        Me.[Error] = [error]
        Me.Cancelled = cancelled
    End Sub
End Class
