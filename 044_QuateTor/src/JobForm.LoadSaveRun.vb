' Manages the job shown in this form: it works out which edit commands are available, runs cut,
' copy, paste, delete and insert-from-file on the action tree, saves the job, and replaces it with
' a new, file-loaded, log-derived or XML-parsed job. It also forwards job-runner events and starts
' a run. These routines share ActiveJob, JobSaveEnabled, JobOrigin, _lastPathJob and
' _stopSelectionChanged. Whenever the job is replaced or items are removed, the tree and parameter
' bindings are set to Nothing first and rebound afterwards, so the controls never show a disposed
' job or react to each single removal. Every public entry point returns early while
' ActiveJob.Runner.IsBusy.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.Integration
Imports System.Windows.Interop
Imports DevComponents.AdvTree
Imports SOLROTIA.FrameWork.Common
Imports SOLROTIA.FrameWork.Common.SplashScreen
Imports LogLevel = QuateTor.Interfaces.IRunContext.LogLevel

Partial Public Class JobForm
	Inherits System.Windows.Forms.Form

#Region "QuateTor loading, saving, loading from collection or binary, creating new"

#Region "EditMenu"

	''' <summary>
	''' Works out which edit commands are enabled, applies this to the context-menu items and
	''' reports it through MenuState events. The return value is used as the Opening cancel flag.
	''' While the runner is busy, every flag stays False, so all commands are disabled and the menu
	''' is not cancelled.
	''' </summary>
	Public Function EditMenu(contextmenü As Boolean) As Boolean
		Dim cancel As Boolean = False
		Dim cut As Boolean = False
		Dim copy As Boolean = False
		Dim delete As Boolean = False
		Dim paste As Boolean = False
		Dim insertfile As Boolean = False
		Dim openJob As Boolean = False

		If Not ActiveJob.Runner.IsBusy Then
			Dim ActiveControl As Control = Me.ActiveControl
			' Focus can sit inside nested SplitContainers, so this descends to the innermost
			' active control before comparing it with the tree.
			While (TypeOf ActiveControl Is SplitContainer)
				ActiveControl = CType(ActiveControl, SplitContainer).ActiveControl
			End While

			If atJob Is ActiveControl Then
				' When the context menu opens over empty space, the selection is cleared. When it
				' opens over a node that is not selected, the menu is cancelled so it never acts
				' on a different selection.
				If contextmenü Then
					Dim activeNode As Node = atJob.MouseOverNode
					If activeNode Is Nothing Then
						atJob.SelectedNodes.Clear()
					Else
						If Not atJob.SelectedNodes.Contains(activeNode) Then
							cancel = True
						End If
					End If
				End If

				Dim ai As ActionItem = Nothing
				If atJob.SelectedNodes.Count > 0 Then
					delete = True
					cut = True
					For Each Node As Node In atJob.SelectedNodes
						ai = CType(Node.DataKey, ActionItem)
						' Delete and cut stay enabled only if every selected node is not read-only
						' for the user and its first cell is enabled; one locked node disables
						' both.
						delete = delete And Not ai.ReadOnlyForUser
						cut = cut And Not ai.ReadOnlyForUser
						delete = delete And Node.Cells.Item(0).Enabled
						cut = cut And Node.Cells.Item(0).Enabled
					Next
					' After the loop, ai is the tree's primary SelectedNode item. It drives the
					' open-job check and the sub-action checks below.
					ai = CType(atJob.SelectedNode.DataKey, ActionItem)
				End If

				Dim openbox As JobInJob
				If contextmenü Then
					If atJob.SelectedNodes.Count = 1 Then
						' Open Job is shown only for exactly one selected JobInJob action whose
						' resolved file path is not empty.
						openbox = TryCast(ai.ActionInstance, JobInJob)
						If openbox IsNot Nothing Then
							If Not String.IsNullOrEmpty(openbox.GetFilePathResolved()) Then
								openJob = True
							End If
						End If
					End If
				End If

				copy = (atJob.SelectedNodes.Count > 0)
				paste = False
				' Reading the clipboard can throw; any exception simply leaves paste disabled.
				Try
					paste = Clipboard.ContainsData("QuateTor")
				Catch
				End Try

				insertfile = True
				If atJob.SelectedNodes.Count > 1 Then
					paste = False
					insertfile = True
				Else
					' With no selection, ai is Nothing, so paste depends only on the clipboard and
					' insert-from-file stays enabled. With one node, both also need that action to
					' allow sub-actions.
					If ai IsNot Nothing Then
						paste = paste And ai.AllowSubAction
						insertfile = insertfile And ai.AllowSubAction
					End If
				End If

			Else
				' Focus is not on the action tree, so the context menu is suppressed and every
				' command stays disabled.
				cancel = True
			End If
		End If

		cmsCut.Enabled = cut
		cmsCopy.Enabled = copy
		cmsPaste.Enabled = paste
		cmsDelete.Enabled = delete
		cmsPasteFromFile.Enabled = insertfile
		cmsOpenJob.Visible = openJob

		' Host menus mirror these states through MenuState, so toolbar and context menu stay in
		' step.
		RaiseEvent MenuState(Me, New MenuStateEventArgs(MenuStateEventArgs.MenuEnum.Copy, copy))
		RaiseEvent MenuState(Me, New MenuStateEventArgs(MenuStateEventArgs.MenuEnum.Cut, cut))
		RaiseEvent MenuState(Me, New MenuStateEventArgs(MenuStateEventArgs.MenuEnum.Delete, delete))
		RaiseEvent MenuState(Me, New MenuStateEventArgs(MenuStateEventArgs.MenuEnum.Paste, paste))
		RaiseEvent MenuState(Me, New MenuStateEventArgs(MenuStateEventArgs.MenuEnum.PasteFromFile, insertfile))

		Return (cancel)
	End Function

	Private Sub AtJob_GotFocus(sender As Object, e As EventArgs) Handles atJob.GotFocus
		EditMenu(False)
	End Sub

	Private Sub AtJob_Leave(sender As Object, e As EventArgs) Handles atJob.Leave
		EditMenu(False)
	End Sub

	Private Sub CmsJob_Opening(sender As Object, e As CancelEventArgs) Handles cmsJob.Opening
		e.Cancel = EditMenu(True)
	End Sub

	Private Sub Edit_Click(sender As Object, e As EventArgs) Handles cmsDelete.Click, cmsCut.Click, cmsCopy.Click, cmsPaste.Click,
		cmsPasteFromFile.Click

		' One handler serves all five menu items; the sender's identity picks the operation.
		Dim delete As Boolean = (sender Is cmsDelete)
		Dim cut As Boolean = (sender Is cmsCut)
		Dim copy As Boolean = (sender Is cmsCopy)
		Dim paste As Boolean = (sender Is cmsPaste)
		Dim insert As Boolean = (sender Is cmsPasteFromFile)

		If delete Then
			' Nothing is deleted while a tree cell is being edited.
			If Not atJob.IsCellEditing Then
				Dim nodelist As New List(Of ActionItem)

				For Each Node As Node In atJob.SelectedNodes
					nodelist.Add(CType(Node.DataKey, ActionItem))
				Next

				Dim first As Boolean = True
				' With several nodes, the confirmation is asked once here and every
				' JobActionDelete call gets first = False. Only a single-node delete passes True.
				If nodelist.Count > 1 Then
					first = False
					If MsgBox(My.Resources.Language.JobForm_Edit_SubactionDelete, CType(MsgBoxStyle.Question + MsgBoxStyle.YesNo, MsgBoxStyle), My.Resources.Language.Global_Title) = MsgBoxResult.No Then
						Return
					End If
				End If

				Try
					' The tree is unbound and selection handling suppressed during removal.
					' Finally rebinds once and raises a single selection change, even if a
					' deletion throws.
					_stopSelectionChanged = True
					atJob.DataSource = Nothing

					For Each a As ActionItem In nodelist
						' A False result from JobActionDelete stops the remaining deletions.
						If Not JobActionDelete(a, first) Then
							Exit For
						End If
						first = False
					Next
				Catch ex As Exception
				Finally
					If _stopSelectionChanged Then
						atJob.DataSource = ActiveJob.ActionItems
						_stopSelectionChanged = False
						AtJob_SelectionChanged(atJob, New EventArgs)
					End If
				End Try
			End If

		ElseIf cut OrElse copy Then
			' NodesToList adds selected nodes' descendants, removes duplicates and orders items by
			' their position in the job.
			Dim JobActionList As List(Of ActionItem) = NodesToList(atJob.SelectedNodes, False)
			Try
				' The XML goes under the same "QuateTor" clipboard format that EditMenu checks to
				' enable paste.
				Clipboard.SetData("QuateTor", JobFile.ActionitemsToXml(JobActionList))
				If cut Then
					_stopSelectionChanged = True
					atJob.DataSource = Nothing
					For Each a As ActionItem In JobActionList
						' Items no longer in ActiveJob.ActionItems are skipped.
						If ActiveJob.ActionItems.Contains(a) Then
							JobActionDelete(a, False)
						End If
					Next
				End If
			Catch ex As Exception
			Finally
				If _stopSelectionChanged Then
					atJob.DataSource = ActiveJob.ActionItems
					_stopSelectionChanged = False
					AtJob_SelectionChanged(atJob, New EventArgs)
				End If
			End Try

		ElseIf paste Then
			Try
				' Only string data in the "QuateTor" format is parsed; a parsing error is
				' swallowed and nothing is added.
				If TypeOf Clipboard.GetData("QuateTor") Is String Then
					Dim jobActionList As List(Of ActionItem) = JobFile.XmlToActionitems(CStr(Clipboard.GetData("QuateTor")))
					JobListAdd(jobActionList)
				End If
			Catch ex As Exception
			End Try

		ElseIf insert Then
			' jobXml stays empty when the dialog is cancelled, so nothing is added. The file's
			' contents are read as a list of action items and appended, not loaded as a job.
			Dim jobXml As String = ""
			Dim openFile As New OpenFileDialog
			openFile.DefaultExt = "dpsjob"
			openFile.Filter = My.Resources.Language.Global_Filter_Jobfile
			openFile.InitialDirectory = _lastPathJob
			openFile.CheckFileExists = True

			If openFile.ShowDialog() = DialogResult.OK Then
				_lastPathJob = Path.GetDirectoryName(openFile.FileName)
				jobXml = File.ReadAllText(openFile.FileName)
			End If
			openFile = Nothing

			If jobXml.Length > 0 Then
				Dim jobActionList As List(Of ActionItem) = JobFile.XmlToActionitems(jobXml)
				JobListAdd(jobActionList)
			End If
		End If
		EditMenu(False)
	End Sub

	''' <summary>
	''' Collects the ActionItems behind nodes and all their child nodes recursively, skipping
	''' duplicates. Recursive calls pass subnodes = True so that only the outermost call sorts.
	''' </summary>
	Private Function NodesToList(nodes As NodeCollection, Optional subnodes As Boolean = False) As List(Of ActionItem)
		Dim jobActionList As New List(Of ActionItem)

		For Each treeNode As Node In nodes
			If Not jobActionList.Contains(CType(treeNode.DataKey, ActionItem)) Then
				jobActionList.Add(CType(treeNode.DataKey, ActionItem))
			End If
			If treeNode.Nodes.Count > 0 Then
				For Each subItem As ActionItem In NodesToList(treeNode.Nodes, True)
					If Not jobActionList.Contains(subItem) Then
						jobActionList.Add(subItem)
					End If
				Next
			End If
		Next

		If Not subnodes Then
			' Sorting by index in ActiveJob.ActionItems returns the items in job order, whatever
			' order they were selected in.
			jobActionList.Sort(Function(x, y) ActiveJob.ActionItems.IndexOf(x).CompareTo(ActiveJob.ActionItems.IndexOf(y)))
		End If

		Return jobActionList
	End Function

