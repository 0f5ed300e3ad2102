' Runs one job or a sequence of jobs and feeds their progress into the SolidWorks progress bar and
' status bar, exposing Progress, Cancel and Close for a bound view. Work starts inside the
' constructors. Each job's Completed event detaches that job's handlers and, in a sequence,
' advances the shared enumerator and _jobIndex. In async mode Completed also starts the next job;
' in sync mode the constructor loops over the jobs, and _sequenceEnded stops that loop after a
' cancel or error.
Imports SolidWorks.Interop.sldworks
Imports QuateTor.JobWorks.AppSettings
Imports SOLROTIA.FrameWork.MVVM.IOService
Imports SOLROTIA.FrameWork.MVVM.ViewModelBase
Imports System.Windows.Input

Namespace Jobs
	Public Class RunContext
		Inherits ViewModel

#Region " Properties "

		Private ReadOnly Property SwFrame() As IFrame
		Private Property ProgressBar() As IUserProgressBar
		Private ReadOnly Property MessageService() As IMessageService
		Private Property CurrentJob() As Interop.Job
		Private Property MaximumProgress() As Integer
		Private ReadOnly Property [Async]() As Boolean = False
		Public Property Progress() As Integer
			Get
				Return _progress
			End Get
			Set(ByVal value As Integer)
				_progress = value
				OnPropertyChanged("Progress")
			End Set
		End Property
		Public ReadOnly Property Cancel() As ICommand
			Get
				If _cancelCommand Is Nothing Then
					_cancelCommand = New RelayCommand(AddressOf CancelExecution)
				End If
				Return _cancelCommand
			End Get
		End Property
		Private _cancelCommand As ICommand

		''' <summary>
		''' Close is invoked after every completion, including each job of a sequence, not only the
		''' last.
		''' </summary>
		Public Property Close() As Action


		Private ReadOnly _jobs As IEnumerable(Of Interop.Job)
		Private ReadOnly _enumerator As IEnumerator(Of Interop.Job) = Nothing
		''' <summary>
		''' Counts finished jobs of a sequence; progress is offset by 100 units for each of them.
		''' </summary>
		Private _jobIndex As Integer = 0
		Private _sequenceEnded As Boolean = False
		Private _progress As Integer

#End Region

#Region " Constructor "
		Public Sub New(ByVal swApp As ISldWorks, ByVal messageService As IMessageService, ByVal job As Interop.Job, ByVal async As Boolean)
			' VB writes the ByRef result back into the ProgressBar property; it may remain
			' Nothing, and every use checks for that.
			swApp.GetUserProgressBar(ProgressBar)
			_SwFrame = CType(swApp.Frame(), IFrame)

			_MessageService = messageService

			CurrentJob = job
			' With MaximumProgress at 100 and _jobIndex staying 0, a single job's percentage maps
			' directly to Progress.
			MaximumProgress = 100
			_Async = async
			AddHandler CurrentJob.ProgressChanged, AddressOf ContextProgress_Changed
			AddHandler CurrentJob.Completed, AddressOf ContextRun_Completed
			StartProgress()
			If Not async Then
				CurrentJob.Run()
			Else
				CurrentJob.RunAsync()
			End If
		End Sub
		Public Sub New(ByVal swApp As ISldWorks, ByVal messageService As IMessageService, ByVal jobs As IEnumerable(Of Interop.Job), ByVal async As Boolean)
			swApp.GetUserProgressBar(ProgressBar)
			_SwFrame = CType(swApp.Frame(), IFrame)

			_MessageService = messageService
			_jobs = jobs
			_Async = async

			' 100 units per job, e.g. 300 for three jobs.
			MaximumProgress = 100 * _jobs.Count
			_enumerator = jobs.GetEnumerator()

			'' add handler for processing
			For Each job In _jobs
				AddHandler job.ProgressChanged, AddressOf ContextProgress_Changed
				AddHandler job.Completed, AddressOf ContextRun_Completed
			Next

			_enumerator.Reset()
			' Handlers were attached to every job up front; if the sequence yields no first job,
			' they are all removed again and nothing starts.
			If _enumerator.Current Is Nothing AndAlso Not _enumerator.MoveNext() Then
				For Each job In _jobs
					RemoveHandler job.ProgressChanged, AddressOf ContextProgress_Changed
					RemoveHandler job.Completed, AddressOf ContextRun_Completed
				Next
			Else
				CurrentJob = _enumerator.Current
				StartProgress()

				' Completed still advances the enumerator and _jobIndex in this mode, keeping
				' progress in step; _sequenceEnded is checked before each job.
				If Not async Then
					For Each job In _jobs
						If _sequenceEnded Then Exit For
						CurrentJob = job
						job.Run()
					Next
				Else
					' Only the first job starts here; the rest are chained from
					' ContextRun_Completed.
					CurrentJob.RunAsync()
				End If
			End If
		End Sub

#End Region

#Region " Methods "

		Private Sub StartProgress()
			If ProgressBar IsNot Nothing Then
				ProgressBar.Start(0, 100, "JobWorks")
			End If
		End Sub

		''' <summary>
		''' Stops only the current job; the sequence ends only when a completion reports Cancelled
		''' or an error.
		''' </summary>
		Private Sub CancelExecution(ByVal parameter As Object)
			If CurrentJob IsNot Nothing Then
				CurrentJob.[Stop](False)
			End If
		End Sub

		Private Sub ContextProgress_Changed(ByVal sender As Object, ByVal e As Interop.ProgressChangedEventArgs)
			' With three jobs, the second (index 1) at 50% gives (100 + 50) / 300 * 100 = 50; CInt
			' rounds the Double result.
			Progress = CInt((_jobIndex * 100 + e.ProgressPercentage) / MaximumProgress * 100)
			If ProgressBar IsNot Nothing Then
				ProgressBar.UpdateProgress(Progress)
			End If
			If Me.SwFrame IsNot Nothing Then
				Me.SwFrame.SetStatusBarText(String.Format(My.Resources.Language.RunContext_ProgressPercentage, Progress))
			End If
		End Sub

		Private Sub ContextRun_Completed(ByVal sender As Object, ByVal e As Interop.CompletedEventArgs)
			Dim job As Interop.Job = TryCast(sender, Interop.Job)
			If job IsNot Nothing Then
				RemoveHandler job.ProgressChanged, AddressOf ContextProgress_Changed
				RemoveHandler job.Completed, AddressOf ContextRun_Completed
			End If

			Try
				' Rethrowing the job's error sends it through the same catch path as any failure
				' here.
				If e.Error IsNot Nothing Then
					Throw e.Error
				End If
				If e.Cancelled Then
					_sequenceEnded = True
					If ProgressBar IsNot Nothing Then
						ProgressBar.[End]()
					End If
					If Me.SwFrame IsNot Nothing Then
						Me.SwFrame.SetStatusBarText(My.Resources.Language.RunContext_JobExecutionCanceled)
					End If
				Else
					' _enumerator is Nothing for a single job, so its completion goes straight to
					' the finished branch.
					If _enumerator IsNot Nothing AndAlso _enumerator.MoveNext() Then
						CurrentJob = _enumerator.Current
						_jobIndex += 1
						If Me.Async Then
							CurrentJob.RunAsync()
						End If
					Else
						If ProgressBar IsNot Nothing Then
							ProgressBar.[End]()
						End If
						If Me.SwFrame IsNot Nothing Then
							Me.SwFrame.SetStatusBarText(My.Resources.Language.RunContext_JobExecutionFinished)
						End If
					End If
				End If
			Catch ex As Exception
				_sequenceEnded = True
				' RunJobsSilent suppresses only the message box; the progress bar and status text
				' are still reset.
				If Not MainSettings.RunJobsSilent Then
					If MessageService IsNot Nothing Then
						MessageService.SendMessage(ex.Message, My.Resources.Language.RunContext_ErrorCaption, MessageReaction.MessageBoxOnly, MessageType.[Error])
					End If
				End If
				If ProgressBar IsNot Nothing Then
					ProgressBar.[End]()
				End If
				If Me.SwFrame IsNot Nothing Then
					Me.SwFrame.SetStatusBarText(My.Resources.Language.RunContext_JobExecutionFinished)
				End If
			Finally
				If Me.Close IsNot Nothing Then
					Me.Close.Invoke()
				End If
			End Try


		End Sub

#End Region

	End Class
End Namespace
