' Main WPF window: it builds the QuateTorServerLib view model from the command-line file name,
' binds it as DataContext, and hands it callbacks for closing, clearing the log view and showing
' the option dialogs. The in-process server is started only when WMI finds no running Windows
' service built from the same executable. Ok tells the caller whether construction got that far.
' Closing is vetoed when the library refuses to stop.
Imports System.Reflection
Imports System.Windows
Imports System.ComponentModel
Imports System.Management
Partial Public Class StartWindow

    ''' <summary>
    ''' Created in the constructor before any early exit, and used by every handler below.
    ''' </summary>
    Private _libVm As QuateTorServerLib

    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

        Dim fName As String = ""
        Dim args As String() = Environment.GetCommandLineArgs()
        ' The first argument after the executable path is used as the file name and appended to
        ' the title, for example "QuateTor Server (a.cfg)".
        If args.Length > 1 Then
            fName = args(1)
            Title = String.Format("{0} ({1})", Title, fName)
        End If

        QuateTorConfiguration.UpdateInteropPath("")

        _libVm = New QuateTorServerLib(fName, False)
        If Not _libVm.IsLicenseValid Then
            Ok = False
            Exit Sub
        End If

        CheckTopMost.IsChecked = My.Settings.TopMost
        DataContext = _libVm

        ' Each callback is assigned only when it is still Nothing, so actions already set on the
        ' library are kept.
        If _libVm.CloseWindowAction Is Nothing Then _libVm.CloseWindowAction = AddressOf Close
        If _libVm.ClearLogAction Is Nothing Then _libVm.ClearLogAction = Sub() NLogViewer.Clear()
        If _libVm.ShowOptionsAction Is Nothing Then _libVm.ShowOptionsAction = AddressOf ShowOptions
        If _libVm.ShowOptionsDatabaseAction Is Nothing Then _libVm.ShowOptionsDatabaseAction = AddressOf ShowOptionsDatabase

        ' Starten, wenn kein Dienst läuft
        Dim asmName = IO.Path.GetFileName(System.Reflection.Assembly.GetExecutingAssembly.Location)
        ' The query matches every service whose PathName contains this assembly's file name and
        ' whose State is anything but Stopped. A running or pending service therefore blocks the
        ' local start.
        Using searcher As New ManagementObjectSearcher(
            $"SELECT * FROM Win32_Service WHERE PathName LIKE '%{asmName }%' AND State<>'Stopped'")
            Using collection As ManagementObjectCollection = searcher.Get()
                If collection.Count = 0 Then
                    If Not _libVm.StartServerOnce Then
                        ' Returning here leaves Ok False, the same as an invalid license.
                        Return
                    End If
                Else
                    _libVm.Message = $"{My.Resources.Language.Msg_Status_Stop} - {My.Resources.Language.Msg_ServiveRunning}"
                End If
            End Using
        End Using
        Ok = True
    End Sub

    Public Property Ok As Boolean = False


    Private Sub CheckTopMost_Checked(sender As Object, e As RoutedEventArgs)
        Topmost = CheckTopMost.IsChecked.Value
    End Sub

    Private Sub SliderOpacity_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))
    End Sub

    Private Sub Window_Closing(sender As Object, e As CancelEventArgs)
        ' The window stays open when StopServerOnExit(True) returns False.
        e.Cancel = Not _libVm.StopServerOnExit(True)
    End Sub

    Private Sub ShowOptions()
        Using frm As New OptionsForm(_libVm.Settings, _libVm.Machine)
            ' NativeWindow wraps the WPF window handle as a WinForms owner so the options dialog
            ' stays modal to this window.
            Dim window As System.Windows.Forms.NativeWindow = New System.Windows.Forms.NativeWindow()
            window.AssignHandle(New System.Windows.Interop.WindowInteropHelper(Me).Handle)
            If frm.ShowDialog(window) = Forms.DialogResult.OK Then
                _libVm.OptionsChanged(frm.DatasourceChanged)
            End If
        End Using
    End Sub

    Private Sub ShowOptionsDatabase()
        Using frmDatasource As New OptionsForm(_libVm.Settings, _libVm.Machine)
            Dim window As System.Windows.Forms.NativeWindow = New System.Windows.Forms.NativeWindow()
            window.AssignHandle(New System.Windows.Interop.WindowInteropHelper(Me).Handle)
            frmDatasource.DbFail = True
            If frmDatasource.ShowDialog(window) = Forms.DialogResult.Cancel Then
                ' Cancelling the database dialog, opened with DbFail set, flags the library to
                ' close its windows.
                _libVm.CloseWindows = True
            End If
        End Using
    End Sub
End Class