#End Region

#Region "JobSave..."

	''' <summary>
	''' Saves the active job and returns Save.Cancel when the user backs out at any prompt. JobNew,
	''' JobLoad and JobLoadXml call it with withSaveQuery before discarding unsaved changes.
	''' </summary>
	Public Function JobSave(saveAs As Boolean, Optional withSaveQuery As Boolean = False) As Save
		If ActiveJob.Runner.IsBusy Then
			Return Save.Cancel
		End If
		Dim JobFilename As String

		If withSaveQuery Then
			Dim res As MsgBoxResult = MsgBox(My.Resources.Language.JobForm_JobSave_Save, CType(MsgBoxStyle.Question + MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore, MsgBoxStyle), My.Resources.Language.Global_Title)
			If res = MsgBoxResult.Cancel Then
				Return Save.Cancel
			End If
			If res = MsgBoxResult.No Then     'No Cancel WorkAround
				Return Save.Ok
			End If
		End If

		' Only the first DummyAction triggers the warning. Answering No cancels the save; Yes
		' saves without asking again.
		For Each ai As ActionItem In ActiveJob.ActionItems
			If TypeOf ai.ActionInstance Is DummyAction Then
				If MsgBox(My.Resources.Language.JobForm_JobSave_NotLoadableAction, CType(MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question + MsgBoxStyle.YesNo, MsgBoxStyle), My.Resources.Language.Global_Title) = MsgBoxResult.No Then
					Return Save.Cancel
				End If
				Exit For
			End If
		Next

		Dim saveFile As New SaveFileDialog

		' A file dialog appears for Save As or when the job has no file yet. Otherwise it saves
		' silently to the existing path.
		If saveAs Or ActiveJob.JobFile = String.Empty Then
			With saveFile
				.DefaultExt = "dpsjob"
				.Filter = My.Resources.Language.Global_Filter_Jobfile
				If ActiveJob.JobFile <> String.Empty Then
					.FileName = System.IO.Path.GetFileName(ActiveJob.JobFile)
					.InitialDirectory = System.IO.Path.GetDirectoryName(ActiveJob.JobFile)
				Else
					.InitialDirectory = _lastPathJob
				End If
				If .ShowDialog <> DialogResult.OK Then
					Return Save.Cancel
				End If
				JobFilename = .FileName
				_lastPathJob = System.IO.Path.GetDirectoryName(.FileName)
			End With
			' ActiveJob.JobFile changes only after the dialog was confirmed, so cancelling keeps
			' the old path.
			ActiveJob.JobFile = JobFilename
		Else
			JobFilename = ActiveJob.JobFile
		End If

		JobFile.Save(ActiveJob, JobFilename)
		Text = System.IO.Path.GetFileName(JobFilename)
		' Clearing JobSaveEnabled marks the job as unmodified, so later new or load calls skip the
		' save prompt.
		JobSaveEnabled = False
		RaiseEvent Message(Me, New MessageEventArgs(My.Resources.Language.JobForm_JobSave_Saved))
		RaiseEvent JobSaved(Me, New JobFileEventArgs(ActiveJob.JobFile))

		Return Save.Ok
	End Function

