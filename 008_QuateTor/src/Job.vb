' Holds a list of action items that form a tree through their Parent IDs, and runs that tree. Run
' logs the start details for the top-level job, then either starts a BackgroundWorker whose DoWork
' calls RunJob, or calls RunJob on the caller's thread. RunJob executes the enabled items directly
' under this job's parent ID, each on its own thread through TaskRun with an optional timeout. For
' items that allow sub-actions it builds a child Job that shares the RunContext and item list and
' forwards its events to this job. Pause, resume and single-step interrupt a sleeping thread
' stored on the Runner, and completion moves Parameter into Return before raising Completed.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading
Imports QuateTor.Interfaces

Namespace QuateTor
    ''' <summary>
    ''' One class serves as the top-level job, where _parent is empty, and as the child job for a
    ''' container item. Many branches test for an empty _parent to do master-only work such as
    ''' logging, variable setup, ending the job and renaming the log.
    ''' </summary>
    Public Class Job
        Implements IJob, IDisposable

        ''' <summary>
        ''' ID of the action item whose direct children this job runs; empty for the top-level job.
        ''' It is only set by the private child constructor.
        ''' </summary>
        Private ReadOnly _parent As String = ""
        ''' <summary>
        ''' Log indentation depth; a child gets its parent's value plus one, and RunJob sets the
        ''' top-level job to 1 once setup is done.
        ''' </summary>
        Private _indent As Integer = 0 'Für Einrückung bei Unterjobs
        ''' <summary>
        ''' Start time that EndJob measures the reported runtime from; Run sets it on every call.
        ''' </summary>
        Private _jobStart As Date  'start time of Job

        ''' <summary>
        ''' Created only by Run for an asynchronous top-level start; WithEvents wires the DoWork,
        ''' ProgressChanged and RunWorkerCompleted handlers below.
        ''' </summary>
        Private WithEvents BackgroundWorker As ComponentModel.BackgroundWorker = Nothing


        ''' <summary>
        ''' Shared, so one subscriber serves every Job instance; UsedVariables and RunJob raise it
        ''' with an empty case-insensitive dictionary that handlers may fill with variable names and
        ''' values.
        ''' </summary>
        Public Shared Event JobList(sender As Object, e As JobListEventArgs)

        ''' <summary>
        ''' A child job's events are relayed by its parent through AddHandler, so subscribers on the
        ''' top-level job also see actions nested at any depth.
        ''' </summary>
        Public Event ProgressChanged(sender As Object, e As ProgressChangedEventArgs)
        Public Event Completed(sender As Object, e As CompletedEventArgs)
        Public Event BeforeActionStart(sender As Object, e As ActionEventArgs)
        Public Event AfterActionDone(sender As Object, e As ActionEventArgs)

        ''' <summary>
        ''' Raised on the job thread just before it blocks on the pause thread and again after that
        ''' thread ends.
        ''' </summary>
        Public Event JobPaused(sender As Object, e As ActionEventArgs)
        Public Event JobResumed(sender As Object, e As ActionEventArgs)

        ''' <summary>
        ''' Builds a child job for one container item. It shares the parent's RunContext and
        ''' ActionItems list by reference, so variables, RunExit and row data are common to the
        ''' whole tree. Assigning the backing field _Parameter makes the child use the same
        ''' Parameter list. LogFileRename is forced to False so only the top-level job renames the
        ''' log. This constructor does not attach the ListChanged handler.
        ''' </summary>
        Private Sub New(parentJob As Job, parentId As String)
            RunContext = parentJob.RunContext

            ActionItems = parentJob.ActionItems  'Liste der auszuführenden Actions
            _indent = parentJob._indent + 1 'Einrückung erhöhen

            Async = parentJob.Async
            Trigger = parentJob.Trigger
            _Parameter = parentJob.Parameter 'Parameter vom Action
            _SaveOptions = parentJob.SaveOptions
            StepStart = parentJob.StepStart
            StepPercent = parentJob.StepPercent
            _jobStart = parentJob._jobStart

            JobFile = parentJob.JobFile
            GlobalTimeout = parentJob.GlobalTimeout

            _parent = parentId 'actionbox.action_nr

            LogFileId = parentJob.LogFileId ' LogFileId
            LogFileRename = False
            IsJobInJob = parentJob.IsJobInJob
        End Sub

        ''' <summary>
        ''' Top-level constructor: a fresh RunContext, plus a ListChanged subscription so every add,
        ''' remove or edit in ActionItems renumbers the rows while AutobuildRowNr is True.
        ''' </summary>
        Public Sub New()
            RunContext = New RunContext
            AddHandler ActionItems.ListChanged, AddressOf ActionItems_ListChanged
        End Sub

        ''' <summary>
        ''' Null when RunContext or its Runner is Nothing; DirectCast throws if the runner is some
        ''' other IRunner type.
        ''' </summary>
        Public ReadOnly Property Runner As Runner
            Get
                Return DirectCast(RunContext?.Runner, Runner)
            End Get
        End Property

        ''' <summary>
        ''' When False, or when the Runner already owns a BackgroundWorker, Run executes RunJob on
        ''' the calling thread and returns only after the job ends.
        ''' </summary>
        Public Property Async As Boolean = True 'Async = Benutzt für RunJob nur BackgroundworkerImplementation

        ''' <summary>
        ''' Shared by reference with every child job; after completion its contents are copied into
        ''' Return and the list is emptied.
        ''' </summary>
        Public ReadOnly Property Parameter As New List(Of Object) '(Job wird als Object eingelesen

        ''' <summary>
        ''' Receives the Parameter contents after each completed run. Dispose keeps disposable
        ''' variables that also appear here alive when JobInJob is set.
        ''' </summary>
        Friend ReadOnly Property [Return] As New List(Of Object) '(Job wird als Object eingelesen

        <ComponentModel.DefaultValue("")>
        Public ReadOnly Property SaveOptions As New JobSaveOptions

        Public Property Trigger As String = ""

        Public Property JobFile As String = ""
        ''' <summary>
        ''' Seconds allowed to each action whose UseTimeout is set; TaskRun treats 0 as no limit.
        ''' </summary>
        Public Property GlobalTimeout As Integer = 600
        ''' <summary>
        ''' StepStart and StepPercent give this job's progress range in percent: the first step
        ''' starts at StepStart and each enabled direct child takes StepPercent.
        ''' </summary>
        Public Property StepStart As Double Implements IJob.StepStart
        Public Property StepPercent As Double Implements IJob.StepPercent

        Public Property IsJobInJob As Boolean = False
        ''' <summary>
        ''' When False, list changes leave RowNr untouched, and BuildRowNr has to be called
        ''' explicitly.
        ''' </summary>
        Public Property AutobuildRowNr As Boolean = True
        Public Property ActionItems As New ComponentModel.BindingList(Of ActionItem)

        Private Sub ActionItems_ListChanged(sender As Object, e As ComponentModel.ListChangedEventArgs)
            If AutobuildRowNr Then
                BuildRowNr()
            End If
        End Sub

        ''' <summary>
        ''' Numbers rows depth-first starting at 1. Example: root A, then B under A, then root C
        ''' gives A=1, B=2, C=3. Root items are those whose Parent is the empty string.
        ''' </summary>
        Public Sub BuildRowNr()
            Dim nr As Integer = 0
            BuildRowNr(nr, "")
        End Sub

        ''' <summary>
        ''' The counter is ByRef so numbering continues across recursion levels. Siblings keep their
        ''' list order, and an item whose Parent names no existing ID is never reached and keeps its
        ''' old RowNr.
        ''' </summary>
        Private Sub BuildRowNr(ByRef nr As Integer, parent As String)
            For Each ai As ActionItem In ActionItems.Where(Function(item) item.Parent.Equals(parent))
                nr += 1
                ai.RowNr = nr
                BuildRowNr(nr, ai.ID)
            Next
        End Sub

        ''' <summary>
        ''' Shared with all child jobs built from this one and set to Nothing by Dispose.
        ''' </summary>
        Public Property RunContext As RunContext

        'Liste der Variablen die der Job benutzt, die User aber auch ermitteln können
        Public ReadOnly Property UsedVariables As List(Of String)
            Get
                ' Keys compare case-insensitively under the current culture, so "Name" and "NAME"
                ' count once and the first spelling seen is kept.
                Dim vars As New Dictionary(Of String, String)(StringComparer.CurrentCultureIgnoreCase)
                ' Handlers of the shared JobList event receive this args object; the names they
                ' place in VariablesUser are merged after the attribute scan.
                Dim e As New JobListEventArgs(New Dictionary(Of String, Object)(StringComparer.CurrentCultureIgnoreCase))
                ' An exception anywhere in the scan silently drops the rest of it, but the
                ' standard names below are still added.
                Try
                    RaiseEvent JobList(Me, e)
                    If ActionItems IsNot Nothing Then
                        For Each ai In ActionItems
                            ' Reflects over the public properties of every action instance; only
                            ' properties marked with VariableAttribute or ListAttribute contribute
                            ' names.
                            For Each p In ai.ActionInstance.GetType().GetProperties
                                Dim objAtt() = p.GetCustomAttributes(False)
                                If objAtt.Length > 0 Then
                                    For i As Integer = 0 To objAtt.Length - 1
                                        Select Case True
                                            Case TypeOf objAtt(i) Is VariableAttribute
                                                'Variable oder Text mit Variable in Action
                                                Dim va = DirectCast(objAtt(i), VariableAttribute)
                                                ' The whole value is a variable name: every % is
                                                ' removed, so "%NAME%" gives "NAME", and a value
                                                ' left empty is skipped.
                                                If va.OnlyVariable Then
                                                    'reine Variable (zB. %NAME% oder %Prozessoptionen% )
                                                    Dim value As Object = p.GetValue(ai.ActionInstance, Nothing)
                                                    If value IsNot Nothing Then
                                                        Dim name As String = value.ToString
                                                        name = name.Replace("%", "")
                                                        If (name.Length > 0) AndAlso (Not vars.ContainsKey(name)) Then
                                                            vars.Add(name, name)
                                                        End If
                                                    End If
                                                Else
                                                    'Text mit evtl. Variable (zB. "ABC %NAME% XYZ")
                                                    Dim value As Object = p.GetValue(ai.ActionInstance, Nothing)
                                                    If value IsNot Nothing Then
                                                        Dim text As String = value.ToString
                                                        ' Only a value that starts and ends with % and
                                                        ' contains exactly two of them, such as "%NAME%",
                                                        ' adds a name; "ABC %NAME% XYZ" adds none. The
                                                        ' non-short-circuit And evaluates the count in every
                                                        ' case.
                                                        If (text.StartsWith("%") AndAlso text.EndsWith("%")) And (text.Where(Function(x) x = "%").Count = 2) Then
                                                            text = text.Replace("%", "")
                                                            If Not vars.ContainsKey(text) Then
                                                                vars.Add(text, text)
                                                            End If
                                                        End If
                                                    End If
                                                End If

                                            Case TypeOf objAtt(i) Is ListAttribute
                                                'Type = List(Of String) -> [A, B, C]
                                                Dim la = DirectCast(objAtt(i), ListAttribute)
                                                ' For list properties the ToString of the value must
                                                ' match the same two-percent pattern, such as
                                                ' "%ARTIKEL_IDS%", before it is added.
                                                If la.ShowVariable Then
                                                    'reine Variable (zB. %ARTIKEL_IDS% )
                                                    Dim value As Object = p.GetValue(ai.ActionInstance, Nothing)
                                                    If value IsNot Nothing Then
                                                        Dim name As String = value.ToString
                                                        If (name.StartsWith("%") AndAlso name.EndsWith("%")) And (name.Where(Function(x) x = "%").Count = 2) Then
                                                            name = name.Replace("%", "")
                                                            If Not vars.ContainsKey(name) Then
                                                                vars.Add(name, name)
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            Case Else
                                                'nothing
                                        End Select
                                    Next
                                End If
                            Next
                        Next
                    End If
                    ' User-supplied names are merged after the action names; empty keys are
                    ' skipped.
                    If e.VariablesUser IsNot Nothing Then
                        For Each key In e.VariablesUser.Keys
                            If key.Length > 0 Then
                                If Not vars.ContainsKey(key) Then
                                    vars.Add(key, key)
                                End If
                            End If
                        Next
                    End If
                Catch ex As Exception

                End Try

                'Add standard variables
                Try

                    ' These names are always in the result, because RunJob sets TRIGGER,
                    ' PARAMETER, JOB, ERROR and, when the log ID is numeric, JOB_ID for every
                    ' top-level run.
                    If Not vars.ContainsKey("TRIGGER") Then vars.Add("TRIGGER", "TRIGGER")
                    If Not vars.ContainsKey("PARAMETER") Then vars.Add("PARAMETER", "PARAMETER")
                    If Not vars.ContainsKey("WORKDIR") Then vars.Add("WORKDIR", "WORKDIR")
                    If Not vars.ContainsKey("JOB_ID") Then vars.Add("JOB_ID", "JOB_ID")
                    If Not vars.ContainsKey("ERROR") Then vars.Add("ERROR", "ERROR")
                    If Not vars.ContainsKey("JOB") Then vars.Add("JOB", "JOB")

                Catch ex As Exception

                End Try


                Return vars.Keys.ToList

            End Get
        End Property


        ''' <summary>
        ''' Reads and writes go through RunContext.LogHelper, so a child job and its parent see the
        ''' same value, and access after Dispose throws because RunContext is then Nothing.
        ''' </summary>
        Public Property LogFileId As String
            Get
                Return RunContext.LogHelper.LogFileId
            End Get
            Set(value As String)
                RunContext.LogHelper.LogFileId = value
            End Set
        End Property

        ''' <summary>
        ''' Default True for a top-level job and False for children, so EndJob renames the log only
        ''' once, from the top level.
        ''' </summary>
        Public Property LogFileRename As Boolean = True

        ''' <summary>
        ''' Makes Dispose spare variable values that the parent still needs through Return.
        ''' </summary>
        Friend Property JobInJob As Boolean = False

        ''' <summary>
        ''' Entry point. It clears Runner.Cancel, stamps the start time and, for the top-level job
        ''' only, logs the job file, trigger, parameters, assemblies and unlicensed actions. It then
        ''' picks the asynchronous or synchronous path.
        ''' </summary>
        Public Sub Run() Implements IJob.Run
            Runner.Cancel = False
            _jobStart = Now 'Global start of Job 'Elapsed Time immer auf höchsten Job
            If String.IsNullOrEmpty(_parent) Then
                'Master
                Runner.Pause = False
                Runner.PauseThread = Nothing
                ' The start parameters are logged in the encoded form JobParameter produces.
                RunContext.Log(IRunContext.LogLevel.Information, New JobParameter(JobFile, Trigger, Parameter).Base64)

                Runner.ReportProgress(-1, "Job: " & JobFile)
                If Trigger IsNot Nothing Then
                    Runner.ReportProgress(-1, "Trigger: " & Trigger)
                End If
                If Parameter IsNot Nothing Then
                    ' Log numbering is 1-based, so "Parameter 1" shows Parameter(0).
                    For i As Integer = 1 To Parameter.Count
                        Dim val = Parameter(i - 1)
                        If val IsNot Nothing Then
                            Runner.ReportProgress(-1, "Parameter " & i.ToString & ": " & val.ToString)
                        Else
                            Runner.ReportProgress(-1, "Parameter " & i.ToString & ": NOTHING")
                        End If
                    Next
                End If

                ' Only collects distinct assembly names with their versions and unlicensed action
                ' titles for Debug logging; stopping the job for missing licenses happens in
                ' RunJob.
                Dim listAssembly As New Dictionary(Of String, String)
                Dim listNoLicense As New List(Of String)
                For Each ai In ActionItems
                    If Not listAssembly.ContainsKey(ai.Action.AssemblyName.Name) Then
                        listAssembly.Add(ai.Action.AssemblyName.Name, ai.Action.AssemblyName.Version.ToString)
                    End If
                    If Not ai.Action.License.Ok Then
                        Dim text As String = ai.ActionTitle & " (" & ai.Action.AssemblyName.Name & ")"
                        If Not listNoLicense.Contains(text) Then
                            listNoLicense.Add(text)
                        End If
                    End If
                Next

                For Each ass In listAssembly
                    RunContext.Log(IRunContext.LogLevel.Debug, "Assembly: " & ass.Key & " (" & ass.Value & ")")
                Next
                For Each nol In listNoLicense
                    RunContext.Log(IRunContext.LogLevel.Debug, "No license: " & nol)
                Next

                ' Clears results of an earlier run so Return only ever holds the outcome of the
                ' latest completion.
                [Return].Clear()
                Runner.ReportProgress(-1, My.Resources.Language.Job_Run_Started)
            End If

            ' A new worker is only made when the Runner has none, so a Run reached from inside a
            ' running worker stays synchronous on that thread.
            If (Runner.BackgroundWorker Is Nothing) And Async Then
                ' The caller's SynchronizationContext and cultures are packed into a Collection
                ' under fixed keys; DoWork unpacks them so resources and formatting on the worker
                ' match the caller.
                Dim ctx As SynchronizationContext = SynchronizationContext.Current

                BackgroundWorker = New ComponentModel.BackgroundWorker With {
                    .WorkerReportsProgress = True,
                    .WorkerSupportsCancellation = True
                }

                Dim coll As Collection = New Collection()
                coll.Add(Thread.CurrentThread.CurrentUICulture, "UICultureInfo")
                coll.Add(Thread.CurrentThread.CurrentCulture, "CultureInfo")
                coll.Add(ctx, "SyncContext")
                ' Returns at once; the cleanup and the Completed event happen in
                ' BackgroundWorker_RunWorkerCompleted.
                BackgroundWorker.RunWorkerAsync(coll)
            Else
                ' Synchronous path. For the top-level job it repeats the RunWorkerCompleted
                ' cleanup, with Cancelled always reported as False.
                RunJob()
                If _parent.Length = 0 Then
                    'nur bei hauptjob
                    MsgBoxStop.ForceClose()
                    CallCompleted(Me, New CompletedEventArgs(False, Runner.LastException))
                    Runner.LastException = Nothing

                    [Return].Clear()
                    ' Whatever Parameter holds at the end becomes the result; emptying Parameter
                    ' and Trigger means the next Run starts without old inputs.
                    [Return].AddRange(Parameter.ToList)
                    Parameter.Clear()
                    Trigger = ""

                    DirectCast(RunContext.Runner, Runner).BackgroundWorker = Nothing
                    BackgroundWorker = Nothing
                End If
            End If
        End Sub

        ''' <summary>
        ''' Acts only while the Runner is busy with a cancellable worker. With withQuery it pauses
        ''' the job first, unless it is already paused, so nothing advances while the dialog is
        ''' open. Yes releases any pause and requests cancellation; any other answer restores the
        ''' earlier running state.
        ''' </summary>
        Public Sub [Stop](withQuery As Boolean)
            If Runner.IsBusy Then
                If Runner.BackgroundWorker.WorkerSupportsCancellation Then
                    Dim answer As MsgBoxResult = MsgBoxResult.Yes
                    Dim vbPause = Runner.Pause
                    If withQuery Then
                        'wenn pausiert, dann ebenfalls Frage aufrufen
                        If Not vbPause Then
                            Pause()
                        End If
                        answer = MsgBoxStop.Show()
                    End If

                    If answer = MsgBoxResult.Yes Then
                        ' Interrupting the pause thread lets RunJob's Join return, so the loop
                        ' reaches its cancellation check instead of waiting forever.
                        If Runner.PauseThread IsNot Nothing Then
                            Try
                                Runner.Pause = False
                                Runner.PauseThread.Interrupt()
                            Catch ex As Exception
                                'nur WaitFor
                            End Try
                        End If
                        Runner.BackgroundWorker?.CancelAsync()
                    Else
                        ' Pause toggles, so calling it again resumes only a job that was running
                        ' before the dialog opened.
                        If Not vbPause Then
                            Pause()
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Toggles pausing. Resuming clears the flag and interrupts the sleeping thread, with
        ''' errors swallowed when no thread is stored yet. Pausing only sets the flag, which RunJob
        ''' checks before the next action starts, so the current action finishes first.
        ''' </summary>
        Public Sub Pause()
            If Runner.IsBusy Then
                If Runner.Pause Then
                    Runner.Pause = False
                    Try
                        Runner.PauseThread.Interrupt()
                    Catch ex As Exception
                    Finally
                        Runner.PauseThread = Nothing
                    End Try
                Else
                    Runner.Pause = True
                End If
            End If
        End Sub

        ''' <summary>
        ''' Wakes the pause thread but leaves Runner.Pause True, so RunJob runs exactly one more
        ''' action and then blocks again before the following one.
        ''' </summary>
        Public Sub SingleStep()
            If Runner.IsBusy AndAlso Runner.Pause Then
                Try
                    Runner.PauseThread.Interrupt()
                Catch ex As Exception
                Finally
                    Runner.PauseThread = Nothing
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Starts a background thread that only sleeps; RunJob joins it, so the job stays blocked
        ''' until the thread is interrupted. IsBackground keeps it from holding the process open.
        ''' </summary>
        Private Function PauseJob() As Thread
            Dim pauseThread As New Thread(AddressOf PauseJobThread)
            pauseThread.CurrentUICulture = Thread.CurrentThread.CurrentUICulture
            pauseThread.CurrentCulture = Thread.CurrentThread.CurrentCulture
            pauseThread.IsBackground = True
            pauseThread.Start()
            Return pauseThread
        End Function

        ''' <summary>
        ''' Interrupt makes Sleep throw ThreadInterruptedException; catching it ends the thread and
        ''' releases the Join in RunJob.
        ''' </summary>
        Private Sub PauseJobThread()
            'Thread für paused Job
            Try
                Thread.Sleep(Timeout.Infinite)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' True if any item is a DummyAction placeholder, meaning its action could not be loaded,
        ''' or reports errors.
        ''' </summary>
        Public Function HasNotLoadedActions() As Boolean
            Return (From item As ActionItem In ActionItems
                    Where TypeOf (item.ActionInstance) Is DummyAction OrElse item.HasErrors).Count > 0
        End Function

        ''' <summary>
        ''' Builds the file name without extension, two spaces, then the current time formatted as
        ''' yyyy-MM-dd HH_mm_ss-fff, with underscores because colons are not allowed in file names.
        ''' When both the argument and JobFile are empty the name part is "No_Job".
        ''' </summary>
        Public Function GetNewLogFileId(Optional jobFileName As String = "") As String
            'set default No_Job without jobfilename
            Dim id As String = "No_Job"
            If String.IsNullOrEmpty(jobFileName) Then
                jobFileName = JobFile
            End If
            If Not String.IsNullOrEmpty(jobFileName) Then
                id = Path.GetFileNameWithoutExtension(jobFileName).Trim
            End If
            Return $"{id}  {Now.ToString("yyyy-MM-dd HH_mm_ss-fff")}"
        End Function

        ''' <summary>
        ''' Runs this job's level of the tree. It is called on the worker thread from DoWork or
        ''' directly from Run, and recursively through actions that receive a child job in their
        ''' RunOptions.
        ''' </summary>
        Private Sub RunJob()

            'Nur für Runner

            '
            ' Step der Action in Prozent
            '
            Dim totalSteps As Integer = 0
            'Null Schritte = Erfolg
            Dim current As Integer = 0
            ' The top-level job resets Message and Succeed on every item, because the Or makes the
            ' filter true for all; a child resets only its direct children. totalSteps counts only
            ' enabled direct children.
            For Each item In ActionItems.Where(Function(ai) String.IsNullOrEmpty(_parent) Or ai.Parent.Equals(_parent))
                item.Message = String.Empty
                item.Succeed = False

                If item.Enabled AndAlso item.Parent.Equals(_parent) Then
                    'änderung in enable/disabled
                    totalSteps += 1
                End If
            Next
            ' Setup done once per run by the top-level job: a license check, variable seeding and
            ' run info.
            If String.IsNullOrEmpty(_parent) Then
                'nur im Hauptjob
                RunContext.LogHelper.Indent = _indent
                RunContext.RunExit = False

                'Checke Lizenzen aller Actions
                If ActionItems.Where(Function(ai) Not ai.Action.License.Ok).Count > 0 Then
                    For Each item In ActionItems.Where(Function(ai) Not ai.Action.License.Ok)
                        Dim ae As ApplicationException =
                            New ApplicationException(String.Format(My.Resources.Language.Job_RunJob_ActionHasNoLicense, item.Title, item.Action.AssemblyName.Name))
                        RunContext.LogHelper.Indent = _indent
                        RunContext.Runner.ReportProgress(-1, ae)
                        Runner.LastException = ae
                    Next
                    RunContext.RunExit = True
                    Runner.Cancel = True
                    RunContext.LogHelper.Indent = 0
                    EndJob(My.Resources.Language.Job_RunJob_ActionsWithoutLicenseFound, EndJobReason.Error)
                    Return
                End If

                'setze alle Variablen auf nothing
                RunContext.Variable.List.Clear()

                Dim listVariables As New Dictionary(Of String, Object)(StringComparer.CurrentCultureIgnoreCase)
                RaiseEvent JobList(Me, New JobListEventArgs(listVariables))
                If listVariables IsNot Nothing Then
                    For Each vn In listVariables.Keys
                        RunContext.Variable.Set(vn, listVariables.Item(vn))
                    Next
                End If

                For Each varName In UsedVariables.Where(Function(v) Not RunContext.Variable.List.Keys.Contains(v, StringComparer.OrdinalIgnoreCase)).OrderBy(Function(v) v)
                    'alle die Job benötigt, die noch nicht da sind 
                    RunContext.Variable.Set(varName, Nothing)
                Next

                RunContext.RunInfoSet(-1, "")
                ' Each run gets a new GUID as its job ID, plus the start time, parameters and job
                ' file in run info.
                RunContext.RunInfoSet(IRunContext.RunInfoType.JobID, Guid.NewGuid.ToString())
                RunContext.RunInfoSet(IRunContext.RunInfoType.JobStart, Now)
                RunContext.RunInfoSet(IRunContext.RunInfoType.Parameter, Parameter)
                RunContext.RunInfoSet(IRunContext.RunInfoType.Jobfile, JobFile)

                ' The timeout is also stored under a string key so code holding only the
                ' RunContext can read it.
                RunContext.RunInfo("GlobalTimeout") = GlobalTimeout

                ' PARAMETER holds the whole parameter list as one object, taken from run info.
                RunContext.Variable.Set("PARAMETER", RunContext.RunInfo(IRunContext.RunInfoType.Parameter)) 'liste als object
                RunContext.Variable.Set("TRIGGER", Trigger)
                RunContext.Variable.Set("JOB", JobFile)
                ' JOB_ID is overwritten only by a numeric log ID; an ID from GetNewLogFileId
                ' contains letters and spaces, so in that case JOB_ID keeps its seeded value.
                If Not String.IsNullOrEmpty(LogFileId) AndAlso IsNumeric(LogFileId) Then
                    RunContext.Variable.Set("JOB_ID", LogFileId)
                End If

                ' Each top-level step gets an equal share of 100. Example: 4 enabled root items
                ' give 25, so the item with current = 2 starts at 50.
                StepStart = 0
                '
                ' Step der Action in Prozent
                '
                StepPercent = 100 / totalSteps
                _indent = 1     'Für LogEinrückung bei Unterjobs
            Else
                ' A child divides the slot it was given. Example: a parent slot of 25 with 5
                ' enabled children gives 5 each, starting at the child's StepStart. With no
                ' enabled children it becomes 0, and a slot of 0 stays 0.
                If StepPercent > 0 Then 'wenn 0, dann ist "das Unterjob"
                    If totalSteps = 0 Then
                        StepPercent = 0
                    Else
                        StepPercent /= totalSteps
                    End If
                End If
            End If

            'Run Job:
            Runner.LastException = Nothing

            ' Main loop over enabled direct children in list order; current counts completed steps
            ' for progress.
            For Each item In ActionItems.Where(Function(ai) ai.Enabled AndAlso ai.Parent.Equals(_parent))
                Dim progressText As String = $"{item.Title}  #{item.RowNr}"
                ' With a worker, cancellation is checked before each action and progress goes
                ' through the Runner. Without one, ProgressChanged is raised directly, and for a
                ' synchronous top-level job it is also passed to Runner.ReportProgress.
                If Runner.BackgroundWorker IsNot Nothing Then
                    'Userabbruch-Prüfung
                    If Runner.CancellationPending Then
                        RunContext.RunExit = True
                        RunContext.LogHelper.Indent = 0
                        EndJob(My.Resources.Language.Job_RunJob_UserAborted, EndJobReason.Cancel)
                        Return
                    End If
                    RunContext.LogHelper.Indent = _indent
                    ' Before an action the report shows the start of its slot: StepStart 0,
                    ' StepPercent 25 and current 2 report 50.
                    Runner.ReportProgress(StepStart + (current * StepPercent), progressText)

                Else
                    'Event wird in background worker direkt aufgerufen
                    'Customer kann ohne Backgroundworker sofort report erhalten
                    CallProgressChanged(Me, New ProgressChangedEventArgs(StepStart + (current * StepPercent), progressText))
                    If Not Async AndAlso Not IsJobInJob Then
                        RunContext.LogHelper.Indent = _indent
                        Runner.ReportProgress(StepStart + (current * StepPercent), progressText)
                    End If
                End If

                CallBeforeActionStart(Me, New ActionEventArgs(item))

                ' The pause check sits after BeforeActionStart and before the action runs, so a
                ' paused job stops on the next item. Join blocks until Pause, SingleStep or Stop
                ' interrupts the stored thread.
                If TryCast(RunContext.Runner, Runner).Pause Then
                    Dim vbRunner = (TryCast(RunContext.Runner, Runner))
                    Dim th = PauseJob()
                    vbRunner.PauseThread = th
                    If Not vbRunner.Pause Then
                        ' Resumed before the pause thread was stored, so release it here.
                        th.Interrupt()
                    End If
                    CallJobPaused(Me, New ActionEventArgs(item))
                    ' Throughout, -1 marks a message-only report; this class's worker handler does
                    ' not forward those as ProgressChanged.
                    Runner.ReportProgress(-1, "Job angehalten")
                    th.Join()
                    CallJobResumed(Me, New ActionEventArgs(item))
                    Runner.ReportProgress(-1, "Job läuft weiter")
                End If

                Dim subJob As Job = Nothing
                Dim succeed As Boolean
                Dim errText As String
                Try
                    ' A container item gets a child job over the same context. Its events are
                    ' relayed to this job's subscribers, and its progress slot is this item's
                    ' slot.
                    If item.AllowSubAction Then
                        subJob = New Job(Me, item.ID) With {.GlobalTimeout = GlobalTimeout} 'setzt alle Variablen zurück
                        AddHandler subJob.BeforeActionStart, AddressOf CallBeforeActionStart
                        AddHandler subJob.AfterActionDone, AddressOf CallAfterActionDone
                        AddHandler subJob.Completed, AddressOf CallCompleted
                        AddHandler subJob.ProgressChanged, AddressOf CallProgressChanged
                        AddHandler subJob.JobPaused, AddressOf CallJobPaused
                        AddHandler subJob.JobResumed, AddressOf CallJobResumed
                        subJob.StepStart = StepStart + (current * StepPercent)
                        subJob.StepPercent = StepPercent

                    End If

                    ' RunOptions passes the child job, which is Nothing for plain items, together
                    ' with the item and parent IDs and the progress range.
                    Dim ro As New RunOptions(subJob, item.ID, item.Parent, StepStart + (current * StepPercent), StepPercent)

                    Dim run As New TaskRun
                    RunContext.LogHelper.Indent = _indent
                    ' The timeout is GlobalTimeout only for items with UseTimeout, otherwise 0,
                    ' which TaskRun treats as no limit.
                    run.Run(CType(IIf(item.UseTimeout, GlobalTimeout, 0), Integer), item, RunContext, ro)
                    ' TaskRun.Run rethrows a recorded error, so failures of the action itself
                    ' normally arrive in the Catch below, which also honours IgnoreError when
                    ' reporting.
                    If run.Error IsNot Nothing Then
                        succeed = False
                        errText = run.Error.Message
                        RunContext.LogHelper.Indent = _indent
                        RunContext.Runner.ReportProgress(-1, run.Error)
                    Else
                        errText = String.Empty
                        succeed = True
                    End If

                Catch ex As Exception
                    ' An ignored error is wrapped in QuateTorWarningException so the report can be
                    ' told apart from a fatal one; LastException is set either way.
                    succeed = False
                    errText = ex.Message
                    If RunContext IsNot Nothing Then
                        RunContext.LogHelper.Indent = _indent
                        If item.IgnoreError Then
                            RunContext.Runner.ReportProgress(-1, New QuateTorWarningException With {.Exception = ex})
                        Else
                            RunContext.Runner.ReportProgress(-1, ex)
                        End If
                    End If
                    Runner.LastException = ex
                End Try

                ' Detaches the relays so the child no longer forwards events and can be dropped;
                ' it is not disposed here.
                If subJob IsNot Nothing Then
                    RemoveHandler subJob.BeforeActionStart, AddressOf CallBeforeActionStart
                    RemoveHandler subJob.AfterActionDone, AddressOf CallAfterActionDone
                    RemoveHandler subJob.Completed, AddressOf CallCompleted
                    RemoveHandler subJob.ProgressChanged, AddressOf CallProgressChanged
                    RemoveHandler subJob.JobPaused, AddressOf CallJobPaused
                    RemoveHandler subJob.JobResumed, AddressOf CallJobResumed

                    subJob = Nothing
                End If

                ' ERROR always holds the message of the last finished action, empty on success,
                ' unless the run is already exiting.
                item.Succeed = succeed
                item.Message = errText
                If Not RunContext.RunExit Then
                    RunContext.Variable.Set("ERROR", errText)
                End If

                ' Raised even for a failed action, before the job decides whether to stop.
                CallAfterActionDone(Me, New ActionEventArgs(item))

                ' A failure without IgnoreError ends the job with reason Error. In a child, the
                ' shared RunExit also makes each parent loop return right after its TaskRun comes
                ' back.
                If Not succeed Then
                    If Not item.IgnoreError Then
                        RunContext.RunExit = True
                        Runner.Cancel = True
                        RunContext.LogHelper.Indent = 0
                        EndJob(My.Resources.Language.Job_RunJob_ActionReturnsError, EndJobReason.Error)
                        Return
                    End If
                End If

                ' ExitStatement in run info steers early exits. A string starting with "Job" ends
                ' the whole job successfully. A list of action GUIDs is resolved by GetActionId to
                ' the nearest enabled ancestor whose action GUID is in the list; that ancestor's
                ' ID is stored, and RunExit unwinds the nested loops. When the loop that owns that
                ' ancestor sees a stored ID equal to the item just run, it clears the exit and
                ' continues with the next sibling.
                Dim exitstatement As Object = RunContext.RunInfo("ExitStatement")
                If exitstatement IsNot Nothing Then
                    If Not RunContext.RunExit Then
                        If TypeOf exitstatement Is String AndAlso exitstatement.ToString.StartsWith("Job") Then
                            'Ende mit erfolg aber sonst nichts mehr machen
                            RunContext.RunExit = True
                            Runner.Cancel = True
                            RunContext.LogHelper.Indent = 0
                            ' The item's RowNr goes into the message; the Return at the check
                            ' below then leaves the loop.
                            EndJob(String.Format(My.Resources.Language.Job_RunJob_CommandAbortet, item.RowNr), EndJobReason.Ok)
                        End If
                        If TypeOf exitstatement Is List(Of String) Then
                            Dim exitActionId As String = GetActionId(item, DirectCast(exitstatement, List(Of String)))
                            RunContext.RunInfo("ExitStatement") = exitActionId
                            If exitActionId IsNot Nothing Then
                                RunContext.RunExit = True
                                Runner.Cancel = True
                            End If
                        End If
                    ElseIf TypeOf exitstatement Is String AndAlso exitstatement.ToString.Equals(item.ID) Then
                        RunContext.RunInfo("ExitStatement") = Nothing
                        RunContext.RunExit = False
                        Runner.Cancel = False
                    End If
                End If

                ' In a child this returns control to the parent's TaskRun, and the parent then
                ' sees the same RunExit through the shared context.
                If RunContext.RunExit Then Return 'Nur bei Runner

                'Steuerung
                Runner.LastException = Nothing

                ' After each action the job checks cancellation again, then advances current and
                ' reports the end of the item's slot. The title is Nothing on success, so only the
                ' percentage changes.
                If Runner.BackgroundWorker IsNot Nothing Then
                    If Runner.BackgroundWorker.CancellationPending Then
                        RunContext.RunExit = True
                        RunContext.LogHelper.Indent = _indent
                        EndJob(My.Resources.Language.Job_RunJob_UserAborted, EndJobReason.Cancel)
                        Return
                    Else
                        If _parent = item.Parent Then
                            current += 1
                            ' schrittweiter Fortschritt ( nur wenn nicht im Event ReportProgress übergebeben )
                            Dim taskReportChangeTitle As String = Nothing
                            If Not item.Succeed Then
                                taskReportChangeTitle = $"{item.Title} - {My.Resources.Language.Job_RunJob_Error}{item.Message}"
                            End If

                            RunContext.LogHelper.Indent = _indent
                            RunContext.Runner.ReportProgress(StepStart + (current * StepPercent), taskReportChangeTitle)
                        End If
                    End If
                Else
                    If _parent = item.Parent Then
                        'schreiten nur bei höchsten Job
                        current += 1
                        ' schrittweiter Fortschritt ( nur wenn nicht im Event ReportProgress übergebeben )
                        Dim taskReportChangeTitle As String = Nothing
                        If Not item.Succeed Then
                            taskReportChangeTitle = $"{item.Title} - {My.Resources.Language.Job_RunJob_Error}{item.Message}"
                        End If
                        'report with message only, if not = null
                        RunContext.LogHelper.Indent = _indent
                        CallProgressChanged(Me, New ProgressChangedEventArgs(StepStart + (current * StepPercent), taskReportChangeTitle))
                    End If
                End If
            Next

            ' Only the top-level job calls EndJob on normal completion; a child just steps the log
            ' indentation back one level.
            If _parent = String.Empty Then
                'End Job
                RunContext.LogHelper.Indent = 0
                EndJob("Job beendet", EndJobReason.Ok)
            Else
                RunContext.LogHelper.Indent = _indent - 1
            End If

        End Sub

        ''' <summary>
        ''' Walks up the item's ancestors through Parent IDs, skipping nothing but stopping at a
        ''' disabled or missing parent. It returns the ID of the first ancestor whose action GUID is
        ''' in the list, or Nothing when it reaches the root.
        ''' </summary>
        Private Function GetActionId(ai As ActionItem, actionGuids As List(Of String)) As String
            Dim found = ActionItems.Where(Function(item) item.Enabled AndAlso item.ID.Equals(ai.Parent)).FirstOrDefault
            If found IsNot Nothing Then
                If actionGuids.Contains(found.Action.Guid) Then
                    Return found.ID
                Else
                    'search in parent
                    Return GetActionId(found, actionGuids)
                End If
            End If
            Return Nothing
        End Function


        ''' <summary>
        ''' Ok leaves the log name as it is; Cancel and Error append a suffix in EndJob.
        ''' </summary>
        Private Enum EndJobReason
            Ok
            Cancel
            [Error]
        End Enum

        ''' <summary>
        ''' Reports the end text, closes a message box stored in run info through a late-bound Close
        ''' with any error ignored, reports the runtime and renames the log. Child jobs also call it
        ''' on error or cancel.
        ''' </summary>
        Private Sub EndJob(endetext As String, reason As EndJobReason)

            'Schließe offene MessageBoxen
            '
            Runner.ReportProgress(-1, endetext)
            Try
                Dim customMessageBox As Object = RunContext.RunInfo("CustomMessageBox")
                If customMessageBox IsNot Nothing Then
                    customMessageBox.Close()
                End If
            Catch
                'nothing
            End Try

            'Elapsed Time und Anpassung wenn > 1 Tag
            Dim elapsedTime As Date = Now
            ' The runtime is split into days plus the remainder of each unit. Example: 93784
            ' seconds gives 1 day, 26 mod 24 = 2 hours, 1563 mod 60 = 3 minutes and 4 seconds,
            ' shown as "1 days 02:03:04".
            Dim dt As Integer = DateDiff(DateInterval.Day, _jobStart, elapsedTime)
            Dim hh As Integer = DateDiff(DateInterval.Hour, _jobStart, elapsedTime) Mod 24
            Dim mi As Integer = DateDiff(DateInterval.Minute, _jobStart, elapsedTime) Mod 60
            Dim ss As Integer = DateDiff(DateInterval.Second, _jobStart, elapsedTime) Mod 60
            ' TimeSerial turns the remainder into a time of day so Format can print HH:mm:ss;
            ' whole days are printed separately because the time alone wraps at 24 hours.
            elapsedTime = TimeSerial(hh, mi, ss)
            Runner.ReportProgress(-1, My.Resources.Language.Job_EndJob_Runtime & If(dt > 0, dt.ToString & " " & My.Resources.Language.Job_EndJob_Days & " ", "") & Format(elapsedTime, "HH:mm:ss"))


            'Avoid FileLocked in Log File
            If LogFileRename Then
                'Log rename only by main job
                Select Case reason
                    ' Only Cancel and Error rename the log; Ok keeps its name.
                    Case EndJobReason.Cancel
                        RunContext.LogHelper.RenameLogfile(" CANCEL")
                    Case EndJobReason.Error
                        RunContext.LogHelper.RenameLogfile(" ERROR")
                End Select
            End If

            'clear not used variables in memory
            GC.Collect()
        End Sub

        ''' <summary>
        ''' The Call* relays raise this job's events with the original sender, so subscribers can
        ''' tell which job, parent or child, produced each event; they also serve as handlers for a
        ''' child's events.
        ''' </summary>
        Private Sub CallBeforeActionStart(sender As Object, e As ActionEventArgs)
            RaiseEvent BeforeActionStart(sender, e)
        End Sub

        Private Sub CallAfterActionDone(sender As Object, e As ActionEventArgs)
            RaiseEvent AfterActionDone(sender, e)
        End Sub

        Private Sub CallProgressChanged(sender As Object, e As ProgressChangedEventArgs)
            RaiseEvent ProgressChanged(sender, e)
        End Sub

        Private Sub CallCompleted(sender As Object, e As CompletedEventArgs)
            RaiseEvent Completed(sender, e)
        End Sub

        Private Sub CallJobPaused(sender As Object, e As ActionEventArgs)
            RaiseEvent JobPaused(sender, e)
        End Sub

        Private Sub CallJobResumed(sender As Object, e As ActionEventArgs)
            RaiseEvent JobResumed(sender, e)
        End Sub

