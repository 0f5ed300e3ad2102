' Main MDI window: it hosts JobForm children, sends menu and toolbar commands to the active
' JobForm (or, for loading, to the first one), and mirrors the events those forms raise back into
' menu, toolbar and status bar state. Startup runs in a fixed order: the constructor reads
' settings, applies the configured culture, shows the splash screen and localises the menus, and
' then Load resolves the license, restores the recent-file list, can check the database, opens a
' file given on the command line and makes sure a JobForm exists. NewJobForm subscribes each
' JobForm to one shared set of handlers, and JobForm_FormClosed unsubscribes it again. Window
' position, recent files and general options are kept in My.Settings and written back when the
' window closes or after the options dialog.
Imports System.IO
Imports System.Threading
Imports SOLROTIA.FrameWork.Common
Imports QuateTor.Lib

Public Class QuateTorMdi

   ''' <summary>
   ''' Clears the status text 30 seconds after the last non-empty message. It is only created in
   ''' Load, so Message must not receive non-empty text before Load has run.
   ''' </summary>
   Private WithEvents _timerStatusBar As System.Windows.Forms.Timer
   ''' <summary>
   ''' Open JobForms in creation order. Loading a job or log file always targets index 0, the oldest
   ''' form still open, not the active child.
   ''' </summary>
   Private ReadOnly _jobForms As List(Of JobForm)
   ''' <summary>
   ''' Recently used job and log paths, newest first. AddFileToList keeps this list at ten entries,
   ''' and it is copied into My.Settings.LastFiles when the window has closed.
   ''' </summary>
   Private ReadOnly _lastFiles As List(Of String)
   ''' <summary>
   ''' Built once in Load and assigned to every JobForm that NewJobForm creates. Its Sn is the value
   ''' written to QuateTorSettings whenever the license changes.
   ''' </summary>
   Private _license As License

   Public Sub New()
      _jobForms = New List(Of JobForm)
      _lastFiles = New List(Of String)

      ' Must run first so that Options.Environment.General, including the language, is filled
      ' before the culture is chosen below.
      ReadOptions()

      ' An empty or missing language keeps the system culture. Both UI culture and formatting
      ' culture are switched so the resource texts and number or date formats agree.
      If Options.Environment.General.Language IsNot Nothing AndAlso Options.Environment.General.Language.Length > 0 Then
         Dim culture = New System.Globalization.CultureInfo(Options.Environment.General.Language)
         Thread.CurrentThread.CurrentUICulture = culture
         Thread.CurrentThread.CurrentCulture = culture
      End If

      ' The splash screen gets the culture chosen above so it is already localised, and it is
      ' shown before InitializeComponent, which may take a moment.
      SplashScreen.Show(My.Application.Info.Title,
                        My.Resources.Language.QuateTor_Description,
                        My.Application.Info.Version.ToString,
                        My.Application.Info.Copyright,
                        Thread.CurrentThread.CurrentUICulture,
                        Me,
                        False)
      ' Lets the splash screen paint before the constructor blocks in InitializeComponent.
      Application.DoEvents()

      InitializeComponent()

      ' Has to follow InitializeComponent, because the designer code would otherwise overwrite the
      ' localised texts with its defaults.
      MenuLocalisation()

      If Not String.IsNullOrEmpty(My.Settings.Position) Then
         ' A stored position string that can't be applied is ignored, and the designer's start
         ' position stays in effect. Manual is only set once the stored position has actually been
         ' applied.
         Try
            Window.SetPositionAndSize(Me, My.Settings.Position)
            StartPosition = FormStartPosition.Manual
         Catch
         End Try
      End If
   End Sub

   ''' <summary>
   ''' Assigns resource texts under the current UI culture to every menu item, toolbar button and
   ''' search control. Items not named here keep their designer text.
   ''' </summary>
   Private Sub MenuLocalisation()
      tsmFile.Text = My.Resources.Language.QuateTorMDI_Menu_File
      tsmEdit.Text = My.Resources.Language.QuateTorMDI_Menu_Edit
      tsmExecute.Text = My.Resources.Language.QuateTorMDI_Menu_Execute
      tsmTools.Text = My.Resources.Language.QuateTorMDI_Menu_Tools
      tsmWindow.Text = My.Resources.Language.QuateTorMDI_Menu_Windows
      tsmHelp.Text = My.Resources.Language.QuateTorMDI_Menu_Help

      tsmNew.Text = My.Resources.Language.QuateTorMDI_Menu_New

      tsmNew.ToolTipText = My.Resources.Language.QuateTorMDI_Menu_NewT
      tsmOpen.Text = My.Resources.Language.QuateTorMDI_Menu_Open
      tsmOpen.ToolTipText = My.Resources.Language.QuateTorMDI_Menu_OpenT
      tsmSave.Text = My.Resources.Language.QuateTorMDI_Menu_Save
      tsmSave.ToolTipText = My.Resources.Language.QuateTorMDI_Menu_SaveT
      tsmSaveAs.Text = My.Resources.Language.QuateTorMDI_Menu_SaveAs
      tsmSaveAs.ToolTipText = My.Resources.Language.QuateTorMDI_Menu_SaveAsT
      tsmExit.Text = My.Resources.Language.QuateTorMDI_Menu_Exit
      tsmExit.ToolTipText = My.Resources.Language.QuateTorMDI_Menu_ExitT

      tsmRecentFiles.Text = My.Resources.Language.QuateTorMDI_Menu_Copy_RecentFiles
      ' The recent-files menu shows its entries as sub-items, so it gets no tooltip of its own.
      tsmRecentFiles.ToolTipText = ""

      tsmCut.Text = My.Resources.Language.QuateTorMDI_Menu_Cut
      tsmCopy.Text = My.Resources.Language.QuateTorMDI_Menu_Copy
      tsmPaste.Text = My.Resources.Language.QuateTorMDI_Menu_Paste
      tsmDelete.Text = My.Resources.Language.QuateTorMDI_Menu_Delete
      tsmPasteFromFile.Text = My.Resources.Language.QuateTorMDI_Menu_PasteFromFile
      tsmRefresh.Text = My.Resources.Language.QuateTorMDI_Menu_Refresh

      tsmRunWithFileselect.Text = My.Resources.Language.QuateTorMDI_Menu_RunWithFilelist
      tsmRunWithFileselect.ToolTipText = My.Resources.Language.QuateTorMDI_Menu_RunWithFilelistT
      tsmRunWithFolderselect.Text = My.Resources.Language.QuateTorMDI_Menu_RunWithFolderselect
      tsmRunWithFolderselect.ToolTipText = My.Resources.Language.QuateTorMDI_Menu_RunWithFolderselectT
      tsmRunWithManualParameter.Text = My.Resources.Language.QuateTorMDI_Menu_RunWithManualParameter
      tsmRunWithManualParameter.ToolTipText = My.Resources.Language.QuateTorMDI_Menu_RunWithManualParameterT
      tsmOptions.Text = My.Resources.Language.QuateTorMDI_Menu_Options
      tsmRegister.Text = My.Resources.Language.QuateTorMDI_Menu_Register
      tsmLicense.Text = My.Resources.Language.QuateTorMDI_Menu_Licenses
      tsmOpenLogDirectory.Text = My.Resources.Language.QuateTorMDI_Menu_tsmOpenLogDirectory
      tsmShowHelp.Text = My.Resources.Language.QuateTorMDI_Menu_HelpShow
      tsmInfo.Text = My.Resources.Language.QuateTorMDI_Menu_Info

      ' Toolbar buttons reuse the same resource keys as their menu counterparts, so both always
      ' show the same wording.
      tsbNew.Text = My.Resources.Language.QuateTorMDI_Menu_New
      tsbNew.ToolTipText = My.Resources.Language.QuateTorMDI_Menu_NewT
      tsbOpen.Text = My.Resources.Language.QuateTorMDI_Menu_Open
      tsbOpen.ToolTipText = My.Resources.Language.QuateTorMDI_Menu_OpenT
      tsbRun.Text = My.Resources.Language.QuateTorMDI_Menu_Run
      tsbRun.ToolTipText = My.Resources.Language.QuateTorMDI_Menu_RunT
      tsbSave.Text = My.Resources.Language.QuateTorMDI_Menu_Save
      tsbSave.ToolTipText = My.Resources.Language.QuateTorMDI_Menu_SaveT

      tsbRunWithFileselect.Text = My.Resources.Language.QuateTorMDI_Menu_RunWithFilelist
      tsbRunWithFileselect.ToolTipText = My.Resources.Language.QuateTorMDI_Menu_RunWithFilelistT
      tsbRunWithFolderselect.Text = My.Resources.Language.QuateTorMDI_Menu_RunWithFolderselect
      tsbRunWithFolderselect.ToolTipText = My.Resources.Language.QuateTorMDI_Menu_RunWithFolderselectT
      tsbRunWithManualParameter.Text = My.Resources.Language.QuateTorMDI_Menu_RunWithManualParameter
      tsbRunWithManualParameter.ToolTipText = My.Resources.Language.QuateTorMDI_Menu_RunWithManualParameterT
      tsbStop.Text = My.Resources.Language.QuateTorMDI_Menu_Stop
      tsbStop.ToolTipText = My.Resources.Language.QuateTorMDI_Menu_StopT
      tsbPause.Text = My.Resources.Language.QuateTorMDI_Menu_Pause
      tsbPause.ToolTipText = My.Resources.Language.QuateTorMDI_Menu_PauseT
      tsbSingleStep.Text = My.Resources.Language.QuateTorMDI_Menu_SingleStep
      tsbSingleStep.ToolTipText = My.Resources.Language.QuateTorMDI_Menu_SingleStepT

      tstSearch.ToolTipText = My.Resources.Language.QuateTorMDI_Menu_SearchtextT
      tsbFindNext.ToolTipText = My.Resources.Language.QuateTorMDI_Menu_SearchT
      tsbFindNext.Text = My.Resources.Language.QuateTorMDI_Menu_SearchT
      tsbCasesensitive.ToolTipText = My.Resources.Language.QuateTorMDI_Menu_CasesensitiveT
      tsbCasesensitive.Text = My.Resources.Language.QuateTorMDI_Menu_CasesensitiveT
   End Sub

   Private Sub QuateTorMDI_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
      ' License serial stored under this application's id. If none is stored there yet, a serial
      ' kept in My.Settings is moved over and saved, so later starts read it from
      ' QuateTorSettings.
      Dim serial = QuateTorSettings.License(QuateTorSettings.ApplicationId)
      If String.IsNullOrEmpty(serial) AndAlso Not String.IsNullOrEmpty(My.Settings.License) Then
         serial = My.Settings.License
         QuateTorSettings.License(QuateTorSettings.ApplicationId) = serial
         QuateTorSettings.Save()
      End If
      ' The license is built from the application id, a key derived from this computer and the
      ' serial. If the license object reports that it changed the serial, the new Sn is saved
      ' straight away.
      _license = New License(QuateTorSettings.ApplicationId, License.GetKey1ForComputer(True), serial)
      If _license.SnUpdated Then
         QuateTorSettings.License(QuateTorSettings.ApplicationId) = _license.Sn
         QuateTorSettings.Save()
      End If

      ' Created disabled. The Message setter starts it, and TimerStatusBar_Tick stops it again
      ' after 30000 ms, that is 30 seconds.
      _timerStatusBar = New System.Windows.Forms.Timer With {
         .Enabled = False,
         .Interval = 30000
      }

      ' Copies the persisted recent files into the working list in their stored order, so the
      ' newest entry stays at index 0.
      If My.Settings.LastFiles IsNot Nothing AndAlso My.Settings.LastFiles.Count > 0 Then
         Dim fileEnumerator = My.Settings.LastFiles.GetEnumerator

         While fileEnumerator.MoveNext
            _lastFiles.Add(fileEnumerator.Current)
         End While
      End If

      ' Only when enabled in the settings, the database named by the stored server, database and
      ' credentials is checked, or created, before any job is opened.
      If QuateTorSettings.DbCheckOnStart Then
         Options.DbCheckOrCreate(False,
                                 QuateTorSettings.DbServer,
                                 QuateTorSettings.DbDatabase,
                                 QuateTorSettings.DbIntegratedSecurity,
                                 QuateTorSettings.DbUser,
                                 QuateTorSettings.DbPassword)
      End If

      ' Only the first command-line argument is looked at, and only if it names an existing file.
      ' A path that does not exist is ignored silently.
      Dim args = My.Application.CommandLineArgs
      If args.Count > 0 Then
         If File.Exists(args(0)) Then
            If _jobForms.Count = 0 Then
               NewJobForm()
            End If
            ' The extension decides the loader: ".dpslog" in any letter case goes to JobLoadLog,
            ' and every other extension goes to JobLoad.
            If Path.GetExtension(args(0)).Equals(".dpslog", StringComparison.OrdinalIgnoreCase) Then
               ' Datei ist ein SOLROTIALog
               _jobForms(0).JobLoadLog(args(0))
            Else
               ' Datei ist ein SOLROTIAJob
               _jobForms(0).JobLoad(args(0))
            End If
         End If
      End If

      ' Progress values from JobForm_RunState must stay within this 0 to 100 range, or the
      ' progress bar rejects them.
      ToolStripProgressBar1.Maximum = 100
      ToolStripProgressBar1.Minimum = 0
      ToolStrip1.ImageList = ToolStripImageList

      ' Makes sure the window never starts empty. If the command line already created a form, no
      ' second one is added.
      If _jobForms.Count = 0 Then
         NewJobForm()
      End If

      ' Swaps in the renderer below so that long status texts are cut off with an ellipsis.
      StatusStrip1.Renderer = New CustomRenderer()
   End Sub

   ''' <summary>
   ''' Fires whenever the active MDI child changes. Run and save commands are usable only while a
   ''' JobForm is active. The menu variants of the run-with commands are not touched here;
   ''' JobForm_MenuState sets those.
   ''' </summary>
   Private Sub QuateTorMDI_MdiChildActivate(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MdiChildActivate
      If TypeOf ActiveMdiChild Is JobForm Then
         tsbRun.Enabled = True
         tsbRunWithFileselect.Enabled = True
         tsbRunWithFolderselect.Enabled = True
         tsbRunWithManualParameter.Enabled = True
         tsmSave.Enabled = True
         tsbSave.Enabled = True
         tsmSaveAs.Enabled = True
      Else
         tsbRun.Enabled = False
         tsbRunWithFileselect.Enabled = False
         tsbRunWithFolderselect.Enabled = False
         tsbRunWithManualParameter.Enabled = False
         tsmSave.Enabled = False
         tsbSave.Enabled = False
         tsmSaveAs.Enabled = False
      End If
   End Sub

   Private Sub QuateTorMdi_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
      ' Saved during FormClosing, while the window still has its final bounds. The settings file
      ' itself is written in FormClosed.
      My.Settings.Position = Window.GetPositionAndSize(Me)
   End Sub

   Private Sub QuateTorMdi_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed

      My.Settings.LastJobPath = Options.Environment.General.LastJobPath
      ' The working list replaces the stored collection completely, so entries dropped by
      ' AddFileToList also disappear from the settings. If the stored collection is Nothing,
      ' nothing is written.
      If My.Settings.LastFiles IsNot Nothing Then
         If My.Settings.LastFiles.Count > 0 Then
            My.Settings.LastFiles.Clear()
         End If
         My.Settings.LastFiles.AddRange(_lastFiles.ToArray())
      End If
      My.Settings.Save()
   End Sub

   ''' <summary>
   ''' Creates, shows and wires up a JobForm and registers it in _jobForms. Only the first child
   ''' opened into an empty MDI area starts maximised.
   ''' </summary>
   Private Function NewJobForm() As JobForm
      ' Checked before the new form is added, so it is True only when no child window exists yet.
      Dim isFirst = MdiChildren.Count.Equals(0)

      Dim jobForm As New JobForm With {
         .License = _license
      }
      jobForm.Show()
      ' The form is shown first and then attached to this window, so it ends up as an MDI child
      ' inside the client area.
      jobForm.MdiParent = Me
      If isFirst Then
         jobForm.WindowState = FormWindowState.Maximized
      End If
      ' Processes pending messages so the new child is laid out before its events are subscribed
      ' and it is used.
      Application.DoEvents()
      AddHandler jobForm.FormClosed, AddressOf JobForm_FormClosed
      AddHandler jobForm.MenuState, AddressOf JobForm_MenuState
      AddHandler jobForm.Message, AddressOf JobForm_Message
      AddHandler jobForm.RunState, AddressOf JobForm_RunState
      AddHandler jobForm.JobStart, AddressOf JobForm_JobStart
      AddHandler jobForm.JobEnd, AddressOf JobForm_JobEnd
      AddHandler jobForm.LicenseChanged, AddressOf JobForm_LicenseChanged
      ' JobLoaded and JobSaved share one handler, because both just push the job's file to the top
      ' of the recent-files list.
      AddHandler jobForm.JobLoaded, AddressOf JobForm_JobLoadedOrSaved
      AddHandler jobForm.JobSaved, AddressOf JobForm_JobLoadedOrSaved

      _jobForms.Add(jobForm)
      Return jobForm
   End Function

   ''' <summary>
   ''' Reverses every subscription made in NewJobForm, so a closed form raises nothing into this
   ''' window any more, and drops it from _jobForms. The next form then moves to index 0 and becomes
   ''' the load target.
   ''' </summary>
   Private Sub JobForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
      RemoveHandler TryCast(sender, JobForm).FormClosed, AddressOf JobForm_FormClosed
      RemoveHandler TryCast(sender, JobForm).MenuState, AddressOf JobForm_MenuState
      RemoveHandler TryCast(sender, JobForm).Message, AddressOf JobForm_Message
      RemoveHandler TryCast(sender, JobForm).RunState, AddressOf JobForm_RunState
      RemoveHandler TryCast(sender, JobForm).JobStart, AddressOf JobForm_JobStart
      RemoveHandler TryCast(sender, JobForm).JobEnd, AddressOf JobForm_JobEnd
      RemoveHandler TryCast(sender, JobForm).LicenseChanged, AddressOf JobForm_LicenseChanged
      RemoveHandler TryCast(sender, JobForm).JobLoaded, AddressOf JobForm_JobLoadedOrSaved
      RemoveHandler TryCast(sender, JobForm).JobSaved, AddressOf JobForm_JobLoadedOrSaved
      _jobForms.Remove(CType(sender, JobForm))
   End Sub

   ''' <summary>
   ''' A JobForm reports one command at a time. Copy, cut, delete and paste exist only as menu
   ''' items, Run only as a toolbar button, and the three run-with commands are switched in both
   ''' places.
   ''' </summary>
   Private Sub JobForm_MenuState(ByVal sender As Object, ByVal e As MenuStateEventArgs)
      Select Case e.Menu
         Case MenuStateEventArgs.MenuEnum.Copy
            tsmCopy.Enabled = e.Enabled
         Case MenuStateEventArgs.MenuEnum.Cut
            tsmCut.Enabled = e.Enabled
         Case MenuStateEventArgs.MenuEnum.Delete
            tsmDelete.Enabled = e.Enabled
         Case MenuStateEventArgs.MenuEnum.Paste
            tsmPaste.Enabled = e.Enabled
         Case MenuStateEventArgs.MenuEnum.PasteFromFile
            tsmPasteFromFile.Enabled = e.Enabled
         Case MenuStateEventArgs.MenuEnum.Run
            tsbRun.Enabled = e.Enabled
         Case MenuStateEventArgs.MenuEnum.RunWithFileselect
            tsmRunWithFileselect.Enabled = e.Enabled
            tsbRunWithFileselect.Enabled = e.Enabled
         Case MenuStateEventArgs.MenuEnum.RunWithFolderselect
            tsmRunWithFolderselect.Enabled = e.Enabled
            tsbRunWithFolderselect.Enabled = e.Enabled
         Case MenuStateEventArgs.MenuEnum.RunWithManualParameter
            tsmRunWithManualParameter.Enabled = e.Enabled
            tsbRunWithManualParameter.Enabled = e.Enabled
      End Select
   End Sub

   Private Sub JobForm_Message(sender As Object, e As MessageEventArgs)
      ' Goes through the Message property with its default clear timer, so job messages disappear
      ' after 30 seconds.
      Message = e.Message
   End Sub

   ''' <summary>
   ''' Applies the run state reported by a JobForm: stop, pause and single-step availability plus
   ''' the progress bar, whose value must be between 0 and 100.
   ''' </summary>
   Private Sub JobForm_RunState(sender As Object, e As RunStateEventArgs)
      tsbStop.Enabled = e.StopEnable

      ToolStripProgressBar1.Visible = e.ProgressVisible
      ToolStripProgressBar1.Value = e.Progress
      tsbPause.Enabled = e.PauseEnable
      tsbSingleStep.Enabled = e.SingleStepEnable
      ' When pause and single-step are both possible, the job is counted as halted and the pause
      ' button shows image 1, the resume icon. Otherwise it shows image 0. The index is only
      ' assigned when it differs, so the button is not redrawn on every progress update.
      If e.PauseEnable And e.SingleStepEnable Then
         ' Job hat angehalten, sodass Fortsetzen möglich ist
         If Not tsbPause.ImageIndex.Equals(1) Then
            tsbPause.ImageIndex = 1
         End If
      Else
         ' Weitermachen ist nicht möglich
         If Not tsbPause.ImageIndex.Equals(0) Then
            tsbPause.ImageIndex = 0
         End If
      End If
   End Sub

   Private Sub JobForm_JobStart(sender As Object, e As JobStartEventArgs)
      ' Immer nach vorne
      If Options.Environment.General.TopMost Then
         TopMost = True
         e.TopMost = True
      End If
   End Sub

   Private Sub JobForm_JobEnd(sender As Object, e As EventArgs)
      ' Immer nach vorne
      If Options.Environment.General.TopMost Then
         ' Undoes only the window's own TopMost. The e.TopMost value set in JobForm_JobStart is
         ' not reset here.
         TopMost = False
      End If
   End Sub

   Private Sub JobForm_LicenseChanged(sender As Object, e As EventArgs)
      ' A JobForm has changed the license it was given, so the current Sn of _license is saved.
      QuateTorSettings.License(QuateTorSettings.ApplicationId) = _license.Sn
      QuateTorSettings.Save()
   End Sub

   Private Sub JobForm_JobLoadedOrSaved(sender As Object, e As JobFileEventArgs)
      AddFileToList(e.File)
   End Sub

   ''' <summary>
   ''' Moves a path to the front of the recent-files list. Example: with [a, b, c], adding "B"
   ''' removes "b" regardless of case and gives [B, a, c]. A new path added to a full list of ten
   ''' first drops index 9, so the list stays at ten. Null or empty paths are ignored.
   ''' </summary>
   Private Sub AddFileToList(ByVal file As String)
      If String.IsNullOrEmpty(file) Then
         Exit Sub
      End If
      If _lastFiles.Contains(file, StringComparer.OrdinalIgnoreCase) Then
         ' RemoveAll, not Remove, so that every copy differing only in case is dropped before the
         ' path is put back at the front.
         _lastFiles.RemoveAll(Function(f) String.Equals(f, file, StringComparison.OrdinalIgnoreCase))
         _lastFiles.Insert(0, file)
      Else
         If _lastFiles.Count >= 10 Then
            _lastFiles.RemoveAt(9)
         End If
         _lastFiles.Insert(0, file)
      End If
   End Sub

   ''' <summary>
   ''' Shared handler for most menu items and toolbar buttons. Select Case True runs the first Case
   ''' whose expression is True, and a comma-separated Case matches if any of its conditions holds.
   ''' </summary>
   Private Sub Menü_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsbNew.Click,
                                                                                tsmNew.Click,
                                                                                tsbOpen.Click,
                                                                                tsmOpen.Click,
                                                                                tsbSave.Click,
                                                                                tsmSave.Click,
                                                                                tsmSaveAs.Click,
                                                                                tsbRun.Click,
                                                                                tsmRunWithFileselect.Click,
                                                                                tsmRunWithFolderselect.Click,
                                                                                tsmRunWithManualParameter.Click,
                                                                                tsbRunWithFileselect.Click,
                                                                                tsbRunWithFolderselect.Click,
                                                                                tsbRunWithManualParameter.Click,
                                                                                tsbStop.Click,
                                                                                tsmStop.Click,
                                                                                tsmExit.Click,
                                                                                tsmOptions.Click,
                                                                                tsmRegister.Click,
                                                                                tsmShowHelp.Click,
                                                                                tsmInfo.Click,
                                                                                tsmCopy.Click,
                                                                                tsmCut.Click,
                                                                                tsmPaste.Click,
                                                                                tsmDelete.Click,
                                                                                tsmPasteFromFile.Click,
                                                                                tsmRefresh.Click,
                                                                                tsmCascade.Click,
                                                                                tsmTileVertical.Click,
                                                                                tsmTileHorizontal.Click
      Select Case True
         Case sender Is tsbNew, sender Is tsmNew
            ' A new job is always created in the first JobForm, not in the active one. If every
            ' child has been closed, a JobForm is created first.
            If _jobForms.Count.Equals(0) Then
               NewJobForm()
            End If
            _jobForms(0).JobNew(JobForm.JobOriginEnum.File)
         Case sender Is tsbOpen, sender Is tsmOpen
            Dim ofd As New OpenFileDialog With {
               .DefaultExt = "dpsjob",
               .Filter = My.Resources.Language.Global_Filter_Jobfile,
               .CheckFileExists = True,
               .Multiselect = False,
               .InitialDirectory = Options.Environment.General.LastJobPath
            }
            If ofd.ShowDialog = DialogResult.OK Then
               ' Looks for an open form that already holds the chosen file, comparing lower-cased
               ' paths. Only the first match counts.
               For Each JF In _jobForms
                  ' Job bereits offen
                  ' Fenster so lange bringen, ob Datei gleich
                  If JF.Job IsNot Nothing AndAlso JF.Job.JobFile.ToLower = ofd.FileName.ToLower Then
                     JF.BringToFront()
                     ' If that form's job can still be saved directly, the user is asked first.
                     ' Answering No leaves the whole handler without loading anything.
                     If JF.JobSaveEnabled Then
                        ' Job bereits geladen und kann unverändert Speichern
                        If MsgBox(My.Resources.Language.QuateTorMDI_Menu_Click_AlreadyLoaded, vbYesNo + vbQuestion + vbDefaultButton2, My.Resources.Language.QuateTorMDI_Menu_Click_Load) = MsgBoxResult.No Then
                           ' Nicht komplett neu Laden
                           Exit Sub
                        End If
                     End If
                     ' Job als neu Laden und das Speichern nur über Speichern unter ermöglichen
                     JF.JobSaveEnabled = False
                     Exit For
                  End If
               Next
               ' The chosen folder is remembered as the next start folder and is written to
               ' My.Settings when the window closes.
               Options.Environment.General.LastJobPath = Path.GetDirectoryName(ofd.FileName)
               If _jobForms.Count.Equals(0) Then
                  NewJobForm()
               End If
               ' The file is loaded into _jobForms(0), even when the matching form found above is
               ' a different one.
               Select Case Path.GetExtension(ofd.FileName).ToLower
                  Case ".dpslog"
                     _jobForms(0).JobLoadLog(ofd.FileName)
                  Case Else
                     _jobForms(0).JobLoad(ofd.FileName)
               End Select
            End If
            ofd = Nothing
         Case sender Is tsbSave, sender Is tsmSave, sender Is tsmSaveAs
            Dim JF = TryCast(ActiveMdiChild, JobForm)
            If JF IsNot Nothing Then
               ' Save and Save As share one call, and the first argument is True only for the Save
               ' As menu item.
               JF.JobSave(sender Is tsmSaveAs, False)
            End If
         Case sender Is tsbRun
            Dim JF = TryCast(ActiveMdiChild, JobForm)
            If JF IsNot Nothing Then
               With JF
                  ' Before each run, the global timeout and tracking options are copied onto the
                  ' active form. The runner is then built from the job's SaveOptions, attached to
                  ' the form, the log is cleared, and only then is Run called. The four run
                  ' commands differ only in the JobRunType they pass.
                  JF.JobRunGlobalTimeout = Options.Environment.General.GlobalTimeout
                  JF.JobRunTracking = Options.Environment.General.JobRunTracking
                  Dim NJE = New JobRunner(JobRunner.JobRunType.Start, JF.Job.SaveOptions)
                  JF.JobRunner = NJE
                  JF.LogClear()
                  NJE.Run()
               End With
            End If
         Case sender Is tsmRunWithFileselect OrElse sender Is tsbRunWithFileselect
            Dim JF = TryCast(ActiveMdiChild, JobForm)
            If JF IsNot Nothing Then
               With JF
                  JF.JobRunGlobalTimeout = Options.Environment.General.GlobalTimeout
                  JF.JobRunTracking = Options.Environment.General.JobRunTracking
                  Dim NJE = New JobRunner(JobRunner.JobRunType.Filelist, JF.Job.SaveOptions)
                  JF.JobRunner = NJE
                  JF.LogClear()
                  NJE.Run()
               End With
            End If
         Case sender Is tsmRunWithFolderselect OrElse sender Is tsbRunWithFolderselect
            Dim JF = TryCast(ActiveMdiChild, JobForm)
            If JF IsNot Nothing Then
               With JF
                  JF.JobRunGlobalTimeout = Options.Environment.General.GlobalTimeout
                  JF.JobRunTracking = Options.Environment.General.JobRunTracking
                  Dim NJE = New JobRunner(JobRunner.JobRunType.Folder, JF.Job.SaveOptions)
                  JF.JobRunner = NJE
                  JF.LogClear()
                  NJE.Run()
               End With
            End If
         Case sender Is tsmRunWithManualParameter OrElse sender Is tsbRunWithManualParameter
            Dim JF = TryCast(ActiveMdiChild, JobForm)
            If JF IsNot Nothing Then
               With JF
                  JF.JobRunGlobalTimeout = Options.Environment.General.GlobalTimeout
                  JF.JobRunTracking = Options.Environment.General.JobRunTracking
                  Dim NJE = New JobRunner(JobRunner.JobRunType.Manual, JF.Job.SaveOptions)
                  JF.JobRunner = NJE
                  JF.LogClear()
                  NJE.Run()
               End With
            End If
         Case sender Is tsbStop OrElse sender Is tsmStop
            Dim JF = TryCast(ActiveMdiChild, JobForm)
            If JF IsNot Nothing Then
               ' Stops the job of the active child. Other JobForms keep running.
               JF.JobStop(True)
            End If
         Case sender Is tsmExit
            Close()
         Case sender Is tsmOptions
            Dim FO As New FormOptionen
            Dim DR = FO.ShowDialog(Me)
            ' Options are only written back to My.Settings when the dialog closes with OK.
            If DR <> DialogResult.OK Then
               Exit Sub
            End If
            WriteOptions()
         Case sender Is tsmRegister
            ' Register returns True only for a successful new registration, and only then is the
            ' new Sn stored.
            If _license.Register(Thread.CurrentThread.CurrentCulture, Me) Then
               ' Neu registriert
               QuateTorSettings.License(QuateTorSettings.ApplicationId) = _license.Sn
               QuateTorSettings.Save()
            End If
         Case sender Is tsmInfo
            About.Show(My.Application.Info.Title,
                       My.Resources.Language.QuateTor_Description,
                       My.Application.Info.Version.ToString,
                       My.Application.Info.Copyright,
                       My.Application.Info.ProductName,
                       My.Application.Info.Trademark,
                       String.Empty,
                       _license,
                       Thread.CurrentThread.CurrentCulture,
                       Me)
            ' Once About.Show returns, a non-empty Sn that differs from the stored one is saved,
            ' so a license change made from the About dialog is kept.
            If Not String.IsNullOrEmpty(_license.Sn) AndAlso
               Not QuateTorSettings.License(QuateTorSettings.ApplicationId).Equals(_license.Sn) Then
               QuateTorSettings.License(QuateTorSettings.ApplicationId) = _license.Sn
               QuateTorSettings.Save()
            End If
         Case sender Is tsmShowHelp
            ' Looks for Manual.pdf in the application's folder and opens it with the program
            ' associated with PDF files. If the file is missing, nothing happens.
            Dim File As New FileInfo(Path.Combine(My.Application.Info.DirectoryPath, "Manual.pdf"))
            If File.Exists Then
               Process.Start(File.FullName)
            End If
         ' Editing commands only act on an active JobForm. With no JobForm active, the click is
         ' ignored.
         Case sender Is tsmCopy, sender Is tsmCut, sender Is tsmPaste, sender Is tsmDelete, sender Is tsmPasteFromFile, sender Is tsmRefresh
            Dim JF = TryCast(ActiveMdiChild, JobForm)
            If JF IsNot Nothing Then
               Select Case True
                  Case sender Is tsmCopy
                     JF.EditCopy()
                  Case sender Is tsmCut
                     JF.EditCut()
                  Case sender Is tsmDelete
                     JF.EditDelete()
                  Case sender Is tsmPaste
                     JF.EditPaste()
                  Case sender Is tsmPasteFromFile
                     JF.EditPasteFromFile()
                  Case sender Is tsmRefresh
                     JF.RefreshJob()
               End Select
            End If
         Case sender Is tsmCascade
            LayoutMdi(MdiLayout.Cascade)
         Case sender Is tsmTileVertical
            LayoutMdi(MdiLayout.TileVertical)
         Case sender Is tsmTileHorizontal
            LayoutMdi(MdiLayout.TileHorizontal)
      End Select
   End Sub

   Private Sub tsmLicense_Click(sender As Object, e As EventArgs) Handles tsmLicense.Click
      Dim FO As New FormLicense
      FO.ShowDialog(Me)
   End Sub

   Private Sub tsmOpenLogDirectory_Click(sender As Object, e As EventArgs) Handles tsmOpenLogDirectory.Click
      ' Shared log folder under the common application data folder. The path is quoted so that
      ' folder names containing spaces reach explorer.exe as a single argument.
      Dim logDirectory = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SOLROTIA Software", "QuateTor", "Log")
      Call Shell("explorer.exe """ & logDirectory & """", AppWinStyle.NormalFocus)
   End Sub

   Private Sub tsbFindNext_Click(sender As Object, e As EventArgs) Handles tsbFindNext.Click
      ' A Static local keeps its value between clicks, so the handler can tell a new search from a
      ' repeated one.
      Static clickedText As String = ""

      If Not String.IsNullOrEmpty(tstSearch.Text) Then
         Dim JF = TryCast(ActiveMdiChild, JobForm)
         If JF Is Nothing Then
            Exit Sub
         End If
         ' Example: the first click with "abc" calls JobSearch("abc"). Another click with the same
         ' text calls JobSearch("") to continue that search. Changing the text to "abd" starts
         ' over with JobSearch("abd"). Toggling case sensitivity alone doesn't start a new search.
         ' The comparison is case-sensitive.
         If clickedText.Equals(tstSearch.Text) Then
            JF.JobSearch("", tsbCasesensitive.Checked)
         Else
            clickedText = tstSearch.Text
            JF.JobSearch(tstSearch.Text, tsbCasesensitive.Checked)
         End If
      End If
   End Sub

   Private Sub tstSearch_TextChanged(sender As Object, e As EventArgs) Handles tstSearch.TextChanged
      ' Keeps Find Next unusable while the search box is empty, which the Enter and F3 shortcuts
      ' rely on.
      tsbFindNext.Enabled = Not String.IsNullOrEmpty(tstSearch.Text)
   End Sub

   Private Sub tstSreach_KeyDown(sender As Object, e As KeyEventArgs) Handles tstSearch.KeyDown
      ' Enter in the search box runs Find Next. Suppressing the key stops the box from beeping or
      ' handling Enter itself.
      If e.KeyData = Keys.Enter AndAlso tsbFindNext.Enabled Then
         e.SuppressKeyPress = True
         e.Handled = True
         tsbFindNext.PerformClick()
      End If
   End Sub

   Private Sub QuateTorMdi_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
      ' F3 is always consumed, but it only searches while Find Next is enabled, that is, while the
      ' search box holds text.
      If e.KeyData = Keys.F3 Then
         e.SuppressKeyPress = True
         e.Handled = True
         If tsbFindNext.Enabled Then
            tsbFindNext.PerformClick()
         End If
      End If

   End Sub

   Private Sub tsbPause_Click(sender As Object, e As EventArgs) Handles tsbPause.Click, tsmPause.Click
      Dim JF = TryCast(ActiveMdiChild, JobForm)
      If JF IsNot Nothing Then
         ' The toolbar button and the menu item both pause or resume only the active JobForm.
         JF.JobPause()
      End If
   End Sub

   Private Sub tsbSingleStep_Click(sender As Object, e As EventArgs) Handles tsbSingleStep.Click, tsmSingleStep.Click
      Dim JF = TryCast(ActiveMdiChild, JobForm)
      If JF IsNot Nothing Then
         JF.JobSingleStep()
      End If
   End Sub

   ''' <summary>
   ''' Before the Edit menu opens, its items are refreshed. With a JobForm active, EditMenu handles
   ''' this. Otherwise the five editing commands are disabled. Refresh is left as it is.
   ''' </summary>
   Private Sub tsmBearbeiten_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles tsmEdit.DropDownOpening
      Dim JF = TryCast(ActiveMdiChild, JobForm)
      If JF IsNot Nothing Then
         JF.EditMenu(False)
      Else
         tsmCut.Enabled = False
         tsmCopy.Enabled = False
         tsmPaste.Enabled = False
         tsmDelete.Enabled = False
         tsmPasteFromFile.Enabled = False
      End If
   End Sub

   Private Sub tsmLastUsedFiles_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles tsmRecentFiles.DropDownOpening
      ' Rebuilds the submenu on every opening. The placeholder item is hidden, and all other items
      ' are collected first, because removing items while enumerating DropDownItems is not
      ' allowed.
      tsmLastUsedFilesDummy.Visible = False
      Dim itemsToRemove As New List(Of ToolStripItem)
      For Each TSI As ToolStripItem In tsmRecentFiles.DropDownItems
         If TSI IsNot tsmLastUsedFilesDummy Then
            itemsToRemove.Add(TSI)
            ' The click handler is detached from each old item before it is dropped, so no handler
            ' stays attached to a discarded item.
            RemoveHandler TSI.Click, AddressOf tsiLastUsedFile_Click
         End If
      Next
      For Each TSI In itemsToRemove
         tsmRecentFiles.DropDownItems.Remove(TSI)
      Next
      Dim i = 0
      For Each FS In _lastFiles
         i += 1
         ' Entries are numbered from 1 in list order, for example "1  C:\jobs\a.dpsjob", and the
         ' full path goes into Tag for tsiLastUsedFile_Click.
         Dim TSI = tsmRecentFiles.DropDownItems.Add(i.ToString & "  " & FS)
         TSI.Tag = FS
         AddHandler TSI.Click, AddressOf tsiLastUsedFile_Click
      Next
   End Sub

   Private Sub tsmLastUsedFiles_DropDownClosed(ByVal sender As Object, ByVal e As EventArgs) Handles tsmRecentFiles.DropDownClosed
      ' The placeholder only comes back when there are no recent files, so an empty submenu still
      ' shows something the next time it opens.
      If _lastFiles.Count = 0 Then
         tsmLastUsedFilesDummy.Visible = True
      End If
   End Sub


   ''' <summary>
   ''' Opens a recent file with the same steps as the Open command: an open copy is brought to
   ''' front, the user may cancel a reload, and the file is loaded into _jobForms(0).
   ''' </summary>
   Private Sub tsiLastUsedFile_Click(ByVal sender As Object, ByVal e As EventArgs)
      Dim file As String = CStr(TryCast(sender, ToolStripItem).Tag)
      For Each JF In _jobForms
         ' Job bereits offen
         ' Fenster so lange bringen, ob Datei gleich
         If JF.Job IsNot Nothing AndAlso JF.Job.JobFile.ToLower = file.ToLower Then
            JF.BringToFront()
            If JF.JobSaveEnabled Then
               ' Job bereits geladen und kann unverändert Speichern
               If MsgBox(My.Resources.Language.QuateTorMDI_Menu_Click_AlreadyLoaded, vbYesNo + vbQuestion + vbDefaultButton2, My.Resources.Language.QuateTorMDI_Menu_Click_Load) = MsgBoxResult.No Then
                  ' Nicht komplett neu Laden
                  Exit Sub
               End If
            End If
            ' Job als neu Laden und das Speichern nur über Speichern unter ermöglichen
            JF.JobSaveEnabled = False
            Exit For
         End If
      Next
      ' A path that no longer exists is still passed on to JobLoad or JobLoadLog, because nothing
      ' here checks that the file exists.
      Options.Environment.General.LastJobPath = Path.GetDirectoryName(file)
      If _jobForms.Count.Equals(0) Then
         NewJobForm()
      End If
      Select Case Path.GetExtension(file).ToLower
         Case ".dpslog"
            _jobForms(0).JobLoadLog(file)
         Case Else
            _jobForms(0).JobLoad(file)
      End Select
   End Sub

   '=====================================================================================
   ' 
   ' Statusbar
   ' 
   '=====================================================================================
   Public Property Message(Optional ByVal withClearTimer As Boolean = True) As String
      Get
         Return ToolStripStatusLabel1.Text
      End Get
      Set(value As String)
         ' Only the first line of a multi-line text is shown, followed by a return marker. For
         ' example, "Error" + vbCrLf + "Details" is shown as "Error ↲". Only CR LF pairs count as
         ' line breaks.
         If value.Contains(vbCrLf) Then
            value = Split(value, vbCrLf)(0) & " ↲"
         End If
         ToolStripStatusLabel1.Text = value
         ' For a non-empty text with withClearTimer True, the timer is stopped and started again,
         ' so the 30-second countdown starts over with each new message. An empty text never
         ' starts the timer.
         If value <> String.Empty And withClearTimer Then
            _timerStatusBar.Stop()
            _timerStatusBar.Start()
         End If
      End Set
   End Property

   Private Sub TimerStatusBar_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles _timerStatusBar.Tick
      ' The timer is disabled first, and the empty message assigned next doesn't restart it, so
      ' each message is cleared once.
      _timerStatusBar.Enabled = False
      Message = ""
   End Sub

   '=====================================================================================
   ' 
   ' Service Options
   ' 
   '=====================================================================================
   Private Sub ReadOptions()
      ' Upgrade brings settings saved by an earlier installation into the current settings store.
      ' Resetting the flag means this happens only once.
      If My.Settings.UpdateRequired Then
         My.Settings.Upgrade()
         My.Settings.UpdateRequired = False
      End If
      Options.Environment.General.TopMost = My.Settings.TopMost
      Options.Environment.General.LastJobPath = My.Settings.LastJobPath
      ' Copies each persisted general option into the shared Options object, which the run
      ' commands and the options dialog read from.
      Options.Environment.General.JobRunTracking = My.Settings.JobLaufVerfolgung
      Options.Environment.General.GlobalTimeout = My.Settings.GlobalTimeout
      Options.Environment.General.Language = My.Settings.Language

      ' Moves variables from My.Settings into QuateTorSettings. Variablen holds pairs, a name at
      ' even indexes and its value at the following odd index. Example: {"A", "1", "B", ""} sets A
      ' to "1" only if A is still empty there, and skips B because its value is blank.
      Try
         If My.Settings.Variablen IsNot Nothing AndAlso
            My.Settings.Variablen.Count > 0 Then
            For i = 0 To My.Settings.Variablen.Count - 1 Step 2
               Dim VarName = My.Settings.Variablen.Item(i)
               Dim vardata = My.Settings.Variablen.Item(i + 1)
               If vardata.Trim.Length > 0 AndAlso
                  VarName.Trim.Length > 0 AndAlso
                  QuateTorSettings.Variable(VarName).Length = 0 Then
                  QuateTorSettings.Variable(VarName) = vardata
               End If
            Next
            ' The old collection is cleared and both stores are saved, so the move happens only
            ' once. Any exception is swallowed, startup continues, and if it happens before this
            ' point the collection stays uncleared.
            My.Settings.Variablen.Clear()
            My.Settings.Save()
            QuateTorSettings.Save()
         End If
      Catch ex As Exception
      End Try
   End Sub

   ''' <summary>
   ''' Reverse of the option part of ReadOptions: copies the current Options values back into
   ''' My.Settings and saves them straight away.
   ''' </summary>
   Private Sub WriteOptions()
      My.Settings.TopMost = Options.Environment.General.TopMost
      My.Settings.LastJobPath = Options.Environment.General.LastJobPath
      My.Settings.JobLaufVerfolgung = Options.Environment.General.JobRunTracking
      My.Settings.GlobalTimeout = Options.Environment.General.GlobalTimeout
      My.Settings.Language = Options.Environment.General.Language
      My.Settings.Save()
   End Sub

   ''' <summary>
   ''' Renders status labels itself with an ellipsis, so long messages are cut off visibly instead
   ''' of being clipped. All other items use the default professional rendering.
   ''' </summary>
   Public Class CustomRenderer
      Inherits ToolStripProfessionalRenderer

      Protected Overrides Sub OnRenderItemText(ByVal e As ToolStripItemTextRenderEventArgs)
         If TypeOf e.Item Is ToolStripStatusLabel Then
            ' The background is transparent, so only the text is drawn over what the renderer has
            ' already painted. EndEllipsis is added to the item's own text format flags.
            TextRenderer.DrawText(e.Graphics, e.Text, e.TextFont, e.TextRectangle,
                                  e.TextColor, Color.Transparent, e.TextFormat Or TextFormatFlags.EndEllipsis)
         Else
            MyBase.OnRenderItemText(e)
         End If
      End Sub
   End Class

End Class
