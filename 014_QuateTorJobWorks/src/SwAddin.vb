' Connects the add-in to SOLIDWORKS, sets up and tears down everything it uses, and exposes the
' public methods that its command and task-pane callbacks reach. ConnectToSW runs in a fixed
' order: it sets the culture, rejects old versions, checks the license, starts library loading,
' loads the jobs and per-document event jobs, attaches document event handlers, and builds the
' command UI and task pane. DisconnectFromSW saves the visibility of the command tabs, then
' releases these objects in roughly the reverse order. The shared _jobs list feeds the UI manager,
' the task pane, the settings dialog and the RunJob/EnableJob callbacks, and a JobsChanged event
' rebuilds the UI.
Imports SOLROTIA.FrameWork.Common.SystemExtension.FormExtensions
Imports System.Runtime.InteropServices
Imports QuateTor.JobWorks.Events
Imports QuateTor.JobWorks.IOService
Imports QuateTor.JobWorks.Jobs
Imports QuateTor.JobWorks.UI
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished


<ComVisible(True), Guid("3E2C69E8-EE64-4C64-B799-05EB2ECB9DD1")>
Public Class SwAddin
	Implements ISwAddin


#Region "Member"
	Private _iSwApp As ISldWorks
	Private _swWin As IFrame
	Private _addinId As Integer
	Private _ioService As IOService.IoService
	Private _uiManager As SolidWorksUiManager
	Private _iconFactory As Icons.IconFactory
	Private _myTaskPaneView As ITaskpaneView

	Private _jobHandler As JobHandler

	''' <summary>
	''' Declared WithEvents so that JobsChanged below is wired to this list and can rebuild the
	''' command UI.
	''' </summary>
	Private WithEvents _jobs As Jobs.Jobs

	Private _License As SOLROTIA.FrameWork.Common.License


	''' <summary>
	''' Every handler added here has DetachEvents called on it during disconnect.
	''' </summary>
	Private _ActiveEventHandler As New ObjectModel.ObservableCollection(Of IEventHandler)
	Private _AssemblyEventJobs As Events.AssemblyDocumenEventJobs
	Private _DrawingEventJobs As Events.DrawingDocumenEventJobs
	Private _PartEventJobs As Events.PartDocumenEventJobs
	Private _EventSubscriber As EventSubscriber


	Private _MyTaskPaneHost As TaskPaneViewHost
#End Region


#Region "Properties"
	Public Property License As SOLROTIA.FrameWork.Common.License
		Get
			Return _License
		End Get
		Set(value As SOLROTIA.FrameWork.Common.License)
			_License = value
		End Set
	End Property

	Public ReadOnly Property SwApp As ISldWorks
		Get
			Return _iSwApp
		End Get
	End Property

	Public ReadOnly Property IoService As IOService.IoService
		Get
			Return _ioService
		End Get
	End Property

	Public ReadOnly Property JobHandler As JobHandler
		Get
			Return _jobHandler
		End Get
	End Property

	Public ReadOnly Property ActiveEventHandler As ObjectModel.ObservableCollection(Of IEventHandler)
		Get
			Return _ActiveEventHandler
		End Get
	End Property

	Friend Property AssemblyEventJobs As AssemblyDocumenEventJobs
		Get
			Return _AssemblyEventJobs
		End Get
		Set(value As AssemblyDocumenEventJobs)
			_AssemblyEventJobs = value
		End Set
	End Property

	Friend Property DrawingEventJobs As DrawingDocumenEventJobs
		Get
			Return _DrawingEventJobs
		End Get
		Set(value As DrawingDocumenEventJobs)
			_DrawingEventJobs = value
		End Set
	End Property

	Friend Property PartEventJobs As PartDocumenEventJobs
		Get
			Return _PartEventJobs
		End Get
		Set(value As PartDocumenEventJobs)
			_PartEventJobs = value
		End Set
	End Property

	Private Property EventSubscriber As EventSubscriber
		Get
			Return _EventSubscriber
		End Get
		Set(value As EventSubscriber)
			_EventSubscriber = value
		End Set
	End Property


	Private Property MyTaskPaneHost() As TaskPaneViewHost
		Get
			Return _MyTaskPaneHost
		End Get
		Set(value As TaskPaneViewHost)
			_MyTaskPaneHost = value
		End Set
	End Property

#End Region

#Region "Interface"

	Public Function ConnectToSW(thisSw As Object, cookie As Integer) As Boolean Implements ISwAddin.ConnectToSW
		_iSwApp = DirectCast(thisSw, ISldWorks)
		_addinId = cookie
		_swWin = _iSwApp.Frame
		LogHelper.Init()
		LogHelper.Log(LogHelper.LogLevel.Info, "ConnectToSW")
		_ioService = New IOService.IoService(SwApp)
		' The setting value "SOLIDWORKS" makes the add-in follow the SOLIDWORKS UI language. Any
		' other value is used as a culture name for both the culture and the UI culture.
		If AppSettings.MainSettings.Language Like "SOLIDWORKS" Then
			SetLanguage(SwApp.GetCurrentLanguage())
		Else
			Dim ci As Globalization.CultureInfo = Globalization.CultureInfo.GetCultureInfo(AppSettings.MainSettings.Language)
			With Threading.Thread.CurrentThread
				.CurrentCulture = ci
				.CurrentUICulture = ci
			End With
		End If

		Dim verSw As Version = Nothing
		' If RevisionNumber does not parse as a version, the major number minus one with
		' ".999.999" is used instead. For example, "31.0.0 x" fails, its first token "31" becomes
		' "30.999.999", and that passes the minimum check below.
		If Not System.Version.TryParse(SwApp.RevisionNumber, verSw) Then
			Dim vString As String = SwApp.RevisionNumber
			vString = (CType(vString.Split("."c).First, Integer) - 1).ToString() + ".999.999"
			If Not System.Version.TryParse(vString, verSw) Then
				verSw = New Version(vString.Replace("-", ""))
			End If
		End If

		' Returning False refuses the connection before any license, job or UI setup has happened.
		If verSw < New Version("24.0.0") Then
			IoService?.SendMessage(String.Format(My.Resources.Language.NotSupportedSwxVersion, "SOLIDWORKS 2016 Service Pack 0"), My.Resources.Language.NotSupportedSwxVersionCaption, SOLROTIA.FrameWork.MVVM.IOService.MessageReaction.Accept, SOLROTIA.FrameWork.MVVM.IOService.MessageType.Warning)
			Return False
		End If

		CheckLicense()
		InitQuateTor()
		_jobs = New Jobs.Jobs(IoService)
		_jobs.Load()

		_jobHandler = New JobHandler(Me)

		' Registers this object as the callback target, so command strings can reach public
		' methods such as RunJob and EnableJob by name.
		SwApp.SetAddinCallbackInfo2(0, Me, _addinId)

		AssemblyEventJobs = New AssemblyDocumenEventJobs(IoService)
		DrawingEventJobs = New DrawingDocumenEventJobs(IoService)
		PartEventJobs = New PartDocumenEventJobs(IoService)


		' The three event-job lists are loaded before the subscriber is created, because handlers
		' for documents that are already open are attached right after.
		AssemblyEventJobs.Load()
		DrawingEventJobs.Load()
		PartEventJobs.Load()

		ActiveEventHandler.Add(New SolidWorksEventHandler(SwApp))
		EventSubscriber = New EventSubscriber(Me, JobHandler)
		If Not _swWin.ModelWindows Is Nothing Then
			' Windows are grouped by their document, so a model shown in several windows gets one
			' event handler rather than one per window.
			For Each winGroup In TryCast(_swWin.ModelWindows, Object())?.GroupBy(Function(win) DirectCast(win, IModelWindow).ModelDoc)
				EventSubscriber.AddNewEventHandler(winGroup.Key)
			Next
		End If
		_uiManager = New SolidWorksUiManager(SwApp, _addinId)
		_uiManager.Initialize(_ioService, _jobs)
		_uiManager.Activate()
		AddTaskPane()
		' Restores the tab visibility saved by DisconnectFromSW, keyed by document type. Tabs that
		' do not exist are skipped.
		For Each part In AppSettings.MainSettings.TabVisibilties
			Dim tab As ICommandTab = DirectCast(SwApp.GetCommandManager(_addinId), ICommandManager).GetCommandTab(part.Key, "JobWorks")
			If tab IsNot Nothing Then
				tab.Visible = part.Value
			End If
		Next
		Return True
	End Function


	Public Function DisconnectFromSW() As Boolean Implements ISwAddin.DisconnectFromSW
		' A missing tab is stored as visible, so it starts visible on the next connect.
		Dim visibleTabState As New Dictionary(Of Integer, Boolean)
		For Each swDocType As swDocumentTypes_e In {swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocASSEMBLY, swDocumentTypes_e.swDocDRAWING}
			Dim tab As ICommandTab = DirectCast(SwApp.GetCommandManager(_addinId), ICommandManager).GetCommandTab(CInt(swDocType), "JobWorks")
			visibleTabState.Add(CInt(swDocType), tab Is Nothing OrElse tab.Visible)
		Next
		AppSettings.MainSettings.TabVisibilties = visibleTabState
		AppSettings.MainSettings.Save()
		' The task pane and command UI are removed before the event handlers are detached, and the
		' saved tab state is read before the UI is removed.
		RemoveTaskPane()
		_uiManager.Remove()
		_uiManager = Nothing
		DetachEventHandler()
		EventSubscriber.Dispose()
		EventSubscriber = Nothing

		_jobHandler = Nothing
		_iconFactory = Nothing
		_ioService = Nothing
		LogHelper.Log(LogHelper.LogLevel.Info, "DisconnectFromSW")
		Runtime.InteropServices.Marshal.ReleaseComObject(_iSwApp)
		_iSwApp = Nothing
		' The second collect and wait pass frees objects that only became unreachable during the
		' first pass's finalizers. This releases their COM references before SOLIDWORKS unloads
		' the add-in.
		GC.Collect()
		GC.WaitForPendingFinalizers()
		GC.Collect()
		GC.WaitForPendingFinalizers()

		Return True
	End Function
#End Region

#Region "public Api"
	Public Sub AddTaskPane()
		Dim sIcons As String = ""

		_myTaskPaneView = SwApp.CreateTaskpaneView2(sIcons, "JobWorks")
		' AddControl creates the control by its registered name, and the result is cast to
		' TaskPaneViewHost. The host then needs this add-in and the jobs list before it can run
		' jobs.
		MyTaskPaneHost = DirectCast(_myTaskPaneView.AddControl("JobWorks.SwTaskPane", ""), TaskPaneViewHost)
		MyTaskPaneHost.SetAddin(Me, _jobs)

	End Sub

	Public Sub RemoveTaskPane()
		' Errors are only written to the console, so a failing task-pane removal does not stop the
		' rest of DisconnectFromSW.
		Try
			MyTaskPaneHost = Nothing
			_myTaskPaneView.DeleteView()
			Runtime.InteropServices.Marshal.ReleaseComObject(_myTaskPaneView)
			_myTaskPaneView = Nothing

		Catch ex As Exception

			Console.WriteLine(ex.Message)

		End Try
	End Sub

	Public Sub OpenSettingsWindow()

		' When a password is configured, the settings dialog opens only if the password prompt
		' returns True.
		If Not String.IsNullOrEmpty(AppSettings.MainSettings.Password) Then
			Dim pwInput As New PasswordInput(AppSettings.MainSettings.Password)
			pwInput.SetOwner(New IntPtr(_swWin.GetHWnd()))
			' Centers the dialog over the SOLIDWORKS frame. A FrameState of 1 is treated as
			' maximized.
			pwInput.SetStartupLocationCenterNonWpfOwner(SwApp.FrameLeft, SwApp.FrameWidth, SwApp.FrameTop, SwApp.FrameHeight, If(SwApp.FrameState = 1, System.Windows.WindowState.Maximized, System.Windows.WindowState.Normal))
			If Not pwInput.ShowDialog() Then
				Return
			End If
		End If

		Dim dialog As New Settings(Me, _jobs)
		dialog.SetOwner(New IntPtr(_swWin.GetHWnd()))
		dialog.SetStartupLocationCenterNonWpfOwner(SwApp.FrameLeft, SwApp.FrameWidth, SwApp.FrameTop, SwApp.FrameHeight, If(SwApp.FrameState = 1, System.Windows.WindowState.Maximized, System.Windows.WindowState.Normal))

		dialog.ShowDialog()
	End Sub

	Public Sub OpenRegisterTestWindow()
		' The test and full registrations differ only in the application id and the last
		' constructor flag. The serial is saved only when Register succeeds.
		Dim license As New SOLROTIA.FrameWork.Common.License(AppSettings.MainSettings.ApplicationIdTest, SOLROTIA.FrameWork.Common.License.GetKey1ForComputer(True), AppSettings.MainSettings.License, True)
		If license.Register(Threading.Thread.CurrentThread.CurrentUICulture, Me) Then
			AppSettings.MainSettings.License = license.Sn
			AppSettings.MainSettings.Save()
		End If
	End Sub

	Public Sub OpenRegisterFullWindow()
		Dim license As New SOLROTIA.FrameWork.Common.License(AppSettings.MainSettings.ApplicationIdFull, SOLROTIA.FrameWork.Common.License.GetKey1ForComputer(True), AppSettings.MainSettings.License, False)
		If license.Register(Threading.Thread.CurrentThread.CurrentUICulture, Me) Then
			AppSettings.MainSettings.License = license.Sn
			AppSettings.MainSettings.Save()
		End If
	End Sub


	Public Function EnableRegisterTestWindow() As Integer
		' Enable-state callback: it returns 0 in full license mode, hiding test registration, and
		' 1 otherwise.
		Return If(AppSettings.MainSettings.LicenseMode = AppSettings.MainSettings.LicenseModeEnum.Full, 0, 1)
	End Function

	Public Function OpenShowLogDirectory() As Integer
		Dim logdir As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SOLROTIA Software", "JobWorks", "Log")
		Shell("explorer.exe """ & logdir & """", AppWinStyle.NormalFocus, False, -1)
	End Function

	Public Sub RunJob(jobid As String)
		' Finds the first job whose id matches. An unknown id does nothing.
		Dim job As JobItem = Me._jobs.Where(Function(j) j.JobId.Equals(jobid)).FirstOrDefault
		If job IsNot Nothing Then
			JobHandler.RunJob(job)
		End If
	End Sub

	''' <summary>
	''' Enable-state callback that returns 0 or 1 from the job's flag for the active document type.
	''' A missing job makes the flag comparison Nothing, which If treats as false, so the result is
	''' 1. A document type not matched by any case also returns 1.
	''' </summary>
	Public Function EnableJob(jobid As String) As Integer

		Dim Job As JobItem = Me._jobs.Where(Function(j) j.JobId.Equals(jobid)).FirstOrDefault
		Select Case True
			Case SwApp.ActiveDoc Is Nothing
				Return If(Job?.ShowNoDoc = False, 0, 1)

			Case TryCast(SwApp.ActiveDoc, IModelDoc2).GetType() = swDocumentTypes_e.swDocPART
				Return If(Job?.ShowPart = False, 0, 1)
			Case TryCast(SwApp.ActiveDoc, IModelDoc2).GetType() = swDocumentTypes_e.swDocASSEMBLY
				Return If(Job?.ShowAssembly = False, 0, 1)

			Case TryCast(SwApp.ActiveDoc, IModelDoc2).GetType() = swDocumentTypes_e.swDocDRAWING
				Return If(Job?.ShowDrawing = False, 0, 1)

		End Select
		Return 1
	End Function
