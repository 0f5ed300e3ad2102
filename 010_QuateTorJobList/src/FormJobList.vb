' Shows one user's job list in a filter grid, edits the selected rows in a parameter grid, and
' sends selected jobs to the QuateTor server; a second tab lists outstanding and completed server
' jobs. The constructor sets the culture and reads the user from the first command-line argument,
' and Load then checks configuration, license, user, program path and database before filling the
' job grid. The shared state is User, _license and the pending edits in ParameterGrid1, which most
' actions commit with AcceptChanges before they reload grids or change the selection. Clicking
' tsbUpdate by code is the common refresh, and it reloads only the grids of the active tab.
Imports System.ComponentModel

Public Class FormJobList

  ''' <summary>
  ''' Created in Load once the global configuration is found, then read by the register, info and
  ''' transfer handlers.
  ''' </summary>
  Private _license As SOLROTIA.FrameWork.Common.License

  ''' <summary>
  ''' Filled from the first command-line argument and replaced by NewArgumentsReceived; it selects
  ''' which job lists are read and appears in the window title, and an empty value makes Load close
  ''' the form.
  ''' </summary>
  Public User As String = ""

  Sub New()

    ' The culture is set before InitializeComponent so that controls created afterwards use it;
    ' both the UI culture, used for resource lookup, and the formatting culture are switched.
    If Not String.IsNullOrEmpty(JobListUserSettings.Language) Then
      Dim objCulture As New Globalization.CultureInfo(JobListUserSettings.Language)
      Threading.Thread.CurrentThread.CurrentUICulture = objCulture
      Threading.Thread.CurrentThread.CurrentCulture = objCulture
    End If
    ' Dieser Aufruf ist für den Designer erforderlich.
    If My.Application.CommandLineArgs.Count > 0 Then
      ' Only the first argument is used; any further arguments are ignored.
      User = My.Application.CommandLineArgs(0)
    End If

    InitializeComponent()

    ' Fügen Sie Initialisierungen nach dem Aufruf von InitializeComponent() hinzu.

  End Sub

  ''' <summary>
  ''' Takes a new argument array, commits pending edits, switches the user if needed and reloads the
  ''' job grid; an empty array does nothing.
  ''' </summary>
  Public Sub NewArgumentsReceived(args As String())
    If args.Length > 0 Then
      Dim newUser As String = args(0)
      ' Edits are committed before the reload below replaces the rows that the parameter grid is
      ' editing.
      If TabControl1.SelectedTab Is tpJobs AndAlso ParameterGrid1.Changed Then
        ParameterGrid1.AcceptChanges()
      End If
      ' An empty argument keeps the current user, and a change of letter case alone, such as
      ' "alice" for "ALICE", counts as the same user.
      If Not String.IsNullOrEmpty(newUser) AndAlso Not newUser.Equals(User, StringComparison.OrdinalIgnoreCase) Then
        User = newUser
      End If
      ' The job grid is reloaded even when the user did not change.
      dgvJobs.Initialize(JobList.Columns, JobList.ColumnsQuateTorServer, JobList.ReadJobListWithColumns(User, ""), FilterGrid.DataType.JobList, User)
      ' The server grids are refreshed through tsbUpdate, which reloads them only while this tab
      ' is active.
      If TabControl1.SelectedTab Is tpQuateTorServer Then
        tsbUpdate.PerformClick()
      End If
    End If
  End Sub

  Private Sub FormJobList_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

    ' Checked first because the license and database settings come from the global configuration.
    If Not JobListSettings.GlobalConfigExists(Nothing) Then
      MsgBox("Die globale Konfiguration (Datenbank, Lizenz) wurde nicht gefunden." & vbCrLf & "Bitte starten sie den JobList zuerst den Administrator.", MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
      Close()
      Return
    End If

    ' The license is built from the application id, a key for this computer and the stored serial;
    ' if the license object updated the serial, the new value is saved back.
    _license = New SOLROTIA.FrameWork.Common.License(JobListSettings.ApplicationId, SOLROTIA.FrameWork.Common.License.GetKey1ForComputer(True), JobListSettings.GlobalSettings.License, False)
    If _license.SnUpdated Then
      JobListSettings.GlobalSettings.License = _license.Sn
      JobListSettings.GlobalSettings.Save()
    End If
    ' A failed license check shows the test-license text but does not stop startup.
    If Not _license.CheckLicenseKey Then
      SOLROTIA.FrameWork.Common.About.Show(My.Application.Info.Title, My.Resources.Language.Msg_TestlizenzDescription, My.Application.Info.Version.ToString, My.Application.Info.Copyright, My.Application.Info.ProductName, My.Application.Info.Trademark, "", Nothing, Threading.Thread.CurrentThread.CurrentUICulture, Me)
    End If

    If String.IsNullOrEmpty(User) Then
      MsgBox(My.Resources.Language.Msg_FormJobList_NoUser, MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
      Close()
      Return
    End If

    ' The stored program path is rewritten when it is empty or differs from the directory part of
    ' the current base directory.
    If String.IsNullOrEmpty(JobListSettings.PathToProgram) OrElse Not JobListSettings.PathToProgram.Equals(IO.Path.GetDirectoryName(System.AppDomain.CurrentDomain.BaseDirectory)) Then
      JobListSettings.PathToProgram = System.AppDomain.CurrentDomain.BaseDirectory
      JobListSettings.Save()
    End If

    ' Only NoErrorOccured lets startup go on; the three database errors share one message and any
    ' other value gets the generic message.
    Dim returnValue As JobListSettings.InitializeEnum = JobListSettings.Initialize()

    If returnValue = JobListSettings.InitializeEnum.ErrorOpenDatabase OrElse returnValue = JobListSettings.InitializeEnum.ErrorLoginDatabase OrElse returnValue = JobListSettings.InitializeEnum.ErrorConvertDatabase Then
      MsgBox(My.Resources.Language.Msg_ErrorLoginDatabase, MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
      Close()
      Return
    ElseIf returnValue <> JobListSettings.InitializeEnum.NoErrorOccured Then
      MsgBox(My.Resources.Language.Msg_ErrorUnknown, MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
      Close()
      Return
    End If

    ' Localized texts are applied only after the database started, so the title shows the user
    ' checked above.
    FormLocalization()

    ' With no configured columns the grid cannot be built, so the form closes; otherwise the job
    ' list is read with an empty second argument.
    If JobList.Columns.Count = 0 Then
      MsgBox(My.Resources.Language.Msg_NoColumns, MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
      Close()
    Else
      dgvJobs.Initialize(JobList.Columns, JobList.ColumnsQuateTorServer, JobList.ReadJobListWithColumns(User, ""), FilterGrid.DataType.JobList, User)
    End If
  End Sub

  ''' <summary>
  ''' Pending parameter edits are committed on any close, so leaving the form keeps them.
  ''' </summary>
  Private Sub FormJobList_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    If ParameterGrid1.Changed Then
      ParameterGrid1.AcceptChanges()
    End If
  End Sub

  Private Sub FormLocalization()
    ' The title takes the form "<title text> - <User>".
    Me.Text = String.Format("{0} - {1}", My.Resources.Language.FormJobList_Title, User)
    Me.tsmFile.Text = My.Resources.Language.FormJobList_Menu_File
    Me.tsmTools.Text = My.Resources.Language.FormJobList_Menu_Tools
    Me.tsmHelp.Text = My.Resources.Language.FormJobList_Menu_Help

    Me.tsmExit.Text = My.Resources.Language.FormJobList_Menu_Exit
    Me.tsmExit.ToolTipText = My.Resources.Language.FormJobList_Menu_ExitT
    Me.tsmOptions.Text = My.Resources.Language.FormJobList_Menu_Options
    Me.tsmRegister.Text = My.Resources.Language.FormJobList_Menu_Register
    Me.tsmShowHelp.Text = My.Resources.Language.FormJobList_Menu_HelpShow
    Me.tsmInfo.Text = My.Resources.Language.FormJobList_Menu_Info

    Me.tsbTransferToQuateTor.ToolTipText = My.Resources.Language.FormJobList_Menu_TransferToQuateTorT
    Me.tsbUpdate.ToolTipText = My.Resources.Language.FormJobList_Menu_UpdateT
    Me.tsbUndo.ToolTipText = My.Resources.Language.FormJobList_Menu_UndoT

    Me.cmsTransferToQuateTor.Text = My.Resources.Language.FormJobList_Menu_TransferToQuateTor
    Me.cmsTransferToQuateTor.ToolTipText = My.Resources.Language.FormJobList_Menu_TransferToQuateTorT
    Me.cmsTransferToQuateTorWithoutDelete.Text = My.Resources.Language.FormJobList_Menu_TransferToQuateTorWithoutDelete
    Me.cmsTransferToQuateTorWithoutDelete.ToolTipText = My.Resources.Language.FormJobList_Menu_TransferToQuateTorWithoutDeleteT
    Me.cmsDelete.Text = My.Resources.Language.FormJobList_Menu_Delete
    Me.cmsDelete.ToolTipText = My.Resources.Language.FormJobList_Menu_DeleteT
    Me.cmsDuplicate.Text = My.Resources.Language.FormJobList_Menu_Duplicate
    Me.cmsDuplicate.ToolTipText = My.Resources.Language.FormJobList_Menu_DuplicateT

    Me.cmsDeleteCompleted.Text = My.Resources.Language.FormJobList_Menu_DeleteCompleted
    Me.cmsDeleteCompleted.ToolTipText = My.Resources.Language.FormJobList_Menu_DeleteCompletedT
  End Sub

  Private Sub tsmExit_Click(sender As System.Object, e As System.EventArgs) Handles tsmExit.Click
    Me.Close()
  End Sub

  Private Sub tsmOptions_Click(sender As System.Object, e As System.EventArgs) Handles tsmOptions.Click
    OptionsForm.ShowDialog()
  End Sub

  Private Sub tsmRegister_Click(sender As System.Object, e As System.EventArgs) Handles tsmRegister.Click
    ' The serial is stored in the global settings only when Register reports success.
    If _license.Register(Threading.Thread.CurrentThread.CurrentUICulture, Me) Then
      JobListSettings.GlobalSettings.License = _license.Sn
      JobListSettings.GlobalSettings.Save()
    End If
  End Sub

  Private Sub tsmInfo_Click(sender As System.Object, e As System.EventArgs) Handles tsmInfo.Click
    ' A valid license shows the application description, otherwise the test-license text.
    If _license.CheckLicenseKey Then
      SOLROTIA.FrameWork.Common.About.Show(My.Application.Info.Title, My.Application.Info.Description, My.Application.Info.Version.ToString, My.Application.Info.Copyright, My.Application.Info.ProductName, My.Application.Info.Trademark, "", Nothing, Threading.Thread.CurrentThread.CurrentUICulture, Me)
    Else
      SOLROTIA.FrameWork.Common.About.Show(My.Application.Info.Title, My.Resources.Language.Msg_TestlizenzDescription, My.Application.Info.Version.ToString, My.Application.Info.Copyright, My.Application.Info.ProductName, My.Application.Info.Trademark, "", Nothing, Threading.Thread.CurrentThread.CurrentUICulture, Me)
    End If
  End Sub

  ''' <summary>
  ''' Reloads the grids of the active tab; other handlers call this through PerformClick as their
  ''' refresh.
  ''' </summary>
  Private Sub tsbUpdate_Click(sender As System.Object, e As System.EventArgs) Handles tsbUpdate.Click

    ' ### Falls Änderungen aufgetreten sind, diese vor dem Refresh abspeichern ###
    If TabControl1.SelectedTab Is tpJobs Then
      If ParameterGrid1.Changed Then
        ParameterGrid1.AcceptChanges()
      End If
      ' Edits are committed first because Initialize rebuilds the rows the parameter grid holds.
      dgvJobs.Initialize(JobList.Columns, JobList.ColumnsQuateTorServer, JobList.ReadJobListWithColumns(User, ""), FilterGrid.DataType.JobList, User)
    ElseIf TabControl1.SelectedTab Is tpQuateTorServer Then
      ' Outstanding jobs are read without a user, while completed jobs are read for the current
      ' user.
      dgvOutstandingJobs.Initialize(JobList.Columns, JobList.ColumnsQuateTorServer, JobList.ReadOutstandingJobListWithColumns(), FilterGrid.DataType.OutstandingJob, User)
      dgvCompletedJobs.Initialize(JobList.Columns, JobList.ColumnsQuateTorServer, JobList.ReadCompletedJobListWithColumns(User), FilterGrid.DataType.CompletedJob, User)
    End If
  End Sub

  Private Sub tsbUndo_Click(sender As System.Object, e As System.EventArgs) Handles tsbUndo.Click
    ' Discards the pending parameter edits.
    ParameterGrid1.CancelChanges()
  End Sub

  ''' <summary>
  ''' Shared by three senders; only cmsTransferToQuateTorWithoutDelete takes the duplicate path
  ''' below.
  ''' </summary>
  Private Sub tsbTransferToQuateTor_Click(sender As Object, e As EventArgs) Handles tsbTransferToQuateTor.Click, cmsTransferToQuateTor.Click, cmsTransferToQuateTorWithoutDelete.Click
    ' ### Falls Änderungen aufgetreten sind, diese vor der Übergabe abspeichern ###

    If ParameterGrid1.Changed Then
      ParameterGrid1.AcceptChanges()
    End If

    ' As at startup, a failed license check only shows the test-license text and the transfer goes
    ' on.
    If Not _license.CheckLicenseKey Then
      SOLROTIA.FrameWork.Common.About.Show(My.Application.Info.Title, My.Resources.Language.Msg_TestlizenzDescription, My.Application.Info.Version.ToString, My.Application.Info.Copyright, My.Application.Info.ProductName, My.Application.Info.Trademark, "", Nothing, Threading.Thread.CurrentThread.CurrentUICulture, Me)
    End If

    ' The selection is copied into a list because the refreshes below rebuild the grid rows.
    Dim rows As List(Of System.Windows.Forms.DataGridViewRow) = (From rowView As System.Windows.Forms.DataGridViewRow In dgvJobs.SelectedRows Select rowView).ToList

    ' ### Überprüfen ob alle Rows Parameter haben ###

    Dim errorMessage As String = ""
    Dim errorRow As DataGridViewRow = Nothing

    For Each row As DataGridViewRow In rows
      ' The bound row view carries the underlying DataRow in its "row" column.
      Dim datarow As DataRow = CType(row.DataBoundItem, DataRowView).Row("row")
      ' A row without a job stops the check at once, while a missing parameter does not; with row
      ' A missing a parameter and row B without a job, B's no-job message is shown.
      If String.IsNullOrEmpty(datarow("JobGuid").ToString) Then
        errorMessage = My.Resources.Language.Msg_FormJobList_NoJob
        errorRow = row
        Exit For
      Else
        ' Finds the job's required parameters whose value in this row is empty; if several rows
        ' fail, the last one checked sets the message and the row.
        Dim queryResult = From para As Parameter In JobList.GetJobByGuid(datarow("JobGuid").ToString()).Parameters Where para.Required = True AndAlso String.IsNullOrEmpty(datarow(para.Name).ToString) Select para
        If queryResult.Count > 0 Then
          errorMessage = String.Format(My.Resources.Language.Msg_FormJobList_ParameterIsEmpty, queryResult.First.Name)
          errorRow = row
        End If
      End If
    Next

    If Not String.IsNullOrEmpty(errorMessage) Then
      MsgBox(errorMessage, MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
      ' The current cell is cleared and the selection dropped so that only the failing row is
      ' focused, in the first visible column.
      dgvJobs.dgvData.CurrentCell = Nothing
      For Each row As DataGridViewRow In rows
        row.Selected = False
      Next
      dgvJobs.dgvData.CurrentCell = errorRow.Cells(dgvJobs.dgvData.FirstDisplayedCell.ColumnIndex)
      dgvJobs.Focus()
      Return
    End If

    ' ### Übertragen der Jobs in die QuateTor ###

    If sender Is cmsTransferToQuateTorWithoutDelete Then
      ' The selected rows are duplicated, the grid is refreshed, and the duplicates are then found
      ' by their GUIDs, so the duplicates are sent and the original rows stay in the list.
      Dim guidList As List(Of String) = dgvJobs.DuplicateSelected()
      tsbUpdate.PerformClick()
      ' Column 0 of each row view holds the DataRow whose "GUID" is matched against the returned
      ' list.
      rows = (From rowView As System.Windows.Forms.DataGridViewRow In dgvJobs.dgvData.Rows Where guidList.Contains(CType(CType(rowView.DataBoundItem, System.Data.DataRowView).Row(0), DataRow)("GUID")) Select rowView).ToList
    End If
    For Each row As DataGridViewRow In rows
      ' Each job row is handed to the server through its underlying DataRow.
      JobList.AddJobToQuateTorServer(CType(row.DataBoundItem, System.Data.DataRowView).Row("Row"))
    Next
    ' Refreshes so the grids show the state after the transfer.
    tsbUpdate.PerformClick()
  End Sub

  Private Sub cmsDelete_Click(sender As System.Object, e As System.EventArgs) Handles cmsDelete.Click
    If MsgBox(My.Resources.Language.Msg_FormJobList_DeleteJobs, MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Resources.Language.Global_Title) = MsgBoxResult.Yes Then
      ' The parameter grid is emptied first so it stops holding rows that are about to be deleted.
      ParameterGrid1.SelectedObjects = Nothing
      dgvJobs.DeleteSelected()
    End If
  End Sub

  Private Sub cmsDuplicate_Click(sender As System.Object, e As System.EventArgs) Handles cmsDuplicate.Click
    ' Falls wir gerade editieren, zuerst übernehmen !
    If ParameterGrid1.Changed Then
      ParameterGrid1.AcceptChanges()
    End If
    ParameterGrid1.SelectedObjects = Nothing
    ' Duplicating and refreshing happen only when at least one row is selected.
    If Not dgvJobs.SelectedRows Is Nothing AndAlso dgvJobs.SelectedRows.Count > 0 Then
      dgvJobs.DuplicateSelected()
      tsbUpdate.PerformClick()
    End If
  End Sub

  Private Sub cmsDeleteCompleted_Click(sender As System.Object, e As System.EventArgs) Handles cmsDeleteCompleted.Click
    If MsgBox(My.Resources.Language.Msg_FormJobList_DeleteJobs, MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Resources.Language.Global_Title) = MsgBoxResult.Yes Then
      ' Deletes the selected completed jobs after the user confirms.
      dgvCompletedJobs.DeleteSelected()
    End If
  End Sub

  ''' <summary>
  ''' Turns the job actions on or off to match the selection and loads the selected rows into the
  ''' parameter grid.
  ''' </summary>
  Private Sub dgvJobs_SelectionChanged(sender As Object, e As System.EventArgs) Handles dgvJobs.SelectionChanged
    Dim dataRows As New BindingList(Of DataRow)
    If dgvJobs.SelectedRows Is Nothing OrElse dgvJobs.SelectedRows.Count = 0 Then
      cmsDelete.Enabled = False
      cmsDuplicate.Enabled = False
      cmsTransferToQuateTor.Enabled = False
      cmsTransferToQuateTorWithoutDelete.Enabled = False
      tsbTransferToQuateTor.Enabled = False
    Else
      cmsDelete.Enabled = True
      cmsDuplicate.Enabled = True
      cmsTransferToQuateTor.Enabled = True
      cmsTransferToQuateTorWithoutDelete.Enabled = True
      tsbTransferToQuateTor.Enabled = True
    End If
    If dgvJobs.SelectedRows.Count > 0 Then
      For Each row As System.Windows.Forms.DataGridViewRow In dgvJobs.SelectedRows
        dataRows.Add(CType(row.DataBoundItem, System.Data.DataRowView).Row)
      Next
      ' Prüfen ob sich wirklich was geändert hat
      If Not RowsCompare(dataRows, ParameterGrid1.SelectedObjects) Then
        If ParameterGrid1.Changed Then
          ParameterGrid1.AcceptChanges()
        End If
        ParameterGrid1.SelectedObjects = dataRows
      End If
    Else
      ParameterGrid1.SelectedObjects = Nothing
    End If
  End Sub

  ''' <summary>
  ''' Compares two row lists as sets of references, ignoring order: {a,b} and {b,a} match, two
  ''' Nothing lists match, one Nothing list does not, and equal counts with both-way containment
  ''' also match {a,a,b} with {a,b,b}.
  ''' </summary>
  Private Function RowsCompare(rows1 As BindingList(Of DataRow), rows2 As BindingList(Of DataRow)) As Boolean
    If rows1 Is Nothing And rows2 Is Nothing Then
      Return True
    ElseIf rows1 Is Nothing OrElse rows2 Is Nothing Then
      Return False
    ElseIf rows1.Count <> rows2.Count Then
      Return False
    Else
      If (From row As DataRow In rows1 Where Not rows2.Contains(row)).Count > 0 Then
        Return False
      ElseIf (From row As DataRow In rows2 Where Not rows1.Contains(row)).Count > 0 Then
        Return False
      Else
        Return True
      End If
    End If
  End Function


  Private Sub ParameterGrid1_Change(sender As Object, e As System.EventArgs) Handles ParameterGrid1.Change
    ' Undo is available exactly while edits are pending.
    tsbUndo.Enabled = ParameterGrid1.Changed
  End Sub

  Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
    ' On the jobs tab, transfer follows the row selection and undo follows the pending edits.
    If TabControl1.SelectedTab Is tpJobs Then
      If dgvJobs.SelectedRows Is Nothing OrElse dgvJobs.SelectedRows.Count = 0 Then
        tsbTransferToQuateTor.Enabled = False
      Else
        tsbTransferToQuateTor.Enabled = True
      End If
      tsbUndo.Enabled = ParameterGrid1.Changed
    ElseIf TabControl1.SelectedTab Is tpQuateTorServer Then
      ' On the server tab, transfer and undo are turned off, and the server grids are reloaded
      ' each time the tab is opened.
      tsbTransferToQuateTor.Enabled = False
      tsbUndo.Enabled = False
      tsbUpdate.PerformClick()
    End If
  End Sub

  Private Sub dgvCompletedJobs_SelectionChanged(sender As Object, e As System.EventArgs) Handles dgvCompletedJobs.SelectionChanged
    ' Deleting completed jobs is available only while at least one of them is selected.
    If dgvCompletedJobs.SelectedRows Is Nothing OrElse dgvCompletedJobs.SelectedRows.Count = 0 Then
      cmsDeleteCompleted.Enabled = False
    Else
      cmsDeleteCompleted.Enabled = True
    End If
  End Sub

  Private Sub dgvCompletedJobs_NeedRefresh(sender As Object, e As EventArgs) Handles dgvCompletedJobs.NeedRefresh
    ' When the completed-jobs grid asks for a refresh, the grids of the active tab are reloaded.
    tsbUpdate.PerformClick()
  End Sub
End Class
