' Hosts a WiX bootstrapper UI. Run sets the thread culture, records the launch command, attaches
' detection, error and plan handlers to the engine, loads the bundle data and builds the main
' window around a view model. It then blocks in a WPF dispatcher loop until something calls
' InvokeShutdown, and quits the engine with the view model's FinalResult. Several detection
' handlers update state and checked flags on package and feature objects, which they find by
' flattening nested package groups with GetAllBundlePackages. PlanningCompleted starts Apply
' whenever planning succeeds, and GetInstallFolder prefers a registry value over the engine's
' InstallFolder variable.
Imports QuateTor.Suite.Bootstrapper.UI.ViewModel
Imports QuateTor.Suite.Bootstrapper.UI.Views
Imports Microsoft.Tools.WindowsInstallerXml.Bootstrapper
Imports Microsoft.Win32
Imports System.Threading
Imports System.Windows.Threading

Namespace Model
Partial Public Class CustomBootstrapperApplication
    Inherits BootstrapperApplication

    ''' <summary>
    ''' The engine handlers are attached before the view model's Initialize and
    ''' WaitForDetectCompleted calls, so they are in place for any detection events raised during
    ''' that time.
    ''' </summary>
    Protected Overrides Sub Run()
        SetLocal()
        Me.Engine.Log(LogLevel.Standard, "Enter Custom UI")
        Me.Engine.Log(LogLevel.Standard, $"Display: {Me.Command.Display.ToString}")
        Me.Engine.Log(LogLevel.Standard, $"Action: {Me.Command.Action.ToString}")
        ' The command values are copied into the partial class properties so the view model can
        ' read them.
        LaunchDisplay = Me.Command.Display
        LaunchAction = Me.Command.Action
        Version = Me.Engine.VersionVariables("Version")
        ' This captures the dispatcher of the current thread; Dispatcher.Run below pumps on this
        ' same thread, and InvokeShutdown on it is what lets Run return.
        BootstrapperDispatcher = System.Windows.Threading.Dispatcher.CurrentDispatcher
        AddHandler Me.DetectCompatiblePackage, AddressOf CompatiblePackageDetected
        AddHandler Me.DetectForwardCompatibleBundle, AddressOf ForwardCompatibleBundleDetected
        AddHandler Me.DetectMsiFeature, AddressOf FeatureDetected
        AddHandler Me.DetectPackageBegin, AddressOf BeginPackageDetection
        AddHandler Me.DetectPackageComplete, AddressOf PackageDetected
        AddHandler Me.DetectPriorBundle, AddressOf PriorBundleDetected
        AddHandler Me.DetectRelatedBundle, AddressOf RelatedBundleDetected
        AddHandler Me.DetectRelatedMsiPackage, AddressOf RelatedMsiPackageDetected
        AddHandler Me.DetectTargetMsiPackage, AddressOf TargetPackageDetected
        AddHandler Me.DetectUpdate, AddressOf UpdateDetected
        AddHandler Me.DetectUpdateBegin, AddressOf BeginUpdateDetection
        AddHandler Me.DetectUpdateComplete, AddressOf UpdateDetectionCompleted
        AddHandler Me.[Error], AddressOf EngineError
        ' PlanningCompleted calls Apply whenever the plan status is not negative.
        AddHandler Me.PlanComplete, AddressOf PlanningCompleted
        Try
            ' Any exception from loading data, building the window or running the loop lands in
            ' the Catch block, which quits the engine with the exception's HResult.
            ApplicationData = New BootstrapperApplicationData
            DisplayName = ApplicationData.DisplayName
            Packages = ApplicationData.Packages
            Configurations = ApplicationData.Configurations
            Dim bapplicationViewModel As New BootstrapperApplicationViewModel(Me)
            Dim mainWindow As MainWindow = New MainWindow With {
                    .DataContext = bapplicationViewModel
                }
            ' Closing the window ends the dispatcher loop, so execution continues to Engine.Quit.
            AddHandler mainWindow.Closed, Sub(sender As Object, e As EventArgs)
                                              BootstrapperDispatcher.InvokeShutdown()
                                          End Sub
            bapplicationViewModel.Initialize()
            bapplicationViewModel.WaitForDetectCompleted()
            ' The splash screen is closed only after the wait for detection returns.
            Me.Engine.CloseSplashScreen()

            ' With Display.None the window is never shown, so ApplyComplete, or a failed plan that
            ' starts no apply, must end the dispatcher instead of the Closed event.
            If LaunchAction = LaunchAction.Uninstall Then
                If LaunchDisplay = Display.None Then
                    AddHandler Me.ApplyComplete, Sub(sender As Object, e As ApplyCompleteEventArgs)
                                                     BootstrapperDispatcher.InvokeShutdown()
                                                 End Sub
                    ' This handler runs in addition to PlanningCompleted; it stores the negative
                    ' plan status as FinalResult so Engine.Quit reports that code.
                    AddHandler Me.PlanComplete, Sub(sender As Object, e As PlanCompleteEventArgs)
                                                    If e.Status < 0 Then
                                                        bapplicationViewModel.FinalResult = e.Status
                                                        BootstrapperDispatcher.InvokeShutdown()
                                                    End If
                                                End Sub
                Else
                    mainWindow.Show()
                End If
                ' UninstallSilent is called for every uninstall, whether or not the window was
                ' shown.
                bapplicationViewModel.UninstallSilent()
            Else
                mainWindow.Show()
            End If
            ' This blocks until InvokeShutdown is called on BootstrapperDispatcher.
            System.Windows.Threading.Dispatcher.Run()
            ' FinalResult becomes the engine's exit code.
            Me.Engine.Quit(bapplicationViewModel.FinalResult)
        Catch ex As Exception
            Me.Engine.Log(LogLevel.Error, $"ERROR: {ex.Message}")
            Me.Engine.Quit(ex.HResult)
        End Try
    End Sub

    ''' <summary>
    ''' The German culture is forced for both UI resources and formatting on this thread, whatever
    ''' the system settings are.
    ''' </summary>
    Private Sub SetLocal()
        Dim culture = "de-DE"
        Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo(culture)
        Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(culture)
    End Sub

    ''' <summary>
    ''' This writes the engine variable that GetInstallFolder reads when there is no registry value.
    ''' </summary>
    Public Sub SetInstallFolder(ByVal folderPath As String)
        Me.Engine.StringVariables.Item("InstallFolder") = folderPath
    End Sub

    ''' <summary>
    ''' When installed is True, the registry is tried first. If that gives Nothing or an empty
    ''' string, or installed is False, the engine's InstallFolder variable is used, a leading folder
    ''' token is resolved, and FolderWasStored is cleared. For example, "[ProgramFilesFolder]App"
    ''' becomes the engine's ProgramFilesFolder value followed by "App".
    ''' </summary>
    Public Function GetInstallFolder(ByVal installed As Boolean) As String
        Dim folderpath As String = ""
        If installed Then
            folderpath = GetPathFromReg()
        End If

        If String.IsNullOrEmpty(folderpath) Then
            folderpath = Me.Engine.StringVariables.Item("InstallFolder")
            If folderpath.StartsWith("[") Then
                folderpath = ResolveFolderVars(folderpath)
            End If
            ' False marks a path that comes from the engine variable rather than the registry.
            _folderWasStored = False
        End If
        Return folderpath
    End Function

    ''' <summary>
    ''' This takes the UpgradeCode of the first package whose state is Present, strips the
    ''' surrounding braces, and reads InstallFolder from a subkey of HKLM\SOFTWARE named after that
    ''' code. The 32-bit registry view is checked first and the 64-bit view second. Any exception is
    ''' logged and whatever folder holds is returned, usually an empty string, so the caller falls
    ''' back to the engine variable.
    ''' </summary>
    Private Function GetPathFromReg() As String
        Dim upgradecode As String = ""
        Dim folder As String = ""
        Dim hive As RegistryKey
        Try
            If GetAllBundlePackages(Me.Packages).Any(Function(x) x.State = PackageState.Present) Then
                upgradecode = GetAllBundlePackages(Me.Packages).First(Function(x) x.State = PackageState.Present).UpgradeCode
                If Not String.IsNullOrEmpty(upgradecode) Then
                    ' Braces are removed only when both are present, so "{ABC}" becomes "ABC"
                    ' while "{ABC" stays unchanged.
                    If upgradecode.StartsWith("{") And upgradecode.EndsWith("}") Then
                        upgradecode = upgradecode.Replace("{", "")
                        upgradecode = upgradecode.Replace("}", "")
                    End If
                    Using baseKey As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry32)
                        hive = baseKey.OpenSubKey("SOFTWARE\SOLROTIA Software\" & upgradecode)
                    End Using
                    Using hive
                        If (hive IsNot Nothing) Then
                            ' DoNotExpandEnvironmentNames returns %VAR% tokens literally instead
                            ' of expanding them.
                            folder = hive.GetValue("InstallFolder", String.Empty, RegistryValueOptions.DoNotExpandEnvironmentNames).ToString()
                        End If
                    End Using

                    ' The 64-bit view is consulted only when the 32-bit view gave nothing or only
                    ' whitespace.
                    If String.IsNullOrEmpty(folder) Or String.IsNullOrWhiteSpace(folder) Then
                        Using baseKey As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry64)
                            hive = baseKey.OpenSubKey("SOFTWARE\SOLROTIA Software\" & upgradecode)
                        End Using
                        Using hive
                            If (hive IsNot Nothing) Then
                                folder = hive.GetValue("InstallFolder", String.Empty, RegistryValueOptions.DoNotExpandEnvironmentNames).ToString()
                            End If
                        End Using
                    End If

                    If (hive IsNot Nothing) Then
                        hive.Dispose()
                    End If
                End If
            End If
        Catch ex As Exception
            Me.Engine.Log(LogLevel.Error, $"ERROR: {ex.Message}, Type: {ex.GetType.ToString}")
        End Try

        Return folder
    End Function

    ''' <summary>
    ''' Only the text up to the first "]" is treated as a token, and index &gt; 2 rejects very short
    ''' brackets such as "[a]". For "[ProgramFilesFolder]App\Bin", the "]" is at index 19, so the
    ''' token is the 20-character "[ProgramFilesFolder]", and every occurrence of it is replaced by
    ''' the engine's ProgramFilesFolder value. Unknown tokens leave the path unchanged.
    ''' </summary>
    Private Function ResolveFolderVars(path As String) As String
        Dim index As Integer = path.IndexOf("]", StringComparison.Ordinal)
        If (index > 2) Then
            Dim sfolder As String = path.Substring(0, index + 1)
            If sfolder = "[ProgramFiles64Folder]" Then
                path = path.Replace(sfolder, Me.Engine.StringVariables("ProgramFiles64Folder"))
            ElseIf sfolder = "[ProgramFilesFolder]" Then
                path = path.Replace(sfolder, Me.Engine.StringVariables("ProgramFilesFolder"))
            End If
        End If

        Return path
    End Function

    ''' <summary>
    ''' This flattens the element tree depth-first, so a group's packages appear at the position of
    ''' that group. Select Case compares exact runtime types, so only BundlePackage and PackageGroup
    ''' instances are handled and any other element, including subclasses, is skipped.
    ''' </summary>
    Friend Function GetAllBundlePackages(collection As IEnumerable(Of IBundleElement)) As QuateTor.Suite.Bootstrapper.UI.Model.BundlePackages
        Dim uiPackages As New Model.BundlePackages
        For Each item As IBundleElement In collection
            Dim packagetype As Type = item.GetType()
            Select Case packagetype
                Case GetType(BundlePackage)
                    Dim bundlePackage As BundlePackage = CType(item, BundlePackage)
                    uiPackages.Add(bundlePackage)
                Case GetType(PackageGroup)
                    Dim packageGroup As PackageGroup = CType(item, PackageGroup)
                    Dim myPackages = GetAllBundlePackages(packageGroup.Childs)
                    uiPackages.AddRange(myPackages)
            End Select
        Next

        Return uiPackages
    End Function