#End Region

#Region "Help"

	''' <summary>
	''' Tries the stored license key first, then the global key, then a 30-day trial. It sets
	''' FunctionsMode and ShowSplashScreen and persists keys as it goes. When no trial codes exist
	''' and the user declines the trial, it returns early and leaves FunctionsMode unchanged.
	''' </summary>
	Private Sub CheckLicense()
		Dim nDaysLeft As Integer = 30
		Dim Appkey As String
		If AppSettings.MainSettings.LicenseMode = AppSettings.MainSettings.LicenseModeEnum.Full Then
			Appkey = AppSettings.MainSettings.ApplicationIdFull
		Else
			Appkey = AppSettings.MainSettings.ApplicationIdTest
		End If
		License = New SOLROTIA.FrameWork.Common.License(Appkey, SOLROTIA.FrameWork.Common.License.GetKey1ForComputer(True), AppSettings.MainSettings.License, True)
		Dim bLicensed As Boolean = False

		bLicensed = License.CheckLicenseKey

		If bLicensed = False AndAlso Not String.IsNullOrEmpty(AppSettings.MainSettings.LicenseGlobal) Then
			bLicensed = (New SOLROTIA.FrameWork.Common.License(Appkey, SOLROTIA.FrameWork.Common.License.GetKey1ForComputer(True), AppSettings.MainSettings.LicenseGlobal, False)).CheckLicenseKey
		End If


		If bLicensed = False Then
			'Testlizenz
			Dim tbCode1 As String = AppSettings.MainSettings.Auth
			Dim tbCode2 As String = My.Settings.Dev
			If String.IsNullOrEmpty(tbCode1) AndAlso String.IsNullOrEmpty(tbCode2) Then
				If MsgBox(String.Format(My.Resources.Language.Msg_TrialStart, nDaysLeft), MsgBoxStyle.YesNo + MsgBoxStyle.Question, "JobWorks") = MsgBoxResult.Yes Then
					tbCode1 = ""
					tbCode2 = ""
				Else
					AppSettings.MainSettings.ShowSplashScreen = True
					Return
				End If
			End If

			' Trial codes are kept in two places, the main settings and My.Settings. Both are
			' written back when the trial is valid.
			License.TimeBomb.Init(tbCode1, tbCode2, nDaysLeft)

			If License.TimeBomb.Ok Then
				AppSettings.MainSettings.FunctionsMode = AppSettings.MainSettings.FunctionsModeEnum.FullFunction
				AppSettings.MainSettings.ShowSplashScreen = True
				AppSettings.MainSettings.Auth = License.TimeBomb.Key(1)
				My.Settings.Dev = License.TimeBomb.Key(2)
				AppSettings.MainSettings.Save()
				My.Settings.Save()
				SOLROTIA.FrameWork.Common.About.Show(My.Application.Info.Title, My.Application.Info.Description + vbCrLf + String.Format(My.Resources.Language.Msg_TestlizenzDescription, License.TimeBomb.DaysLeft().ToString()), My.Application.Info.Version.ToString(), My.Application.Info.Copyright, My.Application.Info.ProductName, My.Application.Info.Trademark, "", License, Threading.Thread.CurrentThread.CurrentUICulture, Me)

				If License.CheckLicenseKey() Then
					AppSettings.MainSettings.License = License.Sn
					AppSettings.MainSettings.Save()
				End If
				Return
			Else
				' With the trial expired, the About dialog gives the user a chance to register.
				' The key is then checked again, and the splash screen is suppressed only if that
				' check now succeeds.
				AppSettings.MainSettings.FunctionsMode = AppSettings.MainSettings.FunctionsModeEnum.LimitedFunctions

				SOLROTIA.FrameWork.Common.About.Show(My.Application.Info.Title, My.Application.Info.Description + vbCrLf + String.Format(My.Resources.Language.Msg_TestlizenzDescription, License.TimeBomb.DaysLeft().ToString()), My.Application.Info.Version.ToString(), My.Application.Info.Copyright, My.Application.Info.ProductName, My.Application.Info.Trademark, "", License, Threading.Thread.CurrentThread.CurrentUICulture, Me)
				If License.CheckLicenseKey() Then
					bLicensed = True
					AppSettings.MainSettings.ShowSplashScreen = False
				Else
					AppSettings.MainSettings.ShowSplashScreen = True
				End If
				AppSettings.MainSettings.License = License.Sn
				AppSettings.MainSettings.Save()

				Return
			End If
		ElseIf License.SnUpdated Then
			AppSettings.MainSettings.License = License.Sn
			AppSettings.MainSettings.Save()
		End If


	End Sub

	Private Sub InitQuateTor()
		Try
			' Library loading runs on a separate STA thread. The path is read first on the
			' calling thread, and any failure is logged so connect continues.
			Dim t = New System.Threading.Thread(AddressOf QuateTorInit_Thread)
			t.SetApartmentState(Threading.ApartmentState.STA)
			Dim lpath As String = String.Empty
			' The job object is disposed as soon as its library path has been read. The path is
			' handed to the thread as its start parameter.
			Using job As Interop.Job = New Interop.Job(False, "")
				If job IsNot Nothing Then
					lpath = job.LibPath
				End If
			End Using
			t.Start(lpath)
		Catch ex As Exception
			LogHelper.Log(LogHelper.LogLevel.[Error], ex.Message, ex)
		End Try
	End Sub

	Private Sub QuateTorInit_Thread(path As Object)
		Try
			' Runs on the STA thread. Any failure is logged and does not reach the SOLIDWORKS
			' thread.
			Interop.QuateTorLib.GetActions(False, path.ToString)
			LogHelper.InitQuateTor(True, path)
		Catch ex As Exception
			LogHelper.Log(LogHelper.LogLevel.[Error], ex.Message, ex)
		End Try
	End Sub

	Private Sub DetachEventHandler()
		For Each handlerItem As IEventHandler In ActiveEventHandler
			handlerItem.DetachEvents()
		Next
	End Sub

#End Region

#Region "Jobs"

	''' <summary>
	''' Replaces the UI manager with one built from the changed list, so the command items match the
	''' current jobs. The old manager is removed and collected first.
	''' </summary>
	Private Sub JobsChanged(sender As Object, e As EventArgs) Handles _jobs.JobsChanged
		_uiManager.Remove()
		_uiManager = Nothing
		GC.Collect()
		GC.WaitForPendingFinalizers()
		_uiManager = New SolidWorksUiManager(SwApp, _addinId)
		_uiManager.Initialize(_ioService, DirectCast(sender, Jobs.Jobs))
		_uiManager.Activate()
	End Sub
#End Region

#Region "Language"

	Private Sub SetLanguage(language As String)
		Dim _currentCultureInfo As Globalization.CultureInfo
		' "german" maps to the de culture, and every other SOLIDWORKS language falls back to en.
		Select Case language
			Case "german"
				_currentCultureInfo = Globalization.CultureInfo.GetCultureInfo("de")
			Case Else
				_currentCultureInfo = Globalization.CultureInfo.GetCultureInfo("en")
		End Select
		With Threading.Thread.CurrentThread
			.CurrentCulture = _currentCultureInfo
			.CurrentUICulture = _currentCultureInfo
		End With
	End Sub


#End Region


End Class
