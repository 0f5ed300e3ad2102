' Edits a single job item. The constructor binds the job as DataContext and subscribes to its
' PropertyChanged, and the Unloaded handler removes that subscription. Each property change
' re-validates the job: a blank name or path marks its box red and disables the owning dialog's
' menu tree and OK button. The two browse buttons share one file-dialog helper, and picked paths
' under the active settings folder are stored relative to it.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports Microsoft.Win32
Imports QuateTor.JobWorks.Jobs
Imports QuateTor.JobWorks.My.Resources

Namespace UI
Public Class Jobmenu
    ''' <summary>
    ''' Owning settings dialog, whose MenuTree and BtnOk this menu switches and which supplies
    ''' RefreshJobs and RemoveJob.
    ''' </summary>
    Private Property Settings As Settings
    Private Property Job As JobItem
    Private Property DefaultBorderBrush As Brush

    Public Sub New(job As JobItem, settings As Settings)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        DataContext = job
        Me.Job = job
        Me.Settings = settings

        ' Captured before any validation so the red marking can later be reset to the original
        ' border.
        DefaultBorderBrush = TxtName.BorderBrush
        AddHandler Me.Job.PropertyChanged, AddressOf Me.PropertyHasChanged
    End Sub

    ''' <summary>
    ''' Each pass first clears the red borders and re-enables the dialog, then re-applies the
    ''' blocking state only for fields still blank, so the outcome depends only on current values.
    ''' </summary>
    Private Sub PropertyHasChanged(sender As Object, e As PropertyChangedEventArgs)
        TxtName.BorderBrush = DefaultBorderBrush
        TxtJobpath.BorderBrush = DefaultBorderBrush
        EnableSettingControls()
        If (e.PropertyName = NameOf(Me.Job.Name)) AndAlso (Not String.IsNullOrEmpty(Me.Job.Name.Trim)) Then
            Settings.RefreshJobs()
        End If
        ' A new path names the job after its file when the name is blank or still the default
        ' new-job caption, ignoring case; e.g. Jobpath "Jobs\backup.job" gives Name "backup".
        If (e.PropertyName = NameOf(Me.Job.Jobpath)) AndAlso ((String.IsNullOrEmpty(Me.Job.Name.Trim)) Or (Me.Job.Name.Equals(My.Resources.Language.SettingsDialog_NewJob, StringComparison.InvariantCultureIgnoreCase))) Then Me.Job.Name = Path.GetFileNameWithoutExtension(Me.Job.Jobpath)
        If String.IsNullOrEmpty(Me.Job.Name.Trim()) Then
            DisableSettingControls()
            TxtName.BorderBrush = Brushes.Red
        End If
        If String.IsNullOrEmpty(Me.Job.Jobpath.Trim()) Then
            DisableSettingControls()
            TxtJobpath.BorderBrush = Brushes.Red
        End If
    End Sub

    Private Sub DisableSettingControls()
        Settings.MenuTree.IsEnabled = False
        Settings.BtnOk.IsEnabled = False
    End Sub
    Private Sub EnableSettingControls()
        Settings.MenuTree.IsEnabled = True
        Settings.BtnOk.IsEnabled = True
    End Sub

    Private Sub BtnJobpathOpenFileDialog_OnClick(sender As Object, e As Windows.RoutedEventArgs)
        Dim initDir = Jobs.Jobs.JobsDirectory
        If Not Directory.Exists(initDir) Then Directory.CreateDirectory(initDir)
        Job.Jobpath = OpenFileDialog(TxtJobpath, initDir, My.Resources.Language.JobWorks_FileFilterJob)
        ' Paths under the active settings folder become relative by dropping the prefix plus one
        ' separator; e.g. ActiveSettingsPath "C:\Cfg" and "C:\Cfg\Jobs\a.job" give Substring(7) =
        ' "Jobs\a.job".
        If Job.Jobpath.StartsWith(AppSettings.MainSettings.ActiveSettingsPath, StringComparison.OrdinalIgnoreCase) Then Job.Jobpath = Job.Jobpath.Substring(Len(AppSettings.MainSettings.ActiveSettingsPath) + 1)
    End Sub

    Private Sub BtnIconOpenFileDialog_OnClick(sender As Object, e As Windows.RoutedEventArgs)
        Dim initDir = Icons.IconFactory.IconsDirectory
        If Not Directory.Exists(initDir) Then Directory.CreateDirectory(initDir)
        Dim iconfile = OpenFileDialog(TxtIcon, initDir, My.Resources.Language.JobWorks_FileFilterImages)
        If Not String.IsNullOrEmpty(iconfile) Then
            Me.Job.Icon = iconfile

            If Not iconfile.StartsWith(initDir, StringComparison.OrdinalIgnoreCase) Then
                'icon is not in the icons directory
                If MessageBox.Show(String.Format(My.Resources.Language.Jobmenu_Msg_CopyIconFile, initDir), My.Resources.Language.Jobmenu_JobIconTitle, MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
                    ' The copy keeps the source file name, and Icon points at the target before
                    ' copying so later branches work on the icons-folder path.
                    Dim targetFile As String = Path.Combine(initDir, Path.GetFileName(iconfile))
                    Me.Job.Icon = targetFile
                    'the file already exists. Ask for overriding
                    If File.Exists(targetFile) Then
                        ' Declining the overwrite keeps the file already in the icons folder as
                        ' the icon, made relative when it lies under the settings folder.
                        If MessageBox.Show(My.Resources.Language.Jobmenu_Msg_IconFileExists, My.Resources.Language.Jobmenu_JobIconTitle, MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.No Then
                            If Not Me.Job.Icon.StartsWith(AppSettings.MainSettings.ActiveSettingsPath, StringComparison.OrdinalIgnoreCase) Then Exit Sub
                            Me.Job.Icon = Me.Job.Icon.Substring(Len(AppSettings.MainSettings.ActiveSettingsPath) + 1)
                            Exit Sub
                        Else
                            ' The existing file is deleted first because File.Copy without the
                            ' overwrite flag fails when the target exists.
                            File.Delete(targetFile)
                        End If
                    End If
                    'file copy
                    Try
                        File.Copy(iconfile, targetFile)
                    Catch ex As Exception
                        'file copy failed
                        Me.Job.Icon = ""
                        MessageBox.Show(ex.Message, My.Resources.Language.Jobmenu_JobIconTitle, MessageBoxButton.OK,
                                        MessageBoxImage.Error)
                    End Try
                End If
            End If
            If Not Me.Job.Icon.StartsWith(AppSettings.MainSettings.ActiveSettingsPath, StringComparison.OrdinalIgnoreCase) Then Exit Sub
            Me.Job.Icon = Me.Job.Icon.Substring(Len(AppSettings.MainSettings.ActiveSettingsPath) + 1)
        End If
    End Sub

    ''' <summary>
    ''' Opens a single-file dialog that requires an existing file, returning its full name or an
    ''' empty string on cancel.
    ''' </summary>
    Private Function OpenFileDialog(txtBox As TextBox, Optional initialDirectory As String = "", Optional filter As String = "All files (*.*)|*.*") As String
        Dim OFD As New Microsoft.Win32.OpenFileDialog()

        If String.IsNullOrEmpty(initialDirectory) Then initialDirectory = AppSettings.MainSettings.ActiveSettingsPath

        With OFD
            .Multiselect = False
            .CheckFileExists = True
            .CheckPathExists = True
            ' With a path already in the box, the dialog starts in that file's folder, resolving
            ' relative text against the active settings folder. If that folder is missing, no
            ' start folder is set. If resolving throws, the given folder is used.
            If (txtBox IsNot Nothing) Then
                If txtBox.Text <> "" Then
                    Try
                        Dim file As String = txtBox.Text
                        If Not Path.IsPathRooted(file) Then
                            file = Path.Combine(AppSettings.MainSettings.ActiveSettingsPath, file)
                        Else
                            file = Path.GetFullPath(file)
                        End If

                        Dim fi As String = Path.GetDirectoryName(file)
                        If Directory.Exists(fi) Then .InitialDirectory = fi
                    Catch ex As Exception
                        .InitialDirectory = initialDirectory
                    End Try
                Else
                    .InitialDirectory = initialDirectory
                End If
            Else
                .InitialDirectory = initialDirectory
            End If
            .Filter = filter
        End With

        Dim result As String = ""

        If OFD.ShowDialog() = True Then
            result = OFD.FileName
        End If
        Return result
    End Function

    ''' <summary>
    ''' Re-enabling first means a job removed while blank does not leave the dialog's tree and OK
    ''' button disabled.
    ''' </summary>
    Private Sub BtnRemove_OnClick(sender As Object, e As Windows.RoutedEventArgs)
        EnableSettingControls()
        Settings.RemoveJob(Job)
    End Sub

    ''' <summary>
    ''' Detaching the handler stops the job from calling back into this menu after it is unloaded.
    ''' </summary>
    Private Sub Jobmenu_Unloaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Unloaded
        If Job IsNot Nothing Then RemoveHandler Job.PropertyChanged, AddressOf Me.PropertyHasChanged
    End Sub
End Class

End Namespace