#Region "BackgroundWorker"

        ''' <summary>
        ''' Runs on the worker thread. It applies the caller's cultures and SynchronizationContext,
        ''' then stores the worker on the Runner so RunJob, Stop and Pause see a running job. A
        ''' pending cancellation sets e.Cancel, which RunWorkerCompleted reports as Cancelled.
        ''' </summary>
        Private Sub BackgroundWorker_DoWork(sender As Object, e As ComponentModel.DoWorkEventArgs) Handles BackgroundWorker.DoWork
            Dim bw As ComponentModel.BackgroundWorker = DirectCast(sender, ComponentModel.BackgroundWorker)
            Dim coll As Collection = TryCast(e.Argument, Collection)
            If coll IsNot Nothing Then
                DirectCast(RunContext.Runner, Runner).SyncContext = DirectCast(coll.Item("SyncContext"), SynchronizationContext)
                Thread.CurrentThread.CurrentUICulture = DirectCast(coll.Item("UICultureInfo"), Globalization.CultureInfo)
                Thread.CurrentThread.CurrentCulture = DirectCast(coll.Item("CultureInfo"), Globalization.CultureInfo)
            End If

            DirectCast(RunContext.Runner, Runner).BackgroundWorker = bw
            RunJob()
            If bw.CancellationPending Then
                RunContext.RunExit = True
                e.Cancel = True
            End If
            e.Result = True
        End Sub

        ''' <summary>
        ''' Only real percentages are forwarded; message-only reports with -1 are dropped here.
        ''' </summary>
        Private Sub BackgroundWorker_ProgressChanged(sender As Object, e As ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker.ProgressChanged
            If e.ProgressPercentage = -1 Then
                'Raise direct to avoid MessageBox.Show in GUI
                'vom Job ausgelöst
            Else
                CallProgressChanged(Me, New ProgressChangedEventArgs(e.ProgressPercentage, e.UserState))
            End If

        End Sub

        ''' <summary>
        ''' BackgroundWorker raises this on the context that was current when RunWorkerAsync was
        ''' called. It performs the same cleanup as the synchronous path in Run, but passes the real
        ''' Cancelled flag.
        ''' </summary>
        Private Sub BackgroundWorker_RunWorkerCompleted(sender As Object, e As ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker.RunWorkerCompleted
            MsgBoxStop.ForceClose()
            CallCompleted(Me, New CompletedEventArgs(e.Cancelled, Runner.LastException))
            Runner.LastException = Nothing
            [Return].Clear()
            [Return].AddRange(Parameter.ToList)
            Parameter.Clear()
            Trigger = ""
            DirectCast(RunContext.Runner, Runner).BackgroundWorker = Nothing
            BackgroundWorker = Nothing
        End Sub

#End Region

#Region "Dispose Job"

        ''' <summary>
        ''' The ListChanged handler is detached on every call; the rest runs once. IDisposable
        ''' variable values are disposed by the top-level job, and by a JobInJob job except those
        ''' still referenced from Return; any other child disposes none. A failure while disposing
        ''' one value does not stop the others.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If ActionItems IsNot Nothing Then
                RemoveHandler ActionItems.ListChanged, AddressOf ActionItems_ListChanged
            End If
            If Not _disposedValue Then
                ActionItems = Nothing
                Dim notDispose As New List(Of Object)
                If JobInJob Then
                    notDispose = [Return].ToList
                End If
                ' Works on a snapshot so disposing values cannot disturb the loop over the live
                ' variable list.
                Dim list As List(Of Object) = DirectCast(RunContext.Variable, Variable).List.Values.ToList
                For Each value In list
                    If value IsNot Nothing Then
                        Try
                            Dim disposable As IDisposable = TryCast(value, IDisposable)
                            If disposable IsNot Nothing Then
                                Dim doDispose As Boolean = False
                                If JobInJob Then
                                    'Return muss im ParentJob verfügbar sein
                                    'vorerst nicht wegwerfen
                                    doDispose = True
                                    For Each kept In notDispose
                                        ' Compares by reference, so only the very object held in
                                        ' Return is spared, not an equal copy.
                                        If kept Is value Then
                                            doDispose = False
                                            Exit For
                                        End If
                                    Next
                                ElseIf String.IsNullOrEmpty(_parent) Then
                                    'maindispose
                                    doDispose = True
                                End If
                                If doDispose Then
                                    disposable.Dispose()
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                Next
                ' Only this job's reference to the shared context is cleared; other jobs built
                ' from the same context keep theirs.
                RunContext = Nothing
                If BackgroundWorker IsNot Nothing Then
                    BackgroundWorker.Dispose()
                End If
                BackgroundWorker = Nothing
            End If
            _disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Dieser Code kann nicht geändert werden. Fügen Sie Bereinigungscode oben in der Dispose(disposing As Boolean)-Methode ein."
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' Disposes every IDisposable variable value, whatever kind of job this is, ignoring
        ''' errors; the values stay in the list afterwards.
        ''' </summary>
        Public Sub DisposeVariables()
            For Each kvp In CType(RunContext.Variable, Variable).List
                If kvp.Value IsNot Nothing Then
                    Try
                        Dim disposable As IDisposable = TryCast(kvp.Value, IDisposable)
                        If disposable IsNot Nothing Then
                            disposable.Dispose()
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Next
        End Sub

        Private _disposedValue As Boolean
#End Region

        ''' <summary>
        ''' Plain holder of saved job settings: a watched folder with search pattern and subfolder
        ''' flag, plus a manual trigger and parameters.
        ''' </summary>
        Public Class JobSaveOptions
            Public Property FolderPath As String = ""
            Public Property FolderSearchPattern As String = ""
            Public Property FolderSubfolder As Boolean = False

            ''' <summary>
            ''' ManualTrigger = Parameter wird nie gelesen aus FolderBeobachtung, muss also nicht vobleget werden
            ''' </summary>
            Public Property ManualTrigger As String = ""

            ''' <summary>
            ''' Parameter sind Files oder Strings
            ''' </summary>
            Public Property ManualParameter As New List(Of Object)
        End Class

        ''' <summary>
        ''' Runs one action item on its own background thread so the caller can wait with an
        ''' optional timeout; RunJob creates a new one for each action.
        ''' </summary>
        Private Class TaskRun
            Private _thread As Thread
            Private _actionItem As ActionItem
            Private _context As IRunContext
            Private _options As IRunOptions

            ''' <summary>
            ''' Set by RunIntern when the action throws, or by Run when the timeout aborts the
            ''' thread.
            ''' </summary>
            Public [Error] As Exception

            ''' <summary>
            ''' Starts the action thread with the caller's cultures, logs the start, then waits. A
            ''' recorded error is rethrown to the caller.
            ''' </summary>
            Public Sub Run(timeOutInSeconds As Integer, actionItem As ActionItem, context As IRunContext, options As IRunOptions)
                [Error] = Nothing
                _thread = New Thread(AddressOf RunIntern)
                _thread.CurrentUICulture = Thread.CurrentThread.CurrentUICulture
                _thread.CurrentCulture = Thread.CurrentThread.CurrentCulture
                _thread.IsBackground = True
                Try
                    _actionItem = actionItem
                    _context = context
                    _options = options
                    _thread.Start()
                    context.Log(IRunContext.LogLevel.TimeStamp,
                                $"{_actionItem.Title} ({_actionItem.ActionTitle} / {_actionItem.Action.AssemblyName.Name}.{_actionItem.Action.ActionType.Name}): {My.Resources.Language.TaskRun_Run_Start}")

                    If timeOutInSeconds = 0 Then
                        'no timeout
                        _thread.Join()
                    Else
                        'TimeoutHandling
                        Dim remaining As Integer = timeOutInSeconds
                        ' Waits in chunks of at most 60 seconds and logs the remaining time after
                        ' each one. Example: a timeout of 150 waits 60, 60 and 30, and the
                        ' remaining time becomes 90, 30, then -30, which aborts. A timeout of 60
                        ' waits 60, then Join(0) drops it to -60 and aborts.
                        While _thread.IsAlive
                            Dim intervall As Integer = remaining
                            If intervall > 60 Then
                                intervall = 60
                            End If
                            If _thread.Join(intervall * 1000) Then
                                'Wartet auf Thread-Ende, wenn nach Intervallzeit True -> Task fertig
                                Exit While
                            End If

                            remaining -= 60
                            context.Log(IRunContext.LogLevel.TimeStamp, $"{_actionItem.Title}: {remaining}")
                            If remaining < 0 Then
                                context.Log(IRunContext.LogLevel.TimeStamp, $"ABORT: {_actionItem.Title}")
                                ' The abort raises ThreadAbortException on the action thread,
                                ' which RunIntern catches; the Error set just below replaces
                                ' whatever RunIntern recorded.
                                _thread.Abort($"{My.Resources.Language.TaskRun_Run_TimeoutIn}  '{_actionItem.Title}'")

                                ' After an abort, COM objects in variables may be stuck mid-call,
                                ' so they are probed before the job continues.
                                CheckVariableWithComObjectResponding(context)

                                [Error] = New ApplicationException($"{My.Resources.Language.TaskRun_Run_Abortion} '{_actionItem.Title}'")
                                Exit While
                            End If
                        End While
                    End If
                    ' Rethrowing hands both action failures and timeouts to the Catch in RunJob.
                    If [Error] IsNot Nothing Then
                        Throw [Error]
                    End If
                Catch taex As ThreadAbortException
                    'nichts
                End Try
                _thread = Nothing
            End Sub

            ''' <summary>
            ''' Probes every variable that holds a COM object. For one that does not answer, it
            ''' kills the process recorded under that variable's name in ProcIds, if any, and
            ''' replaces the value with a marker string so later actions do not call the hung
            ''' object. The loop works on a copy because Set changes the list.
            ''' </summary>
            Private Sub CheckVariableWithComObjectResponding(context As IRunContext)
                Dim variable As Variable = TryCast(context.Variable, Variable)
                For Each kvp In variable.List.ToList
                    Try
                        Dim obj = kvp.Value
                        If obj IsNot Nothing AndAlso Marshal.IsComObject(obj) AndAlso Not IsComObjectResponding(obj) Then
                            If variable.ProcIds.ContainsKey(kvp.Key) Then
                                Try
                                    Dim pid As Integer = variable.ProcIds(kvp.Key)
                                    Diagnostics.Process.GetProcessById(pid).Kill()
                                    context.Log(IRunContext.LogLevel.Debug, $"Kill not responding SOLIDWORKS process with PID {pid}")
                                Catch ex As Exception
                                    context.Log(IRunContext.LogLevel.Debug, $"Release not responding SOLIDWORKS COM object (kill get Error {ex.Message})")
                                End Try
                            Else
                                context.Log(IRunContext.LogLevel.Debug, $"Release not responding SOLIDWORKS COM object")
                            End If
                            variable.[Set](kvp.Key, "COM object not responding")
                        End If
                    Catch ex As Exception
                        'Was immer wir probieren, diese COM Dinger sind nicht umzubringen
                    End Try
                Next
            End Sub

            ''' <summary>
            ''' Touches the object from a thread-pool task; if that task does not finish within 1000
            ''' ms, or throws, the object counts as not responding. A task left hanging is not
            ''' waited on further.
            ''' </summary>
            Private Function IsComObjectResponding(comObj As Object) As Boolean
                Try
                    Dim task = Threading.Tasks.Task.Factory.StartNew(Sub()
                                                                         Dim comTypeName = TypeName(comObj)
                                                                         Dim comRef = comObj
                                                                     End Sub)
                    If task.Wait(1000) AndAlso task.IsCompleted Then
                        task.Dispose()
                        Return True
                    End If
                Catch
                    'nothing
                End Try
                Return False
            End Function

            ''' <summary>
            ''' Runs on the action thread and catches every exception, so a failing action never
            ''' crashes the process; Run reads Error after the thread ends.
            ''' </summary>
            Private Sub RunIntern()
                Try
                    [Error] = Nothing
                    _actionItem.Run(_context, _options)
                Catch ex As ThreadAbortException
                    [Error] = New ApplicationException(My.Resources.Language.TaskRun_Run_Abortion & " '" & _actionItem.Title & "'")
                Catch ex As Exception
                    [Error] = ex
                End Try
            End Sub
        End Class

        ''' <summary>
        ''' Not an Exception itself; it wraps the error of an action marked IgnoreError so progress
        ''' handlers can report it as a warning.
        ''' </summary>
        Friend Class QuateTorWarningException
            Public Property Exception As Exception
        End Class

    End Class

End Namespace
