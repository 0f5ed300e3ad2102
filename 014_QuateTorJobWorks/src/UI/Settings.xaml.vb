' A settings window that edits the add-in's job list and which jobs run on new, open, save and
' save-as events for part, assembly and drawing documents. The tree on the left holds the shared
' Jobs collection, then a trailing "add" hyperlink, then three new event job sets seeded from the
' add-in's current ones. The selected tree item decides what the right pane shows: the general
' menu, a Jobmenu for a job, or the shared EventMenu. Job edits go straight into the shared
' collection. PerformOk validates, saves, reloads if the settings path moved, and hands the event
' sets to the add-in. Any other close reloads the jobs from disk.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Documents
Imports System.Windows.Interop
Imports QuateTor.JobWorks.AppSettings
Imports QuateTor.JobWorks.Events
Imports QuateTor.JobWorks.Extensions
Imports QuateTor.JobWorks.Jobs
Imports QuateTor.JobWorks.My.Resources
Imports Path = System.IO.Path
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Namespace UI
Public Class Settings

    Private ReadOnly _settingsVm As New ViewModels.SettingsViewModel
    ''' <summary>
    ''' The general menu shares _settingsVm as its DataContext, and PerformOk later reads its
    ''' PasswordOk, HasErrors and Password.
    ''' </summary>
    Private ReadOnly _general As New GeneralMenu(Me) With {.DataContext = _settingsVm}
    Private ReadOnly _events As New EventMenu
    ''' <summary>
    ''' These are separate objects from the add-in's own sets, and the add-in only receives them in
    ''' PerformOk.
    ''' </summary>
    Private ReadOnly _assemblyEvents As AssemblyDocumenEventJobs
    Private ReadOnly _drawingEvents As DrawingDocumenEventJobs
    Private ReadOnly _partEvents As PartDocumenEventJobs
    Private ReadOnly _jobs As Jobs.Jobs
    ''' <summary>
    ''' Kept as the last item of TviJobs, so NewJob removes it and then adds it again after the new
    ''' job.
    ''' </summary>
    Private WithEvents _linkNew As New Hyperlink(New Run(My.Resources.Language.SettingsDialog_AddCommand))
    Private ReadOnly Property SwAddin As SwAddin
    ''' <summary>
    ''' Set only by PerformOk; the Closing handler reads it to decide whether to reload.
    ''' </summary>
    Private Property OkButton As Boolean = False
    Private Property OldJobCount As Integer = 0
    Private Property NewJobCount As Integer = 0

    Public Sub New(addin As SwAddin, jobs As Jobs.Jobs)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        _SwAddin = addin

        _jobs = jobs

        OldJobCount = jobs.Count

        For Each j In jobs
            TviJobs.Items.Add(j)
        Next
        TviJobs.Items.Add(_linkNew)

        _assemblyEvents = New AssemblyDocumenEventJobs(addin.IoService) With {
                .NewDocumentJob = addin.AssemblyEventJobs.NewDocumentJob,
                .OpenDocumentJob = addin.AssemblyEventJobs.OpenDocumentJob,
                .SaveDocumentJob = addin.AssemblyEventJobs.SaveDocumentJob,
                .SaveDocumentAsJob = addin.AssemblyEventJobs.SaveDocumentAsJob
            }
        _drawingEvents = New DrawingDocumenEventJobs(addin.IoService) With {
                .NewDocumentJob = addin.DrawingEventJobs.NewDocumentJob,
                .OpenDocumentJob = addin.DrawingEventJobs.OpenDocumentJob,
                .SaveDocumentJob = addin.DrawingEventJobs.SaveDocumentJob,
                .SaveDocumentAsJob = addin.DrawingEventJobs.SaveDocumentAsJob
            }
        _partEvents = New PartDocumenEventJobs(addin.IoService) With {
                .NewDocumentJob = addin.PartEventJobs.NewDocumentJob,
                .OpenDocumentJob = addin.PartEventJobs.OpenDocumentJob,
                .SaveDocumentJob = addin.PartEventJobs.SaveDocumentJob,
                .SaveDocumentAsJob = addin.PartEventJobs.SaveDocumentAsJob
            }

        TviEvents.Items.Add(_partEvents)
        TviEvents.Items.Add(_assemblyEvents)
        TviEvents.Items.Add(_drawingEvents)

        'Allgemeines Aussehen müssen wir dem Benutzer anbieten
        MenuContent.Content = _general
    End Sub

    Private Sub NewJob(sender As Object, e As RoutedEventArgs) Handles _linkNew.Click

        ' In limited mode at most two jobs are allowed: with two jobs, Count >= 2 is true and the
        ' third is refused.
        If AppSettings.MainSettings.FunctionsMode = MainSettings.FunctionsModeEnum.LimitedFunctions AndAlso _jobs.Count >= 2 Then
            MessageBox.Show(My.Resources.Language.SettingsDialog_TestversionHint)
            Exit Sub
        End If

        ' Die Hyperlinkzeile muss immer die letzte Zeile sein
        TviJobs.Items.Remove(_linkNew)
        ' The new job joins the shared collection at once, so it is kept only if PerformOk saves
        ' it.
        Dim newitem As New JobItem("", My.Resources.Language.SettingsDialog_NewJob, "", "")
        _jobs.Add(newitem)

        TviJobs.Items.Add(newitem)

        MenuContent.Content = New Jobmenu(newitem, Me)


        TviJobs.Items.Add(_linkNew)

        NewJobCount = _jobs.Count

    End Sub

    Friend Sub RemoveJob(job As Object)
        TviJobs.Items.Remove(job)
        ' DirectCast throws for anything that is not a JobItem, and MiRemove_OnClick checks the
        ' type before calling. The pane is cleared because it may still show the removed job's
        ' editor.
        _jobs.Remove(DirectCast(job, JobItem))
        MenuContent.Content = Nothing
        NewJobCount = _jobs.Count
    End Sub

    Friend Sub RefreshJobs()
        ' Re-reads the items so changed job properties show in the tree.
        TviJobs.Items.Refresh()
    End Sub


    Private Sub MiRemove_OnClick(sender As Object, e As RoutedEventArgs)

        If MenuTree.SelectedItem.GetType Is GetType(JobItem) Then
            RemoveJob(MenuTree.SelectedItem)
        End If

    End Sub

    'Allgemeine Einstellungen anzeigen

    Private Sub TviGeneral_OnSelected(sender As Object, e As RoutedEventArgs)

        MenuContent.Content = _general

    End Sub


    Private Sub BtnOK_OnClick(sender As Object, e As RoutedEventArgs)
        PerformOk()
    End Sub

    Public Function PerformOk() As Boolean
        ' Returns False and leaves the window open, with nothing saved, if the password check
        ' fails or the general menu has errors.
        If Not _general.PasswordOk OrElse _general.HasErrors Then Return False
        _settingsVm.Password = _general.Password
        _settingsVm.ApplyChanges()
        _jobs.Save()


        _assemblyEvents.Save()
        _drawingEvents.Save()
        _partEvents.Save()

        'Den pfad neu initiieren
        If Not _jobs.Path.Equals(MainSettings.ActiveSettingsPath) Then
            _jobs.Path = MainSettings.ActiveSettingsPath
            _jobs.Load()

            EventJobsSettings.Load(MainSettings.ActiveSettingsPath)
            _assemblyEvents.Load()
            _partEvents.Load()
            _drawingEvents.Load()
            _jobs.OnJobsChanged()

        End If

        ' Handing over the dialog's sets replaces the add-in's sets only on OK.
        Me.SwAddin.AssemblyEventJobs = _assemblyEvents
        Me.SwAddin.DrawingEventJobs = _drawingEvents
        Me.SwAddin.PartEventJobs = _partEvents
        OkButton = True
        MessageBox.Show(My.Resources.Language.SettingsDialog_ChangesRestartInformation, My.Resources.Language.SettingsDialog_ChangesRestartInformationCaption, MessageBoxButton.OK, MessageBoxImage.Information)

        Me.Close()
        Return True

    End Function

    Private Sub BtnCancel_OnClick(sender As Object, e As RoutedEventArgs)

        Me.Close()


    End Sub

    Private Sub MenuTree_OnSelectedItemChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Object))

        ' A cleared selection changes nothing.
        If sender.SelectedItem Is Nothing Then
        ElseIf sender.SelectedItem.GetType Is GetType(JobItem) Then

            MiRemove.Visibility = Visibility.Visible
            ' Each job gets a fresh Jobmenu, while all three event sets reuse the single _events
            ' menu with its DataContext switched.
            MenuContent.Content = New Jobmenu(sender.SelectedItem, Me)
        ElseIf sender.SelectedItem.GetType.IsSubclassOf(GetType(EventJobs)) Then
            MiRemove.Visibility = Visibility.Collapsed
            _events.DataContext = sender.SelectedItem
            MenuContent.Content = _events
        Else

            MiRemove.Visibility = Visibility.Collapsed
        End If


    End Sub

    Private Sub TviJobs_OnPreviewMouseRightButtonDown(sender As Object, e As Input.MouseButtonEventArgs)

        ' A right-click on a Run, such as the add hyperlink's text, hides the context menu, so the
        ' link can never be offered for removal.
        If e.Source.GetType() Is GetType(Run) Then
            TviJobsContext.Visibility = Visibility.Collapsed
            Exit Sub
        Else
            TviJobsContext.Visibility = Visibility.Visible
        End If

        ' A right-click does not select a tree item by itself. Focusing the TreeViewItem under the
        ' mouse selects it, so MiRemove acts on the clicked job.
        Dim branchTvi = VisualUpwardSearch(TryCast(e.OriginalSource, DependencyObject))
        If branchTvi IsNot Nothing Then
            branchTvi.Focus()
            e.Handled = True
        End If
    End Sub

    Private Function VisualUpwardSearch(source As DependencyObject) As TreeViewItem
        ' Walks visual parents until the first TreeViewItem, or returns Nothing at the top.
        While source IsNot Nothing AndAlso Not TypeOf source Is TreeViewItem
            source = VisualTreeHelper.GetParent(source)
        End While
        Return TryCast(source, TreeViewItem)
    End Function

    'Beim Abbrechen werden die Jobs vom Datenträger geladen und verwerfen so die Änderungen
    Private Sub Settings_OnClosing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Closing fires for every way of closing, including the title bar button, so only a
        ' successful PerformOk keeps the edited jobs.
        If Not OkButton Then _jobs.Load()
    End Sub

    Private Sub Settings_SourceInitialized(sender As Object, e As EventArgs) Handles Me.SourceInitialized
        ' These run in SourceInitialized because the window handle they need exists from that
        ' point on.
        Me.HideMinimizeAndMaximizeButtons
        Me.HideIcon

    End Sub

End Class


End Namespace
