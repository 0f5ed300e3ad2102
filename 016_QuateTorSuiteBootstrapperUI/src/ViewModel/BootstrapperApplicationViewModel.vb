' Drives a bootstrapper installer UI: it turns engine events from the model into bindable
' properties, and it turns user commands into engine plans for install, update, modify, repair or
' uninstall. Detection runs first. Initialize asks the engine to detect, the detect-begin handler
' sets Installed (which picks the start page), and detect-complete fills in the install folder and
' releases callers blocked in WaitForDetectCompleted. Each execute command records an
' ExecuteOption before calling Plan, and the planning handlers read that field to set package,
' feature and related-bundle request states. During execution the progress handler blocks on
' ProgressInterruptedEvent, so the exit prompt can hold the engine callback until the user
' answers.
Imports System.Deployment.Application
Imports System.Threading
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Threading
Imports System.Windows.Threading.Dispatcher
Imports System.Windows.Media.Animation

Imports QuateTor.Suite.Bootstrapper.UI.Model
Imports QuateTor.Suite.Bootstrapper.UI.Utilities
Imports QuateTor.Suite.Bootstrapper.UI.ViewModelBase

Imports Microsoft.Tools.WindowsInstallerXml.Bootstrapper

Imports System.Security
Imports System.Security.Principal

Imports System.Windows.Shell

