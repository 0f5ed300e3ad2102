Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Tools.WindowsInstallerXml.Bootstrapper
Imports QuateTor.Suite.Bootstrapper.UI.Model
Imports Xunit

' The Burn engine's part, as far as the UI's classes run without WPF: the engine's managed host
' creates the UI class named by the assembly attribute, hands it the engine, and the UI reads the
' bundle data the engine wrote beside it. The window, the view model and with them the install,
' modify, repair and (silent) uninstall plans need WPF and do not run here.
Public Class BootstrapperTests

    ''' <summary>The engine side: its variables and its log.</summary>
    Private Class EngineStandIn
        Implements IBootstrapperEngine
        ''' <summary>
        ''' Variable values by name, filled by the test before the UI is created and overwritten by
        ''' SetVariableString, so a test can read back what the UI wrote.
        ''' </summary>
        Public ReadOnly Variables As New Dictionary(Of String, String)
        Public ReadOnly Logged As New List(Of String)

        ''' <summary>
        ''' Follows the engine's two-call pattern: an unknown name returns an error code, and a
        ''' buffer that is too small returns another error with length set to the size needed, so
        ''' the caller can allocate and call again.
        ''' </summary>
        Public Function GetVariableString(name As String, value As IntPtr, ByRef length As Integer) As Integer Implements IBootstrapperEngine.GetVariableString
            Dim s As String = Nothing
            If Not Variables.TryGetValue(name, s) Then Return &H80070490
            ' Length counts characters, including the terminating null. For "C:\Programme\" (13
            ' characters), a call with length 10 gets back 14 and the error; a retry with 14
            ' passes this check.
            If length <= s.Length Then length = s.Length + 1 : Return &H800700EA
            ' Writes the string and its null terminator as UTF-16 characters into the caller's
            ' buffer: s.Length + 1 characters, which the check above guarantees will fit.
            Marshal.Copy((s & vbNullChar).ToCharArray(), 0, value, s.Length + 1)
            Return 0
        End Function
        Public Sub SetVariableString(name As String, value As IntPtr) Implements IBootstrapperEngine.SetVariableString
            ' Reads the caller's UTF-16 string up to its null terminator and replaces any earlier
            ' value under that name.
            Variables(name) = Marshal.PtrToStringUni(value)
        End Sub
        ''' <summary>
        ''' Only the message text is kept; the level is dropped.
        ''' </summary>
        Public Sub Log(level As LogLevel, message As String) Implements IBootstrapperEngine.Log
            Logged.Add(message)
        End Sub

        ''' <summary>
        ''' Leaves count as the caller passed it.
        ''' </summary>
        Public Sub GetPackageCount(ByRef count As Integer) Implements IBootstrapperEngine.GetPackageCount
        End Sub
        ''' <summary>
        ''' Numeric and version variables are never found, whatever the name, so only string
        ''' variables can be read here.
        ''' </summary>
        Public Function GetVariableNumeric(name As String, ByRef value As Long) As Integer Implements IBootstrapperEngine.GetVariableNumeric
            Return &H80070490
        End Function
        Public Function GetVariableVersion(name As String, ByRef value As Long) As Integer Implements IBootstrapperEngine.GetVariableVersion
            Return &H80070490
        End Function
        ''' <summary>
        ''' Formatting and escaping throw, so any UI code that reaches them fails these tests
        ''' instead of getting an empty result.
        ''' </summary>
        Public Function FormatString(input As String, output As Text.StringBuilder, ByRef length As Integer) As Integer Implements IBootstrapperEngine.FormatString
            Throw New NotSupportedException()
        End Function
        Public Function EscapeString(input As String, output As Text.StringBuilder, ByRef length As Integer) As Integer Implements IBootstrapperEngine.EscapeString
            Throw New NotSupportedException()
        End Function
        ''' <summary>
        ''' Leaves value as passed, so no condition is evaluated.
        ''' </summary>
        Public Sub EvaluateCondition(condition As String, ByRef value As Boolean) Implements IBootstrapperEngine.EvaluateCondition
        End Sub
        Public Sub SendEmbeddedError(code As Integer, message As String, uiHint As Integer, ByRef result As Integer) Implements IBootstrapperEngine.SendEmbeddedError
        End Sub
        Public Sub SendEmbeddedProgress(progress As Integer, total As Integer, ByRef result As Integer) Implements IBootstrapperEngine.SendEmbeddedProgress
        End Sub
        Public Sub SetUpdate(local As String, download As String, size As Long, type As UpdateHashType, hash As Byte(), hashSize As Integer) Implements IBootstrapperEngine.SetUpdate
        End Sub
        Public Sub SetLocalSource(id As String, payload As String, path As String) Implements IBootstrapperEngine.SetLocalSource
        End Sub
        Public Sub SetDownloadSource(id As String, payload As String, url As String, user As String, password As String) Implements IBootstrapperEngine.SetDownloadSource
        End Sub
        ''' <summary>
        ''' This and the engine actions below record nothing; only Elevate returns a result, 0.
        ''' </summary>
        Public Sub SetVariableNumeric(name As String, value As Long) Implements IBootstrapperEngine.SetVariableNumeric
        End Sub
        Public Sub SetVariableVersion(name As String, value As Long) Implements IBootstrapperEngine.SetVariableVersion
        End Sub
        Public Sub CloseSplashScreen() Implements IBootstrapperEngine.CloseSplashScreen
        End Sub
        Public Sub Detect(hwnd As IntPtr) Implements IBootstrapperEngine.Detect
        End Sub
        Public Sub Plan(action As LaunchAction) Implements IBootstrapperEngine.Plan
        End Sub
        Public Function Elevate(hwnd As IntPtr) As Integer Implements IBootstrapperEngine.Elevate
            Return 0
        End Function
        Public Sub Apply(hwnd As IntPtr) Implements IBootstrapperEngine.Apply
        End Sub
        Public Sub Quit(exitCode As Integer) Implements IBootstrapperEngine.Quit
        End Sub
        Public Sub LaunchApprovedExe(hwnd As IntPtr, id As String, args As String, wait As Integer) Implements IBootstrapperEngine.LaunchApprovedExe
        End Sub
    End Class

    <Fact>
    Public Sub EngineHostCreatesTheUiWhichResolvesTheInstallFolder()
        Dim engine As New EngineStandIn
        ' The folder refers to another variable in brackets, which GetInstallFolder must replace
        ' with that variable's value.
        engine.Variables("InstallFolder") = "[ProgramFilesFolder]QuateTor"
        ' The trailing backslash is what joins the two parts: "C:\Programme\" & "QuateTor" gives
        ' the expected "C:\Programme\QuateTor".
        engine.Variables("ProgramFilesFolder") = "C:\Programme\"
        Dim command As New Command()

        ' Created as the engine's host creates it: through the factory, with the engine and the
        ' launch command.
        Dim ui = New BootstrapperApplicationFactory().Create(engine, command)

        Dim app = Assert.IsType(Of CustomBootstrapperApplication)(ui)
        Assert.Equal("C:\Programme\QuateTor", app.GetInstallFolder(False))
        ' Reading the folder does not mark it as stored.
        Assert.False(app.FolderWasStored)
        ' Writes back through SetVariableString, so the new folder shows up in the Variables
        ' dictionary.
        app.SetInstallFolder("D:\Suite")
        Assert.Equal("D:\Suite", engine.Variables("InstallFolder"))
        ' A folder given without a variable stays as it is.
        Assert.Equal("D:\Suite", app.GetInstallFolder(False))
    End Sub

    <Fact>
    Public Sub BundleDataGivesPackagesWithFeaturesWhoseChecksRollUp()
        ' Written beside the assembly of BootstrapperApplicationData, where the parameterless
        ' constructor below reads it; the Finally deletes it again so it does not outlive the
        ' test.
        Dim file = Path.Combine(Path.GetDirectoryName(GetType(BootstrapperApplicationData).Assembly.Location), "BootstrapperApplicationData.xml")
        IO.File.WriteAllText(file,
            "<BootstrapperApplicationData xmlns='http://schemas.microsoft.com/wix/2010/BootstrapperApplicationData'>" &
            "<WixBundleProperties DisplayName='QuateTor Suite' />" &
            "<WixPackageProperties Package='NetFx48' DisplayName='.NET' Description='' Vital='yes' InstalledSize='1' Version='4.8.0.0' />" &
            "<WixPackageProperties Package='Suite' DisplayName='Suite' Description='Jobs' Vital='no' InstalledSize='52428800' Version='2.1.0.0' UpgradeCode='{1234-ABCD}' />" &
            "<WixPackageFeatureInfo Package='Suite' Feature='Engine' Parent='' Title='Engine' Description='' Level='1' />" &
            "<WixPackageFeatureInfo Package='Suite' Feature='Editor' Parent='' Title='Editor' Description='' Level='1' />" &
            "<WixMbaPrereqInformation PackageId='NetFx48' LicenseUrl='' />" &
            "</BootstrapperApplicationData>")
        Try
            Dim data As New BootstrapperApplicationData

            Assert.Equal("QuateTor Suite", data.DisplayName)
            ' NetFx48 is listed as a prerequisite, so only Suite is expected among the packages.
            Dim suite = Assert.IsType(Of BundlePackage)(Assert.Single(data.Packages))
            Assert.Equal(New Version(2, 1, 0, 0), suite.Version)
            ' The installed size 52428800 bytes divided by 1,000,000 gives 52.4288, so the size is
            ' in millions of bytes, not MiB (which would give 50).
            Assert.Equal(52.4288, suite.SizeOnHardDrive)
            Assert.False(suite.IsVital)
            ' Both features have an empty Parent and so become direct children of the package.
            Assert.Equal(2, suite.Childs.Count)

            suite.Childs(0).IsChecked = True
            ' With one of two features checked, the package reports Nothing, meaning partly
            ' checked.
            Assert.Null(suite.IsChecked)
            suite.Childs(1).IsChecked = True
            Assert.True(suite.IsChecked)
            ' Setting the package's state passes it down to every feature.
            suite.IsChecked = False
            Assert.All(suite.Childs, Sub(f) Assert.False(f.IsChecked))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub
End Class