#Region "Detection"

    Private Sub CompatiblePackageDetected(sender As Object, e As DetectCompatiblePackageEventArgs)
        Me.Engine.Log(LogLevel.Standard, $"Compatible Package detected for {e.PackageId}")
        Me.Engine.Log(LogLevel.Standard, $"Compatible Package ID: {e.CompatiblePackageId}")
    End Sub

    Private Sub ForwardCompatibleBundleDetected(sender As Object, e As DetectForwardCompatibleBundleEventArgs)
        Me.Engine.Log(LogLevel.Standard, "Forward compatible Bundle detected")
        Me.Engine.Log(LogLevel.Standard, $"Bundle ID: {e.BundleId}")
        Me.Engine.Log(LogLevel.Standard, $"Bundle Tag: {e.BundleTag}")
        Me.Engine.Log(LogLevel.Standard, $"Per machine: {e.PerMachine.ToString(New Globalization.CultureInfo("en-US"))}")
        Me.Engine.Log(LogLevel.Standard, $"Version: {e.Version}")
    End Sub

    Private Sub FeatureDetected(sender As Object, e As DetectMsiFeatureEventArgs)
        Me.Engine.Log(LogLevel.Standard, "Feature detected")
        Me.Engine.Log(LogLevel.Standard, $"Package ID: {e.PackageId}")
        Me.Engine.Log(LogLevel.Standard, $"Feature ID: {e.FeatureId}")
        Me.Engine.Log(LogLevel.Standard, $"State: {e.State.ToString}")
        ' The package is matched by Id among all flattened packages, and the feature by FeatureId
        ' among that package's children.
        Dim uiPackage = GetAllBundlePackages(Me.ApplicationData.Packages).Where(Function(package) package.Id = e.PackageId).FirstOrDefault

        If uiPackage IsNot Nothing Then
            Dim uiFeature = uiPackage.Childs.Select(Function(feature) CType(feature, PackageFeature)).Where(Function(feature) feature.FeatureId = e.FeatureId).FirstOrDefault

            If uiFeature IsNot Nothing Then
                uiFeature.State = e.State

                ' Only the Local state checks the feature; any other state leaves IsChecked as it
                ' was, for example as set by the view model.
                If uiFeature.State = FeatureState.Local Then
                    uiFeature.IsChecked = True
                End If
            End If
        End If
    End Sub

    Private Sub BeginPackageDetection(sender As Object, e As DetectPackageBeginEventArgs)
    End Sub

    Private Sub PackageDetected(sender As Object, e As DetectPackageCompleteEventArgs)
        ' The detected state is stored. The package is checked if it is already Present or marked
        ' vital, and is otherwise left unchanged.
        Dim uiPackage = GetAllBundlePackages(Me.ApplicationData.Packages).Where(Function(package) package.Id = e.PackageId).FirstOrDefault

        If uiPackage IsNot Nothing Then
            If uiPackage IsNot Nothing Then
                uiPackage.State = e.State

                If e.State = PackageState.Present Or uiPackage.IsVital Then
                    uiPackage.IsChecked = True
                End If
            End If
        End If
    End Sub

    Private Sub PriorBundleDetected(sender As Object, e As DetectPriorBundleEventArgs)
        Me.Engine.Log(LogLevel.Standard, "Prior Bundle detected")
        Me.Engine.Log(LogLevel.Standard, $"Bundle ID: {e.BundleId}")
    End Sub

    Private Sub RelatedBundleDetected(sender As Object, e As DetectRelatedBundleEventArgs)
        ' Only an Upgrade relation sets the flag, and nothing here resets it to False.
        If e.RelationType = RelationType.Upgrade Then
            UpgradeDetected = True
        End If
    End Sub

    Private Sub RelatedMsiPackageDetected(sender As Object, e As DetectRelatedMsiPackageEventArgs)
        Dim uiPackage = GetAllBundlePackages(Me.ApplicationData.Packages).Where(Function(package) package.Id = e.PackageId).FirstOrDefault

        If uiPackage IsNot Nothing Then
            If uiPackage IsNot Nothing Then
                ' The installed related version is compared with the bundle's version. For
                ' example, with bundle 2.0 and installed 1.5, OldVersion becomes 1.5, the state
                ' becomes Superseded and the package is checked for upgrade. With installed 3.0,
                ' the package becomes Obsolete and is unchecked.
                If e.Version < uiPackage.Version Then
                    uiPackage.OldVersion = e.Version
                    uiPackage.State = PackageState.Superseded
                    uiPackage.IsChecked = True
                ElseIf e.Version = uiPackage.Version Then
                    uiPackage.State = PackageState.Present
                    uiPackage.IsChecked = True
                ElseIf e.Version > uiPackage.Version Then
                    uiPackage.OldVersion = e.Version
                    uiPackage.State = PackageState.Obsolete
                    uiPackage.IsChecked = False
                End If
            End If
        End If


    End Sub

    Private Sub TargetPackageDetected(sender As Object, e As DetectTargetMsiPackageEventArgs)
        Me.Engine.Log(LogLevel.Standard, "Target Package detected")
        Me.Engine.Log(LogLevel.Standard, $"Package ID: {e.PackageId}")
        Me.Engine.Log(LogLevel.Standard, $"Product Code: {e.ProductCode}")
        Me.Engine.Log(LogLevel.Standard, $"State: {e.State.ToString}")
    End Sub

    Private Sub UpdateDetected(sender As Object, e As DetectUpdateEventArgs)
        Me.Engine.Log(LogLevel.Standard, "Update Detected")
        Me.Engine.Log(LogLevel.Standard, $"Title: {e.Title}")
        Me.Engine.Log(LogLevel.Standard, $"Summary: {e.Summary}")
        Me.Engine.Log(LogLevel.Standard, $"Content: {e.Content}")
        Me.Engine.Log(LogLevel.Standard, $"Content type: {e.ContentType}")
        Me.Engine.Log(LogLevel.Standard, $"Size: {e.Size}")
        Me.Engine.Log(LogLevel.Standard, $"Update location: {e.UpdateLocation}")
    End Sub

    Private Sub BeginUpdateDetection(sender As Object, e As DetectUpdateBeginEventArgs)
        Me.Engine.Log(LogLevel.Standard, "Begin Update Detection")
        Me.Engine.Log(LogLevel.Standard, $"Update location: {e.UpdateLocation}")
    End Sub

    Private Sub UpdateDetectionCompleted(sender As Object, e As DetectUpdateCompleteEventArgs)
        Me.Engine.Log(LogLevel.Standard, "Update Detection Completed")
        Me.Engine.Log(LogLevel.Standard, $"Update location: {e.UpdateLocation}")
        Me.Engine.Log(LogLevel.Standard, $"Status: {e.Status}")
    End Sub

#End Region


    ''' <summary>
    ''' This only logs the error; it sets no result on the event args.
    ''' </summary>
    Private Sub EngineError(sender As Object, e As ErrorEventArgs)
        Me.Engine.Log(LogLevel.Error, $"ERROR {e.ErrorCode}: {e.ErrorMessage}")
        Me.Engine.Log(LogLevel.Error, $"Package ID: {e.PackageId}")
        Me.Engine.Log(LogLevel.Error, $"Error type: {e.ErrorType}")
    End Sub

    Private Sub PlanningCompleted(sender As Object, e As PlanCompleteEventArgs)
        Me.Engine.Log(LogLevel.Standard, $"Status: {e.Status}")
        ' A negative status is an HRESULT failure and skips Apply. IntPtr.Zero passes no parent
        ' window handle.
        If e.Status >= 0 Then
            Me.Engine.Apply(IntPtr.Zero)
        End If
    End Sub

End Class

End Namespace