Namespace ViewModel
	''' <summary>
	''' Binds to a CustomBootstrapperApplication model, whose Engine, Packages, Configurations and
	''' dispatcher are reached through the base class's Model property.
	''' </summary>
	Public Class BootstrapperApplicationViewModel : Inherits ViewModel(Of CustomBootstrapperApplication)

		''' <summary>
		''' Operation chosen for the current run. Command handlers set it before planning, and the
		''' plan and progress handlers read it. ExecuteInstall picks Update when the model reports
		''' an upgrade, while the engine still receives LaunchAction.Install.
		''' </summary>
		Private Enum ExecuteOption
			Install
			Modify
			Repair
			Uninstall
			Update
		End Enum

#Region "Private Members"
#Region "Page Navigation"
		Private _currentPage As Page
		Public Property CurrentPage As Page
			Get
				Return _currentPage
			End Get
			Set(ByVal value As Page)
				' Notifies only when the page actually changes, so bindings are not refreshed for
				' the same page.
				If Not value.Equals(_currentPage) Then
					_currentPage = value
					OnPropertyChanged("CurrentPage")
				End If
			End Set
		End Property

		''' <summary>
		''' Single page to return to from the selection, closing and uninstall-confirmation pages;
		''' it is set just before each of those navigations.
		''' </summary>
		Private Property PreviousPage As Page
#End Region

		''' <summary>
		''' Starts unsignaled and is set once detection completes. Because it is manual-reset, it
		''' stays set, and later waits return at once.
		''' </summary>
		Private Property DetectCompletedEvent As ManualResetEvent
		''' <summary>
		''' Starts signaled so progress callbacks pass freely. ExecuteExit resets it while the
		''' cancel prompt is shown, and both prompt answers set it again.
		''' </summary>
		Private Property ProgressInterruptedEvent As ManualResetEvent
		Private _executeOption As ExecuteOption
		Private _name As String
		Private _version As Version
		Private _installFolder As String
		''' <summary>
		''' True only when the last accepted install folder passed PathValidator as a valid custom
		''' install path. It gates install, repair and modify.
		''' </summary>
		Private _pathIsvalid As Boolean
		Private _installed As Boolean
		Private _executingPackageName As String
		Private _executingPackageMode As String
		Private _executionProgressPercentage As Integer
		Private _executionOverallPercentage As Integer
		''' <summary>
		''' Set when apply completes, or when cancelling before any plan. Once set, Exit shuts down
		''' directly instead of prompting.
		''' </summary>
		Private _executionCompleted As Boolean = False
		Private _cancelToken As Boolean = False
		Private _setupSuccsessfull As Boolean = False

		Private Property CancelToken As Boolean
			Get
				Return _cancelToken
			End Get
			Set(value As Boolean)
				_cancelToken = value
				OnPropertyChanged("CancelToken")
			End Set
		End Property

		''' <summary>
		''' True once any plan has been requested. It decides whether a confirmed cancel shuts down
		''' at once or asks the running engine to cancel.
		''' </summary>
		Private Property ProgressLaunched As Boolean = False
#End Region

		Public Sub New(model As CustomBootstrapperApplication)
			MyBase.New(model)

			DetectCompletedEvent = New ManualResetEvent(False)
			ProgressInterruptedEvent = New ManualResetEvent(True)

			' All engine handlers are attached here, before Initialize can start detection, so the
			' plan handlers can set request states on their event args.
			AddHandler model.DetectBegin, AddressOf BeginDetection
			AddHandler model.DetectComplete, AddressOf DetectComplete
			AddHandler model.PlanPackageBegin, AddressOf BeginPackagePlanning
			AddHandler model.PlanMsiFeature, AddressOf PlanningMsiFeature
			AddHandler model.PlanRelatedBundle, AddressOf PlanRelatedBundle
			AddHandler model.ExecuteProgress, AddressOf ProgressingExecution
			AddHandler model.ApplyBegin, AddressOf ApplyBegin
			AddHandler model.ApplyComplete, AddressOf ApplyCompleted
			AddHandler model.Error, AddressOf ErrorOccurred
			Name = model.DisplayName
			Version = model.Version
		End Sub


#Region "Properties"
		''' <summary>
		''' Status code from ApplyComplete, kept for the caller after the run. ApplyCompleted counts
		''' only non-negative codes as success.
		''' </summary>
		Public Property FinalResult As Integer

		Public Property Name As String
			Get
				Return _name
			End Get
			Set(ByVal value As String)
				_name = value
				OnPropertyChanged("Name")
			End Set
		End Property

		Public Property Version As Version
			Get
				Return _version
			End Get
			Set(value As Version)
				_version = value
				OnPropertyChanged("Version")
			End Set
		End Property

		Public ReadOnly Property Packages As List(Of IBundleElement)
			Get
				Return Model.Packages
			End Get
		End Property

		Public ReadOnly Property Configurations As Configurations
			Get
				Return Model.Configurations
			End Get
		End Property

		Public ReadOnly Property ShowUacShield() As Boolean
			Get
				' Shows the shield when the OS major version is at least 6 and the process lacks
				' the Administrator role. For example, version 10.0 without the role gives True,
				' while version 5.1 gives False either way.
				Return Me.OperatingSystemSupportsUac() And Not Me.UserIsRunningAsAdmin
			End Get
		End Property

		Public Property InstallFolder As String
			Get
				Return _installFolder
			End Get
			Set(ByVal value As String)
				' Blank values (null, empty or whitespace) are ignored, leaving the previous
				' folder and its validity flag unchanged.
				If Not String.IsNullOrEmpty(value) And Not String.IsNullOrWhiteSpace(value) Then
					_installFolder = value
					' Validity is recomputed for every accepted value, and the CanExecute checks
					' read this flag.
					_pathIsvalid = (Utilities.PathValidator.ValidatePath(value) = Utilities.PathValidator.PathCheckResult.CustomInstallPathValid)
					OnPropertyChanged("InstallFolder")
				End If
			End Set
		End Property

		Public Property Installed As Boolean
			Get
				Return _installed
			End Get
			Set(value As Boolean)
				_installed = value
				OnPropertyChanged("Installed")

				' Assigning Installed also resets CurrentPage to one of the two startup pages;
				' detection relies on this to choose the first page.
				SetPage()
			End Set
		End Property

		Private _executionError As Boolean

		Public Property ExecutionError As Boolean
			Get
				Return _executionError
			End Get
			Set(value As Boolean)
				If _executionError <> value Then
					_executionError = value
					OnPropertyChanged("ExecutionError")
				End If
			End Set
		End Property

		Private _taskbarItemProgressState As TaskbarItemProgressState

		Public Property ProgressState As TaskbarItemProgressState
			Get
				Return _taskbarItemProgressState
			End Get
			Set(value As TaskbarItemProgressState)
				_taskbarItemProgressState = value
				OnPropertyChanged("ProgressState")
			End Set
		End Property

		Public Property ExecutingPackageName As String
			Get
				Return _executingPackageName
			End Get
			Set(value As String)
				' VB string "=" treats Nothing and empty as equal, so switching between them
				' raises no notification.
				If Not value = _executingPackageName Then
					_executingPackageName = value
					OnPropertyChanged("ExecutingPackageName")
				End If
			End Set
		End Property

		Public Property ExecutingPackageMode As String
			Get
				Return _executingPackageMode
			End Get
			Set(value As String)
				If Not value = _executingPackageMode Then
					_executingPackageMode = value
					OnPropertyChanged("ExecutingPackageMode")
				End If
			End Set
		End Property

		Public Property ExecutionProgressPercentage As Integer
			Get
				Return _executionProgressPercentage
			End Get
			Set(value As Integer)
				_executionProgressPercentage = value
				OnPropertyChanged("ExecutionProgressPercentage")
			End Set
		End Property

		Public Property ExecutionOverallPercentage As Integer
			Get
				Return _executionOverallPercentage
			End Get
			Set(value As Integer)
				_executionOverallPercentage = value
				OnPropertyChanged("ExecutionOverallPercentage")
			End Set
		End Property

		Public Property SetupSuccsessfull As Boolean
			Get
				Return _setupSuccsessfull
			End Get
			Set(value As Boolean)
				_setupSuccsessfull = value
				OnPropertyChanged("SetupSuccsessfull")
			End Set
		End Property

		Private ReadOnly Property OperatingSystemSupportsUac As Boolean
			Get
				Return Environment.OSVersion.Version.Major >= 6
			End Get
		End Property

		Private ReadOnly Property UserIsRunningAsAdmin As Boolean
			Get
				' Checks the current Windows identity's membership in the built-in Administrators
				' role.
				Dim principal As New WindowsPrincipal(WindowsIdentity.GetCurrent)
				Return principal.IsInRole(WindowsBuiltInRole.Administrator)
			End Get
		End Property
#End Region

		Private _browseForFolderCommand As ICommand
		Private _installCommand As ICommand
		Private _uninstallCommand As ICommand
		Private _repairCommand As ICommand
		Private _modifyCommand As ICommand
		Private _nextPageCommand As ICommand
		Private _previousPageCommand As ICommand
		Private _exitCommand As ICommand
		Private _cancelPromptYesCommand As ICommand
		Private _cancelPromptNoCommand As ICommand
		Private _yesCommand As ICommand
		Private _noCommand As ICommand

#Region "Commands"
		Public ReadOnly Property BrowseForFolderCommand As ICommand
			Get
				' Commands are created lazily on first access and then reused, so bindings always
				' see the same instance.
				If _browseForFolderCommand Is Nothing Then _browseForFolderCommand = New RelayCommand(AddressOf OpenBrowseForFolderDialog)
				Return _browseForFolderCommand
			End Get
		End Property


		Public ReadOnly Property InstallCommand As ICommand
			Get
				' The install button's enabled state follows CanInstall through the RelayCommand
				' predicate.
				If _installCommand Is Nothing Then _installCommand = New RelayCommand(AddressOf ExecuteInstall, AddressOf CanInstall)
				Return _installCommand
			End Get
		End Property


		Public ReadOnly Property UninstallCommand As ICommand
			Get
				If _uninstallCommand Is Nothing Then _uninstallCommand = New RelayCommand(AddressOf ExecuteUninstall, AddressOf CanUninstall)
				Return _uninstallCommand
			End Get
		End Property


		Public ReadOnly Property RepairCommand As ICommand
			Get
				If _repairCommand Is Nothing Then _repairCommand = New RelayCommand(AddressOf ExecuteRepair, AddressOf CanRepair)
				Return _repairCommand
			End Get
		End Property

		Public ReadOnly Property ModifyCommand As ICommand
			Get
				If _modifyCommand Is Nothing Then _modifyCommand = New RelayCommand(AddressOf Modify, AddressOf CanModify)
				Return _modifyCommand
			End Get
		End Property

		Public ReadOnly Property YesCommand As ICommand
			Get
				If _yesCommand Is Nothing Then _yesCommand = New RelayCommand(AddressOf ExecuteYes)
				Return _yesCommand
			End Get
		End Property

		Public ReadOnly Property NoCommand As ICommand
			Get
				If _noCommand Is Nothing Then _noCommand = New RelayCommand(AddressOf ExecuteNo)
				Return _noCommand
			End Get
		End Property

		Public ReadOnly Property NextPageCommand As ICommand
			Get
				If _nextPageCommand Is Nothing Then _nextPageCommand = New RelayCommand(AddressOf NextPage)
				Return _nextPageCommand
			End Get
		End Property

		Public ReadOnly Property PreviousPageCommand As ICommand
			Get
				If _previousPageCommand Is Nothing Then _previousPageCommand = New RelayCommand(AddressOf GoToPreviousPage)
				Return _previousPageCommand
			End Get
		End Property

		Public ReadOnly Property ExitCommand As ICommand
			Get
				If _exitCommand Is Nothing Then _exitCommand = New RelayCommand(AddressOf ExecuteExit)
				Return _exitCommand
			End Get
		End Property

		Public ReadOnly Property CancelPromptYesCommand As ICommand
			Get
				If _cancelPromptYesCommand Is Nothing Then _cancelPromptYesCommand = New RelayCommand(AddressOf CancelPromptYes)
				Return _cancelPromptYesCommand
			End Get
		End Property

		Public ReadOnly Property CancelPromptNoCommand As ICommand
			Get
				If _cancelPromptNoCommand Is Nothing Then _cancelPromptNoCommand = New RelayCommand(AddressOf CancelPromptNo)
				Return _cancelPromptNoCommand
			End Get
		End Property
#End Region

		''' <summary>
		''' Only starts detection. Results arrive later through BeginDetection and DetectComplete.
		''' </summary>
		Public Sub Initialize()
			Me.Model.Engine.Detect()
		End Sub

		''' <summary>
		''' Blocks the calling thread until DetectComplete sets the event.
		''' </summary>
		Friend Sub WaitForDetectCompleted()
			DetectCompletedEvent.WaitOne()
		End Sub

		''' <summary>
		''' Plans an uninstall without showing the confirmation page.
		''' </summary>
		Friend Sub UninstallSilent()
			Uninstall()
		End Sub

		Private Sub SetPage()
			If Installed Then
				CurrentPage = Page.InstalledStartup
			Else
				CurrentPage = Page.InstallationStartup
			End If
		End Sub

		''' <summary>
		''' The option is stored before Plan so the planning handlers see Uninstall; the progress
		''' page is shown after the plan request.
		''' </summary>
		Private Sub Uninstall()
			_executeOption = ExecuteOption.Uninstall
			ProgressLaunched = True
			Model.Engine.Plan(LaunchAction.Uninstall)
			CurrentPage = Page.Progress
		End Sub

		Private Sub BeginDetection(ByVal sender As Object, ByVal e As DetectBeginEventArgs)
			' Triggers the startup page choice through the Installed setter.
			Installed = e.Installed
		End Sub

		Private Sub DetectComplete(ByVal sender As Object, ByVal e As DetectCompleteEventArgs)
			' The folder comes from the model based on the install state; a blank result leaves
			' the previous folder in place. The event is set afterwards so waiters find the folder
			' already assigned.
			InstallFolder = Model.GetInstallFolder(Installed)
			DetectCompletedEvent.Set()
		End Sub

		Private Sub BeginPackagePlanning(ByVal sender As Object, ByVal e As PlanPackageBeginEventArgs)
			' First throws if no bundle package has the reported id, so every planned package must
			' appear in the model's package tree.
			Dim package As BundlePackage = Model.GetAllBundlePackages(Packages).Where(Function(x) x.Id = e.PackageId).First()
			' Install caches unchecked packages without installing them and leaves checked ones at
			' the engine's default. Update requests nothing for unchecked packages.
			If _executeOption = ExecuteOption.Install = True Then
				If package.IsChecked = False Then
					e.State = RequestState.Cache
				End If
			ElseIf _executeOption = ExecuteOption.Update = True Then
				If package.IsChecked = False Then
					e.State = RequestState.None
				End If
			ElseIf _executeOption = ExecuteOption.Modify = True Then
				' For modify, checked packages are requested present. Unchecked ones that are
				' installed are requested absent, and others get nothing.
				If package.IsChecked = False Then
					If package.State = PackageState.Present Then
						e.State = RequestState.Absent
					Else
						e.State = RequestState.None
					End If
				Else
					e.State = RequestState.Present
				End If
			ElseIf _executeOption = ExecuteOption.Repair = True Then
				' Repair keeps the default request for present packages and skips every other
				' package.
				If package.State <> PackageState.Present Then
					e.State = RequestState.None
				End If
			End If
		End Sub

		Private Sub PlanRelatedBundle(ByVal sender As Object, ByVal e As PlanRelatedBundleEventArgs)
			' Related bundles are requested absent for uninstall and update, so an upgrade removes
			' the older bundle. Other operations keep the default.
			If _executeOption = ExecuteOption.Uninstall Or _executeOption = ExecuteOption.Update Then
				e.State = RequestState.Absent
			End If
		End Sub

		Private Sub PlanningMsiFeature(ByVal sender As Object, ByVal e As PlanMsiFeatureEventArgs)
			Dim package As BundlePackage = Model.GetAllBundlePackages(Packages).Where(Function(x) x.Id = e.PackageId).First()
			If package Is Nothing Then Return
			' Children are cast to PackageFeature, so a package's child list must hold only
			' features. First throws when no feature id matches.
			Dim feature As PackageFeature = package.Childs.Select(Function(feature1) CType(feature1, PackageFeature)).Where(Function(f) f.FeatureId = e.FeatureId).First()
			' Updates the feature object in the model and the requested state in e.
			If feature.IsChecked = False Then
				feature.State = FeatureState.Unknown
				e.State = FeatureState.Absent
			End If
		End Sub

		Private Sub ApplyBegin(ByVal sender As Object, ByVal e As ApplyBeginEventArgs)
			ProgressState = TaskbarItemProgressState.Normal
		End Sub

		Private Sub ProgressingExecution(ByVal sender As Object, ByVal e As ExecuteProgressEventArgs)
			' Blocks this engine callback while the exit prompt is open, pausing execution until
			' the user answers.
			ProgressInterruptedEvent.WaitOne()

			' Returning Cancel from the progress callback asks the engine to stop. CancelToken is
			' set by CancelPromptYes.
			If CancelToken Then e.Result = Result.Cancel

			If Not String.IsNullOrEmpty(e.PackageId) Then
				ExecutingPackageName = Model.GetAllBundlePackages(Packages).Where(Function(x) x.Id = e.PackageId).First().DisplayName
			Else
				ExecutingPackageName = ""
			End If

			' The mode label follows the chosen operation. For example, an upgrade shows
			' "Install", and a modify shows "Uninstall" for a package that is currently present.
			Select Case _executeOption
				Case ExecuteOption.Update
					ExecutingPackageMode = "Install"
				Case ExecuteOption.Uninstall
					ExecutingPackageMode = "Uninstall"
				Case ExecuteOption.Repair
					ExecutingPackageMode = "Repair"
				Case ExecuteOption.Modify
					If Model.GetAllBundlePackages(Packages).Where(Function(x) x.Id = e.PackageId).First().State = PackageState.Present Then
						ExecutingPackageMode = "Uninstall"
					Else
						ExecutingPackageMode = "Install"
					End If
				Case Else
					' For install, the mode is Install and is cleared only when no package id is
					' reported.
					If String.IsNullOrEmpty(ExecutingPackageName) Then ExecutingPackageMode = "" Else ExecutingPackageMode = "Install"
			End Select

			ExecutionProgressPercentage = e.ProgressPercentage
			ExecutionOverallPercentage = e.OverallPercentage
		End Sub

		Private Sub ApplyCompleted(ByVal sender As Object, ByVal e As ApplyCompleteEventArgs)
			Model.Engine.Log(LogLevel.Standard, String.Format("Completed Status: {0}", e.Status))
			FinalResult = e.Status
			' Success needs a non-negative status and no pending cancel. For example, status 0
			' after a confirmed cancel still leaves SetupSuccsessfull False.
			If e.Status >= 0 And Not CancelToken Then
				SetupSuccsessfull = True
			End If
			_executionCompleted = True
			CurrentPage = Page.Finished
			' CancelToken is cleared after the success check, so a later Exit is no longer ignored
			' and shuts down because execution is marked complete.
			CancelToken = False
			ProgressState = TaskbarItemProgressState.None
		End Sub

		Private Sub ErrorOccurred(ByVal sender As Object, ByVal e As ErrorEventArgs)
			' Only flags the error for the UI; the engine's result for the error is left as it
			' arrived.
			ProgressState = TaskbarItemProgressState.Error
			ExecutionError = True
		End Sub

		Private Sub OpenBrowseForFolderDialog(ByVal obj As Object)
			Using dialog = New System.Windows.Forms.FolderBrowserDialog()
				dialog.ShowNewFolderButton = True
				' Opens the dialog at an existing directory derived from the current folder.
				If Not String.IsNullOrEmpty(InstallFolder) Then dialog.SelectedPath = SystemUtilities.GetExistingDirectoryfromPath(InstallFolder)
				dialog.RootFolder = Environment.SpecialFolder.MyComputer
				Dim value = dialog.ShowDialog()
				If value = System.Windows.Forms.DialogResult.OK Then
					' Goes through the InstallFolder setter, so the path is validated again.
					InstallFolder = dialog.SelectedPath
				End If
			End Using
		End Sub

		Private Function CanInstall(ByVal obj As Object) As Boolean
			' Install needs a valid path and at least one checked package that is not yet present.
			' For example, two checked packages that are both present give False.
			If Not _pathIsvalid Then Return False

			If Model.GetAllBundlePackages(Packages).Where(Function(package) package.IsChecked = True).Count() = 0 Then Return False

			If Model.GetAllBundlePackages(Packages).Where(Function(package) package.IsChecked = True And package.State <> PackageState.Present).Any() Then Return True
			Return False
		End Function

		Private Sub ExecuteInstall(ByVal obj As Object)
			' The folder is pushed to the model before planning.
			Model.SetInstallFolder(InstallFolder)
			' An upgrade still plans LaunchAction.Install, but the Update option changes how
			' unchecked packages and related bundles are planned.
			If Model.UpgradeDetected Then
				_executeOption = ExecuteOption.Update
			Else
				_executeOption = ExecuteOption.Install
			End If
			ProgressLaunched = True
			Model.Engine.Plan(LaunchAction.Install)
			CurrentPage = Page.Progress
		End Sub

		Private Function CanUninstall(ByVal obj As Object) As Boolean
			Return Installed
		End Function

		Private Sub ExecuteUninstall(ByVal obj As Object)
			' Only shows the confirmation page. ExecuteYes performs the uninstall, and ExecuteNo
			' returns to this page.
			PreviousPage = CurrentPage
			CurrentPage = Page.AskForUninstallation
		End Sub

		Private Function CanRepair(ByVal obj As Object) As Boolean
			Return Installed And _pathIsvalid
		End Function

		''' <summary>
		''' Repair reuses the current folder and skips packages that are not present during
		''' planning.
		''' </summary>
		Private Sub ExecuteRepair(ByVal obj As Object)
			_executeOption = ExecuteOption.Repair
			Model.SetInstallFolder(InstallFolder)
			ProgressLaunched = True
			Model.Engine.Plan(LaunchAction.Repair)
			CurrentPage = Page.Progress
		End Sub

		Private Function CanModify(ByVal obj As Object) As Boolean
			' Modify needs a valid path and a checked package. Example: present {A,B} with checked
			' {A} gives 2 > 1, so True. Present {A} with checked {A} gives 1 = 1, so False.
			' Present {A} with checked {B} passes the count test with 1 = 1, but only 0 of 1
			' checked packages is present, so True.
			If Not _pathIsvalid Then Return False

			If Model.GetAllBundlePackages(Packages).Any(Function(x) x.IsChecked = True) = False Then Return False

			If Model.GetAllBundlePackages(Packages).Where(Function(package) package.State = PackageState.Present).Count() > Model.GetAllBundlePackages(Packages).Where(Function(package) package.IsChecked = True).Count() Then Return True

			If Model.GetAllBundlePackages(Packages).Where(Function(package) package.IsChecked = True And package.State = PackageState.Present).Count() = Model.GetAllBundlePackages(Packages).Where(Function(package) package.IsChecked = True).Count() Then Return False

			Return True
		End Function

		Private Sub Modify(ByVal obj As Object)
			_executeOption = ExecuteOption.Modify
			Model.SetInstallFolder(InstallFolder)
			ProgressLaunched = True
			Model.Engine.Plan(LaunchAction.Modify)
			CurrentPage = Page.Progress
		End Sub

		Private Sub NextPage(ByVal obj As Object)
			' Only the two startup pages advance to Selection; on any other page the command does
			' nothing.
			Select Case (CurrentPage)
				Case Page.InstallationStartup
					PreviousPage = CurrentPage
					CurrentPage = Page.Selection
					Exit Select
				Case Page.InstalledStartup
					PreviousPage = CurrentPage
					CurrentPage = Page.Selection
					Exit Select
			End Select
		End Sub

		Private Sub GoToPreviousPage(ByVal obj As Object)
			' Goes back one level only. Because PreviousPage holds a single page, a second back
			' stays on that page.
			CurrentPage = PreviousPage
		End Sub

		Private Sub ExecuteExit(ByVal obj As Object)
			' Exit is ignored while a cancel is pending. Before completion it pauses progress and
			' shows the closing prompt; after completion it stops the dispatcher.
			If Not CancelToken Then
				If Not _executionCompleted Then
					ProgressState = TaskbarItemProgressState.Paused
					' After the reset, the next progress callback waits in ProgressingExecution
					' until a prompt answer sets the event.
					ProgressInterruptedEvent.Reset()
					PreviousPage = CurrentPage
					CurrentPage = Page.Closing
				Else
					Model.BootstrapperDispatcher.InvokeShutdown()
				End If
			End If
		End Sub

		Private Sub CancelPromptYes(ByVal obj As Object)
			' With no plan requested there is nothing to cancel, so the UI shuts down. Otherwise
			' the engine is told to cancel at its next progress callback.
			If Not ProgressLaunched Then
				_executionCompleted = True
				Model.BootstrapperDispatcher.InvokeShutdown()
			Else
				CancelToken = True
				' Released after CancelToken is set, so the waiting callback reads True and
				' returns Cancel.
				ProgressInterruptedEvent.Set()
				ProgressState = TaskbarItemProgressState.None
				CurrentPage = PreviousPage
			End If
		End Sub

		Private Sub CancelPromptNo(ByVal obj As Object)
			CancelToken = False
			' Resumes the paused progress callback with no cancel request and restores the normal
			' taskbar state.
			ProgressInterruptedEvent.Set()
			ProgressState = TaskbarItemProgressState.Normal
			CurrentPage = PreviousPage
		End Sub

		Private Sub ExecuteYes(ByVal obj As Object)
			' Confirmed uninstall plans the uninstall and switches to the progress page.
			Uninstall()
		End Sub

		Private Sub ExecuteNo(ByVal obj As Object)
			CurrentPage = PreviousPage
		End Sub
	End Class
End Namespace
