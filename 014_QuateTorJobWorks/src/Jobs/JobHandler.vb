' Resolves job file paths, loads each job, adds the target document's file name parts as job
' parameters and hands the result to RunContext, whose constructor starts execution. RunJob
' handles one job and reports setup and load failures to the user and the log. RunListOfJobs
' builds a sequence from several items and drops those that did not load completely, without a
' message. Both resolve relative paths against MainSettings.ActiveSettingsPath.
Imports QuateTor.Interop
Imports QuateTor.JobWorks.AppSettings
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SOLROTIA.FrameWork.MVVM.IOService

Namespace Jobs
	Public Class JobHandler

#Region " Properties "

		Private ReadOnly Property [SwApp]() As ISldWorks
		Private ReadOnly Property [MessageService]() As IMessageService

#End Region


#Region " Constructor "

		''' <summary>
		''' The add-in is kept so its License can be passed to the splash screen.
		''' </summary>
		Public Sub New(ByVal swAddIn As SwAddin)
			_SwApp = swAddIn.SwApp
			_MessageService = swAddIn.IoService
			_addin = swAddIn
		End Sub

#End Region


#Region " Methods "

		Public Sub RunJob(ByVal job As JobItem)
			RunJob(job.Jobpath, Nothing, True)
		End Sub
		Public Sub RunJob(ByVal job As JobItem, ByVal model As IModelDoc2, ByVal async As Boolean)
			RunJob(job.Jobpath, model, async)
		End Sub


		Public Sub RunJob(ByVal jobpath As String)
			RunJob(jobpath, Nothing, True)
		End Sub
		Public Sub RunJob(ByVal jobpath As String, ByVal model As IModelDoc2, ByVal async As Boolean)
			' A null, empty or whitespace path returns without any message.
			If String.IsNullOrWhiteSpace(jobpath) Then
				Return
			End If

			'' get correct job path
			If Not System.IO.Path.IsPathRooted(jobpath) Then
				' A relative path such as "Export.job" becomes ActiveSettingsPath\Export.job; a
				' rooted path is only normalized by GetFullPath.
				jobpath = System.IO.Path.Combine(MainSettings.ActiveSettingsPath, jobpath)
			Else
				jobpath = System.IO.Path.GetFullPath(jobpath)
			End If

			'' show splash screen
			Dim frame As IFrame = CType(SwApp.Frame(), IFrame)
			If MainSettings.ShowSplashScreen Then
				SOLROTIA.FrameWork.Common.About.Show(My.Application.Info.Title, My.Application.Info.Description, My.Application.Info.Version.ToString(), My.Application.Info.Copyright, "", My.Application.Info.Trademark, "", _addin.License, System.Threading.Thread.CurrentThread.CurrentCulture, frame.GetHWnd())
			End If

			' An explicit model takes precedence over the active document; with neither, the job
			' gets no file parameters.
			Dim doc As IModelDoc2 = If(model, SwApp.ActiveDoc)
			Dim jobToRun = New Job(True, "")
			jobToRun.Load(jobpath, False)

			If Not jobToRun Is Nothing Then
				' A job whose actions did not all load is never started; the user gets a load
				' error instead.
				If Not jobToRun.HasNotLoadedActions() Then
					Try

						jobToRun.SetTrigger(SwApp)
						If Not doc Is Nothing Then
							Dim activeDocPath As String = doc.GetPathName()
							' An unsaved document has no path, so the extension for its document
							' type is used; ".sldprt" yields the parameters ".sldprt", "\", "" and
							' ".sldprt".
							If String.IsNullOrEmpty(activeDocPath) Then
								Select Case doc.GetType()
									Case (CInt(swDocumentTypes_e.swDocPART))
										activeDocPath = ".sldprt"
									Case (CInt(swDocumentTypes_e.swDocASSEMBLY))
										activeDocPath = ".sldasm"
									Case (CInt(swDocumentTypes_e.swDocDRAWING))
										activeDocPath = ".slddrw"
								End Select
							End If
							jobToRun.Parameter.AddRange(GetParameterOfFile(activeDocPath))
						End If
						'' execute job
						Dim run As New RunContext(SwApp, MessageService, jobToRun, async)
					Catch ex As Exception
						MessageService?.SendMessage(ex.Message, My.Resources.Language.JobHandler_ErrorSetupJobCaption, MessageReaction.MessageBoxOnly, MessageType.Error)
						LogHelper.Log(LogHelper.LogLevel.[Error], ex.Message, ex)
					End Try
				Else
					MessageService?.SendMessage(My.Resources.Language.JobHandler_ErrorLoadingJob, My.Resources.Language.JobHandler_ErrorLoadingJobCaption, MessageReaction.MessageBoxOnly, MessageType.Error)
					LogHelper.Log(LogHelper.LogLevel.[Error], My.Resources.Language.JobHandler_ErrorLoadingJob)
				End If
			End If
		End Sub

		Public Sub RunListOfJobs(ByVal jobItems As IEnumerable(Of JobItem), ByVal model As IModelDoc2, Optional ByVal async As Boolean = True)
			If Not jobItems Is Nothing Then
				' Without a model every job gets no file parameters; an unsaved model yields four
				' empty strings, with no document-type fallback as in RunJob.
				Dim docParams As String() = New String(-1) {}
				If Not model Is Nothing Then
					docParams = GetParameterOfFile(model.GetPathName())
				End If
				Dim jobList As New List(Of Interop.Job)()
				For Each item In jobItems
					Dim newJob = New Interop.Job(True, "")
					Dim jobpath As String = item.Jobpath
					If Not IO.Path.IsPathRooted(jobpath) Then
						jobpath = IO.Path.Combine(AppSettings.MainSettings.ActiveSettingsPath, jobpath)
					Else
						jobpath = IO.Path.GetFullPath(jobpath)
					End If
					newJob.Load(jobpath, False)
					newJob.SetTrigger(SwApp)
					newJob.Parameter.AddRange(docParams)
					If Not newJob Is Nothing Then
						' The sequence can end up shorter than jobItems because incompletely
						' loaded jobs are left out here.
						If Not newJob.HasNotLoadedActions() Then
							jobList.Add(newJob)
						End If
					End If
				Next
				' If no job qualified, no RunContext is created and nothing runs.
				If jobList.Count > 0 Then
					Dim run = New RunContext(SwApp, MessageService, jobList, async)
				End If
			End If
		End Sub

		''' <summary>
		''' Returns the full path, the directory with a trailing backslash, the name without
		''' extension and the extension, in that order. For example, "C:\A\b.sldprt" gives
		''' "C:\A\b.sldprt", "C:\A\", "b" and ".sldprt". Null or empty input gives four empty
		''' strings, so there are always four entries.
		''' </summary>
		Private Function GetParameterOfFile(ByVal [file] As String) As String()
			If String.IsNullOrEmpty([file]) Then
				Return (New String() {"", "", "", ""})
			End If
			Return (New String() {[file], IO.Path.GetDirectoryName([file]) & "\", IO.Path.GetFileNameWithoutExtension([file]), IO.Path.GetExtension([file])})
		End Function

#End Region

		Private _addin As SwAddin
	End Class
End Namespace