#End Region

#Region "Job New/Load/from Xml"

	''' <summary>
	''' Replaces the active job with an empty one and records loadOrigin. Returns False if busy or
	''' if the user cancels saving.
	''' </summary>
	Public Function JobNew(loadOrigin As JobOriginEnum) As Boolean
		If ActiveJob.Runner.IsBusy Then
			Return False
		End If

		' Unsaved changes are offered for saving only when the current job came from a file; jobs
		' from other origins are discarded without a prompt.
		If JobSaveEnabled AndAlso (JobOrigin = JobOriginEnum.File) Then
			If JobSave(False, True) = Save.Cancel Then
				Return False
			End If
		End If

		' Unbinding before Dispose keeps the tree and parameter controls from touching the
		' disposed job.
		ParameterTree1.DataSource = Nothing
		atJob.DataSource = Nothing

		ActiveJob.Dispose()
		ActiveJob = Nothing
		ActiveJob = New Job
		JobOrigin = loadOrigin
		Text = My.Resources.Language.JobForm_Title
		atJob.DataSource = ActiveJob.ActionItems
		' An active search is rebuilt for the new job with the same text and case setting.
		If _jobSearch IsNot Nothing Then
			_jobSearch = New Search(ActiveJob, _jobSearch.Searchtext, _jobSearch.Casesensitive)
		End If
		ParameterTree1.Refresh()
		RaiseEvent Message(Me, New MessageEventArgs(My.Resources.Language.JobForm_JobNew_New))

		JobSaveEnabled = False
		Return True
	End Function

	''' <summary>
	''' Public entry point; always raises JobLoaded on success. JobLoadLog uses the private overload
	''' to suppress that event.
	''' </summary>
	Public Function JobLoad(Optional file As String = "") As Boolean
		Return (JobLoad(file, True))
	End Function

	Private Function JobLoad(file As String, loadevent As Boolean) As Boolean
		Dim jobPath As String = ""

		If ActiveJob.Runner.IsBusy Then
			Return False
		End If

		If JobSaveEnabled Then
			If JobSave(False, True) = Save.Cancel Then
				Return False
			End If
		End If

		' A given path must exist, otherwise the call fails without showing a dialog. Only an
		' empty path opens the file dialog.
		If file.Length > 0 Then
			If System.IO.File.Exists(file) Then
				jobPath = file
				_lastPathJob = Path.GetDirectoryName(jobPath)
			Else
				Return False
			End If
		End If

		If jobPath.Length = 0 Then
			Dim Load As New OpenFileDialog
			Load.DefaultExt = "dpsjob"
			Load.Filter = My.Resources.Language.Global_Filter_Jobfile
			Load.CheckFileExists = True

			If ActiveJob.JobFile <> String.Empty Then
				Load.FileName = System.IO.Path.GetFileName(ActiveJob.JobFile)
				Load.InitialDirectory = System.IO.Path.GetDirectoryName(ActiveJob.JobFile)
			Else
				Load.InitialDirectory = _lastPathJob
			End If

			If Load.ShowDialog <> DialogResult.OK Then
				Return False
			End If
			jobPath = Load.FileName
			_lastPathJob = System.IO.Path.GetDirectoryName(jobPath)
		End If

		' If JobFile.Load returns Nothing, the current job and all bindings stay untouched and the
		' method returns False.
		Dim newJob As Job = JobFile.Load(jobPath, True, True)
		If Not newJob Is Nothing Then
			ParameterTree1.DataSource = Nothing
			NlogViewer.Clear()
			atJob.DataSource = Nothing
			ActiveJob.Dispose()
			ActiveJob = Nothing
			ActiveJob = newJob
			Text = System.IO.Path.GetFileName(jobPath)
			atJob.DataSource = ActiveJob.ActionItems
			atJob.Columns.Item("colJobAction").AutoSize()
			JobSaveEnabled = False
			If _jobSearch IsNot Nothing Then
				_jobSearch = New Search(ActiveJob, _jobSearch.Searchtext, _jobSearch.Casesensitive)
			End If
			RaiseEvent Message(Me, New MessageEventArgs(My.Resources.Language.JobForm_JobLoad_Loaded))
			If loadevent Then
				RaiseEvent JobLoaded(Me, New JobFileEventArgs(ActiveJob.JobFile))
			End If
		End If
		Return newJob IsNot Nothing
	End Function

	''' <summary>
	''' Opens a log file, shows it in a LogView window and, where possible, loads the job it belongs
	''' to. It then applies the logged trigger and parameters as manual run options.
	''' </summary>
	Public Function JobLoadLog(file As String) As Boolean
		Dim jobPath As String = ""

		If ActiveJob.Runner.IsBusy Then
			Return False
		End If

		If file.Length > 0 Then
			If System.IO.File.Exists(file) Then
				jobPath = file
				_lastPathJob = Path.GetDirectoryName(jobPath)
			Else
				Return False
			End If
		End If

		ParameterTree1.DataSource = Nothing

		Dim canExecute As Boolean = False
		Dim log As String = String.Empty
		Dim jobPara As JobParameter = JobFile.LoadLog(jobPath, log)
		Dim lastJobFile As String = ""
		If jobPara Is Nothing Then
			MsgBox(My.Resources.Language.JobForm_JobLoadLog_NoJobInformation, MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
			Return False
		Else
			lastJobFile = jobPara.JobFile
			' The logged job is loaded without asking only when there is no job or the current one
			' is new and unmodified. If the log names a different file, the user is asked; if it
			' names the same file, canExecute stays False and the current job is kept.
			If ActiveJob Is Nothing OrElse (String.IsNullOrEmpty(ActiveJob.JobFile) AndAlso Not JobSaveEnabled) Then
				canExecute = True
			ElseIf Not ActiveJob.JobFile.Equals(jobPara.JobFile, StringComparison.OrdinalIgnoreCase) Then
				Dim res As MsgBoxResult = MsgBox(String.Format(My.Resources.Language.JobForm_JobLoadLog_DifferentJob, lastJobFile), CType(MsgBoxStyle.Question + MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore, MsgBoxStyle), My.Resources.Language.Global_Title)
				If res = MsgBoxResult.Cancel Then
					Return False
				ElseIf res = MsgBoxResult.Yes Then    'Yes Cancel WorkAround
					canExecute = True
				End If
			End If
		End If

		NlogViewer.Clear()


		' If the logged job file is missing, the user may browse for it. Declining shows only the
		' log and returns False.
		If canExecute AndAlso Not String.IsNullOrEmpty(lastJobFile) Then
			If Not System.IO.File.Exists(lastJobFile) Then
				If MsgBox(String.Format(My.Resources.Language.JobForm_JobLoadLog_JobNotFound, lastJobFile), CType(MsgBoxStyle.Question + MsgBoxStyle.YesNo, MsgBoxStyle), My.Resources.Language.Global_Title) = MsgBoxResult.Yes Then
					Dim Load As New OpenFileDialog
					Load.DefaultExt = "dpsjob"
					Load.Filter = My.Resources.Language.Global_Filter_Jobfile
					Load.CheckFileExists = True

					Load.FileName = System.IO.Path.GetFileName(lastJobFile)
					If Directory.Exists(Path.GetDirectoryName(lastJobFile)) Then
						Load.InitialDirectory = System.IO.Path.GetDirectoryName(lastJobFile)
					Else
						Load.InitialDirectory = _lastPathJob
					End If

					If Load.ShowDialog <> DialogResult.OK Then
						Return False
					End If
					lastJobFile = Load.FileName
					_lastPathJob = System.IO.Path.GetDirectoryName(lastJobFile)
				Else
					ShowLog(log, jobPara)
					Return False
				End If
			End If

			' If loading fails, jobPara is cleared so the current job's manual options are left
			' alone; the log is still shown.
			If Not JobLoad(lastJobFile, False) Then
				jobPara = Nothing
			End If
		End If

		' Copying the logged trigger and parameters into SaveOptions lets the next manual run
		' repeat the logged run.
		If jobPara IsNot Nothing Then
			ActiveJob.SaveOptions.ManualTrigger = jobPara.Trigger
			ActiveJob.SaveOptions.ManualParameter.Clear()
			ActiveJob.SaveOptions.ManualParameter.AddRange(jobPara.Parameter)
		End If

		If canExecute Then
			RaiseEvent JobLoaded(Me, New JobFileEventArgs(file))
		End If

		ShowLog(log, jobPara)

		' Returns True whenever the log was read, even if its job could not be loaded.
		Return (True)
	End Function

	''' <summary>
	''' Keeps at most one log window: any open one is closed before a new one is created.
	''' </summary>
	Private Sub ShowLog(log As String, jobPara As JobParameter)
		If LogView IsNot Nothing Then
			LogView.Close()
			LogView = Nothing
		End If

		LogView = New LogView
		AddHandler CType(LogView, LogView).GotoRow, AddressOf LogView_GotoRow
		' Setting the WinForms handle as owner keeps the WPF window above this form.
		' EnableModelessKeyboardInterop lets the modeless WPF window receive keyboard input.
		Dim interop As New WindowInteropHelper(LogView)
		interop.Owner = Me.Handle
		LogView.ReadLog(log, jobPara)
		ElementHost.EnableModelessKeyboardInterop(LogView)
		LogView.Show()
	End Sub

	''' <summary>
	''' Replaces the active job with one parsed from XML and sets JobOrigin to Xml. An empty string
	''' or failed parse returns False and keeps the current job. Unlike JobLoad, this raises no
	''' JobLoaded event.
	''' </summary>
	Public Function JobLoadXml(xml As String) As Boolean

		' ActiveJob may be Nothing here, so it is checked before IsBusy.
		If ActiveJob IsNot Nothing AndAlso ActiveJob.Runner.IsBusy Then
			Return False
		End If

		If JobSaveEnabled AndAlso (JobOrigin = JobOriginEnum.File) Then
			If JobSave(False, True) = Save.Cancel Then
				Return False
			End If
		End If

		If xml.Length = 0 Then
			Return False
		End If

		Dim newJob As Job = JobFile.LoadXml(xml, True, True)
		' If parsing fails, the current job stays in place.
		If newJob Is Nothing Then
			Return False
		End If

		ParameterTree1.DataSource = Nothing
		atJob.DataSource = Nothing

		If ActiveJob IsNot Nothing Then
			ActiveJob.Dispose()
			ActiveJob = Nothing
		End If
		JobOrigin = JobOriginEnum.Xml

		If Not newJob Is Nothing Then
			ActiveJob = newJob
			Text = "Job"
			atJob.DataSource = ActiveJob.ActionItems
			atJob.Columns.Item("colJobAction").AutoSize()
			JobSaveEnabled = False
			RaiseEvent Message(Me, New MessageEventArgs(My.Resources.Language.JobForm_JobLoad_Loaded))
		End If

		NlogViewer.Clear()

		Return True
	End Function

#End Region

#Region "JobRunner"

	''' <summary>
	''' Runner events are re-raised with this form as sender, so listeners subscribe only to the
	''' form.
	''' </summary>
	Private Sub JobRunner_MenuState(sender As Object, e As MenuStateEventArgs) Handles JobRunner.MenuState
		RaiseEvent MenuState(Me, e)
	End Sub

	Private Sub JobRunner_Message(sender As Object, e As MessageEventArgs) Handles JobRunner.Message
		RaiseEvent Message(Me, e)
	End Sub

	''' <summary>
	''' The runner pulls its options from the active job's SaveOptions.
	''' </summary>
	Private Sub JobRunner_OptJob(sender As Object, e As JobRunner.OptJobEventArgs) Handles JobRunner.OptJob
		e.Options = ActiveJob.SaveOptions
	End Sub

	''' <summary>
	''' Called for each run the runner starts. Trigger and parameters are replaced rather than
	''' merged.
	''' </summary>
	Private Sub JobRunner_RunJob(sender As Object, e As JobRunner.RunJobEventArgs) Handles JobRunner.RunJob
		ActiveJob.Trigger = e.Trigger
		ActiveJob.Parameter.Clear()

		For Each p In e.Parameter
			ActiveJob.Parameter.Add(p)
		Next
		' A blank log line separates this run from output already in the viewer.
		If NlogViewer.Count > 0 Then
			ActiveJob.RunContext.Log(LogLevel.Info, "")
		End If
		If e.Count > 0 Then
			' Progress example: Count = 3 and Index = 0 gives 100 / 3 * 1 = 33.3, shown as "1 / 3
			' 33%"; Index = 2 gives 100%.
			ActiveJob.RunContext.Log(LogLevel.Info, String.Format("Datei {0} / {1}  {2}%", (e.Index + 1).ToString, e.Count.ToString, CInt(100 / e.Count * (e.Index + 1)).ToString))
		End If
		JobRun()
	End Sub

	''' <summary>
	''' Dropping the reference lets a new runner be assigned for the next series.
	''' </summary>
	Private Sub JobRunner_RunEnd(sender As Object, e As EventArgs) Handles JobRunner.RunEnd
		JobRunner = Nothing
	End Sub

#End Region

#End Region

#Region "QuateTor starting to run"

	''' <summary>
	''' Starts the active job. Without a valid license key, the registration dialog is shown first
	''' and LicenseChanged is raised.
	''' </summary>
	Private Sub JobRun()
		If License.CheckLicenseKey = False Then
			Register(My.Application.Info.Title, My.Application.Info.Description, My.Application.Info.Version.ToString, My.Application.Info.Copyright, License, Threading.Thread.CurrentThread.CurrentCulture, Me)
			RaiseEvent LicenseChanged(Me, New EventArgs)
		End If

		' JobStart handlers may set TopMost on the args to keep the form on top during the run.
		Dim jobStartEventArgs As New JobStartEventArgs(False)
		RaiseEvent JobStart(Me, jobStartEventArgs)
		TopMost = jobStartEventArgs.TopMost

		PropertyGrid1.Enabled = False

		' Initial run state: stop and pause enabled, progress visible at 0, single step disabled.
		' This is published through RaiseRunStateEvent.
		_runStateStopEnabled = True
		_runStateProgressVisible = True
		_runStateProgress = 0
		_runStatePauseEnabled = True
		_runStateSingleStepEnabled = False
		RaiseRunStateEvent()
		RaiseEvent Message(Me, New MessageEventArgs(My.Resources.Language.JobForm_JobRun_Started))

		EditMenu(False)

		Dim Tracking = JobRunTracking

		' Results from the previous run are cleared and the tree and parameter views refreshed, so
		' old success marks do not show.
		For Each Job As ActionItem In ActiveJob.ActionItems
			Job.Message = String.Empty
			Job.Succeed = False
		Next

		atJob.RefreshItems()
		ParameterTree1.Refresh()

		ActiveJob.GlobalTimeout = JobRunGlobalTimeout
		' Each run gets a fresh log file id before Run is called.
		ActiveJob.LogFileId = ActiveJob.GetNewLogFileId("")
		ActiveJob.Run()
	End Sub

	''' <summary>
	''' Stopping, pausing and single-stepping are passed straight to the active job.
	''' </summary>
	Public Sub JobStop(withQuery As Boolean)
		ActiveJob.Stop(withQuery)
	End Sub

	Public Sub JobPause()
		ActiveJob.Pause()
	End Sub

	Public Sub JobSingleStep()
		ActiveJob.SingleStep()
	End Sub

#End Region

End Class
