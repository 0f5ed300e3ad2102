' Provides an administration window for a job list. The constructor reads command-line switches,
' makes sure a global configuration exists, and retries settings initialization until it succeeds
' or the user gives up. Load then checks the license and fills a tree with job nodes and fixed
' nodes for columns, connection types and a PDM connector. Selecting a node swaps the
' configuration panel on the right, but only once the visible panel has ended its edit. Job edits
' are tracked in _changedList and _deletedList through AddList, which enables Save. SaveJobList
' validates required properties and writes everything; closing the form runs the same path with a
' query.
Imports SOLROTIA.FrameWork.Common
Imports QuateTor.JobList.Connector.PDM
Imports QuateTor.JobList.My.Resources


Public Class AdminForm
    ''' <summary>
    ''' Declared WithEvents so _connectorPdm_Changed receives the connector's Changed event. It is
    ''' only assigned from ConnectorPdm1 in AdminForm_Load, so it is Nothing before the form loads.
    ''' </summary>
    Private WithEvents _connectorPdm As IConnectorPdm
    Private _license As License
    ''' <summary>
    ''' Jobs added or edited since the last save. SaveJobList writes each one with JobList.SaveJob
    ''' and then clears the list. AddList checks Contains, so a job appears here at most once.
    ''' </summary>
    Private ReadOnly _changedList As New List(Of Job)
    ''' <summary>
    ''' Jobs removed from the tree since the last save. The database delete happens only in
    ''' SaveJobList. AddList takes a job out of _changedList when it lands here, so one save pass
    ''' never both writes and deletes the same job.
    ''' </summary>
    Private ReadOnly _deletedList As New List(Of Job)
    ''' <summary>
    ''' Filled by the constructor from the command line, then read by AdminForm_Load, TreeShow and
    ''' ShowConnectorPdmConfiguration.
    ''' </summary>
    Private ReadOnly _startArgs As New StartArgs

    ''' <summary>
    ''' Selects whether AddList records a job as changed or as deleted.
    ''' </summary>
    Private Enum AddListEnum
        Change
        Delete
    End Enum

    ''' <summary>
    ''' Result of SaveJobList; AdminForm_FormClosing compares only against Cancel to decide whether
    ''' closing is aborted.
    ''' </summary>
    Private Enum Save
        Ok
        Cancel
    End Enum

    ''' <summary>
    ''' Vault left empty hides the PDM connector node. Close set to True makes Load show Message and
    ''' close the form before any license or tree work.
    ''' </summary>
    Private Class StartArgs
        Public Vault As String = ""
        Public Close As Boolean = False
        Public Message As String = ""
    End Class

    Public Sub New()

        ' "/?" stores the help text and requests closing. "/Vault" sets a flag so that the
        ' following argument becomes the vault name. For example, the arguments /VAULT and " Main
        ' " give Vault = "Main": the switch match ignores case and every argument is trimmed. A
        ' trailing "/Vault" with nothing after it leaves Vault empty.
        If My.Application.CommandLineArgs.Count > 0 Then
            Dim parameterFlag As Boolean = False
            For Each argValue As String In My.Application.CommandLineArgs
                argValue = argValue.Trim()
                ' Cases are tested in order, so a switch that directly follows "/Vault" is still
                ' handled as a switch and is not taken as the vault name.
                Select Case True
                    Case argValue.Equals("/?", StringComparison.InvariantCultureIgnoreCase)
                        _startArgs.Message = Language.JobList_Admin_Commandline
                        _startArgs.Close = True
                    Case argValue.Equals("/Vault", StringComparison.InvariantCultureIgnoreCase)
                        parameterFlag = True
                    Case parameterFlag
                        parameterFlag = False
                        _startArgs.Vault = argValue
                End Select
            Next
        End If

        ' When only help was requested, all configuration and license work is skipped, because
        ' Load will close the form anyway.
        If Not _startArgs.Close Then

            ' No global configuration was found at the current location. Yes lets the user pick a
            ' network folder; No falls back to the local standard path. Cancelling any of the
            ' following dialogs closes the form and leaves the constructor.
            If Not JobListSettings.GlobalConfigExists(Nothing) Then
                If MsgBox("Globale Konfiguration (Datenbank, Lizenz) nicht gefunden." & Chr(13) & Chr(10) &
                "Möchten sie eine globale Konfiguration im Netzwerk auswählen oder soll eine lokale angelegt werden." & Chr(13) & Chr(10) &
                "Ja: Netzwerk  -  Nein: Lokal", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Globale Konfiguration") = MsgBoxResult.Yes Then
                    Dim dialog = New FolderBrowserDialog
                    dialog.Description = "Auswahl des Ortes der globale Konfiguration"
                    If dialog.ShowDialog() = DialogResult.OK Then
                        ' A folder that already holds a configuration is adopted and saved at
                        ' once. Otherwise, after confirmation, the folder becomes the target of a
                        ' new configuration, whose data source must first be set in the options
                        ' dialog.
                        If JobListSettings.GlobalConfigExists(dialog.SelectedPath) Then
                            JobListSettings.PathToConfig = dialog.SelectedPath()
                            JobListSettings.Save()
                        Else
                            If MsgBox("Globale Konfigurationsdatei im ausgwählten Pfad nicht gefunden." & Chr(13) & Chr(10) & "Eine neue globale Konfiguration wird anlegt.", MsgBoxStyle.OkCancel + MsgBoxStyle.Information, "Globale Konfiguration") = MsgBoxResult.Ok Then
                                JobListSettings.PathToConfig = dialog.SelectedPath()
                                ' Settings are saved only after the data source dialog is
                                ' confirmed. On cancel, the changed path is not persisted.
                                If OptionsForm.ShowDataSourceDialog = DialogResult.Cancel Then
                                    Me.Close()
                                    Exit Sub
                                Else
                                    JobListSettings.Save()
                                End If
                            Else
                                Me.Close()
                                Exit Sub
                            End If
                        End If
                    Else
                        Me.Close()
                        Exit Sub
                    End If
                    dialog = Nothing
                Else
                    ' The local choice uses the standard path and, like a new network
                    ' configuration, needs a data source before saving.
                    JobListSettings.PathToConfig = JobListSettings.StandardConfigPath
                    If OptionsForm.ShowDataSourceDialog = DialogResult.Cancel Then
                        Me.Close()
                        Exit Sub
                    Else
                        JobListSettings.Save()
                    End If
                End If
            End If

            ' Initialization is retried until it returns Ok. Connection, database and
            ' license-expiry errors open OptionsForm so the user can correct the settings, and the
            ' loop then tries again. Cancelling there, a license abort, or any other result closes
            ' the form.
            Do
                Select Case JobListSettings.Initialize
                    Case JobListSettings.InitializeEnum.Ok
                        Exit Do
                    Case JobListSettings.InitializeEnum.AbortingLicense
                        Me.Close()
                        Exit Sub
                    Case JobListSettings.InitializeEnum.ConnectionError, JobListSettings.InitializeEnum.DatabaseError, JobListSettings.InitializeEnum.LicenseExpired
                        If OptionsForm.ShowDialog() = DialogResult.Cancel Then
                            Me.Close()
                            Exit Sub
                        End If
                    Case Else
                        Me.Close()
                        Exit Sub
                End Select
            Loop

        End If

        'Set culture for foreign languages
        If Not String.IsNullOrEmpty(JobListUserSettings.Language) Then
            ' The user's language is applied to the thread's UI culture and its formatting culture
            ' before InitializeComponent, so controls and Language strings read afterwards on this
            ' thread use it.
            Dim cultureInfo As New System.Globalization.CultureInfo(JobListUserSettings.Language)
            System.Threading.Thread.CurrentThread.CurrentUICulture = cultureInfo
            System.Threading.Thread.CurrentThread.CurrentCulture = cultureInfo
        End If

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

    End Sub

    Private Sub AdminForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' The help message from "/?" is shown here, once the form exists, and the form then
        ' closes.
        If Not String.IsNullOrEmpty(_startArgs.Message) Then
            MsgBox(_startArgs.Message, MsgBoxStyle.Information, Language.Global_Title)
        End If
        If _startArgs.Close Then
            Me.Close()
            Exit Sub
        End If

        ' The license is built from the application id, a per-computer key and the stored serial.
        ' If the license object obtained a newer serial, that serial is written back to the global
        ' settings.
        _license = New License(JobListSettings.ApplicationId,
                               License.GetKey1ForComputer(True),
                               JobListSettings.GlobalSettings.License,
                               False)
        'If serial number is updated (by reading from external source), then save it in GlobalSettings
        If _license.SnUpdated() Then
            JobListSettings.GlobalSettings.License = _license.Sn
            JobListSettings.GlobalSettings.Save()
        End If
        ' An invalid key does not block the program. It only shows the About dialog with the
        ' trial-license text, and loading continues.
        If _license.CheckLicenseKey = False Then
            About.Show(My.Application.Info.Title,
                       Language.Msg_TestlizenzDescription,
                       My.Application.Info.Version.ToString,
                       My.Application.Info.Copyright,
                       My.Application.Info.ProductName,
                       My.Application.Info.Trademark, _
                       "", Nothing, System.Threading.Thread.CurrentThread.CurrentUICulture, Me)
        End If

        ' Records the program folder in the settings when none is stored yet or the stored one
        ' differs.
        If String.IsNullOrEmpty(JobListSettings.PathToProgram) OrElse Not JobListSettings.PathToProgram.Equals(IO.Path.GetDirectoryName(AppDomain.CurrentDomain.BaseDirectory)) Then
            JobListSettings.PathToProgram = AppDomain.CurrentDomain.BaseDirectory
            JobListSettings.Save()
        End If
        FormLocalization()
        ' Lets a data-source change made in the options dialog trigger a restart. The handler is
        ' removed again in AdminForm_FormClosed.
        AddHandler OptionsForm.FormClosed, AddressOf OptionsFormClosed
        ' Connects the designer's connector control to the WithEvents field, so its Changed event
        ' marks the form as modified.
        _connectorPdm = ConnectorPdm1
        atSources.AllowDrop = False
        atSources.DragDropNodeCopyEnabled = False
        ' Save is disabled after the tree is built, so the form starts with no pending changes.
        TreeShow()
        SaveEnabled = False
    End Sub

    Private Sub AdminForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' A Cancel answer, an edit that cannot be ended, or a failed required-value check keeps
        ' the form open.
        If SaveJobList(withSaveQuery:=True) = Save.Cancel Then
            e.Cancel = True
        End If
    End Sub

    Private Sub AdminForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        RemoveHandler OptionsForm.FormClosed, AddressOf OptionsFormClosed
    End Sub

    Private Sub OptionsFormClosed(sender As Object, e As FormClosedEventArgs)
        ' Restarts only when the user confirmed the options dialog with OK and the data source
        ' actually changed.
        If e.CloseReason = CloseReason.UserClosing AndAlso OptionsForm.DialogResult = DialogResult.OK AndAlso OptionsForm.DatasourceChanged Then
            MsgBox(Language.OptionsForm_Restart, MsgBoxStyle.Information)
            Application.Restart()
        End If
    End Sub

    Private Sub FormLocalization()
        Me.Text = Language.AdminForm_Title
        tsmFile.Text = Language.AdminForm_Menu_File
        tsmTools.Text = Language.AdminForm_Menu_Tools
        tsmHelp.Text = Language.AdminForm_Menu_Help
        tsmSave.Text = Language.AdminForm_Menu_Save
        tsmExit.Text = Language.AdminForm_Menu_Exit
        tsmOptions.Text = Language.AdminForm_Menu_Options
        tsmRegister.Text = Language.AdminForm_Menu_Register
        tsmShowHelp.Text = Language.AdminForm_Menu_HelpShow
        tsmInfo.Text = Language.AdminForm_Menu_Info
        tsbSave.ToolTipText = Language.AdminForm_Menu_SaveT
        tsmContextNew.Text = Language.AdminForm_Menu_New
        tsmContextNew.ToolTipText = Language.AdminForm_Menu_NewT
        tsmContextDelete.Text = Language.AdminForm_Menu_Delete
        tsmContextDelete.ToolTipText = Language.AdminForm_Menu_DeleteT
        tsmContextCopy.Text = Language.AdminForm_Menu_Copy
        tsmContextCopy.ToolTipText = Language.AdminForm_Menu_CopyT
        nodeJobs.Text = Language.AdminForm_Node_Jobs
        nodeConnecttypes.Text = Language.AdminForm_Node_Connecttypes
        nodeConnectors.Text = Language.AdminForm_Node_Connectors
    End Sub

    ''' <summary>
    ''' The toolbar button and the menu item both save directly, without asking first.
    ''' </summary>
    Private Sub tsbSave_Click(sender As Object, e As EventArgs) Handles tsbSave.Click, tsmSave.Click
        SaveJobList()
    End Sub

    Private Sub tsmExit_Click(sender As Object, e As EventArgs) Handles tsmExit.Click
        Me.Close()
    End Sub

    Private Sub tsmOptions_Click(sender As Object, e As EventArgs) Handles tsmOptions.Click
        OptionsForm.ShowDialog()
    End Sub

    Private Sub tsmRegister_Click(sender As Object, e As EventArgs) Handles tsmRegister.Click
        If _license.Register(System.Threading.Thread.CurrentThread.CurrentUICulture, Me) Then
            'Save Serial Number
            JobListSettings.GlobalSettings.License = _license.Sn
            JobListSettings.GlobalSettings.Save()
        End If
    End Sub

    Private Sub tsmInfo_Click(sender As Object, e As EventArgs) Handles tsmInfo.Click
        If _license.CheckLicenseKey Then
            About.Show(My.Application.Info.Title,
                       My.Application.Info.Description,
                       My.Application.Info.Version.ToString,
                       My.Application.Info.Copyright,
                       My.Application.Info.ProductName,
                       My.Application.Info.Trademark, _
                       "", Nothing, System.Threading.Thread.CurrentThread.CurrentUICulture, Me)
        Else
            About.Show(My.Application.Info.Title,
                       Language.Msg_TestlizenzDescription,
                       My.Application.Info.Version.ToString,
                       My.Application.Info.Copyright,
                       My.Application.Info.ProductName,
                       My.Application.Info.Trademark, _
                       "", Nothing, System.Threading.Thread.CurrentThread.CurrentUICulture, Me)
        End If
    End Sub

    ''' <summary>
    ''' The enabled state of the two Save controls doubles as the unsaved-changes flag. SaveJobList
    ''' does nothing while it is False.
    ''' </summary>
    Private Property SaveEnabled As Boolean
        Get
            Return tsbSave.Enabled
        End Get
        Set
            tsbSave.Enabled = Value
            tsmSave.Enabled = Value
        End Set
    End Property

    ''' <summary>
    ''' Right-clicking makes the node under the mouse the only selection, so menu actions apply to
    ''' it. The Jobs root offers New, a job node offers Delete and Copy, and any other node or no
    ''' selection cancels the menu. Setting SelectedNode passes through BeforeNodeSelect, which may
    ''' refuse the change.
    ''' </summary>
    Private Sub ContextMenuStripActions_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStripActions.Opening
        e.Cancel = False
        Dim node = atSources.MouseOverNode
        If node IsNot Nothing Then
            If atSources.SelectedNode IsNot node Then
                atSources.SelectedNodes.Clear()
                atSources.SelectedNode = node
            End If
        End If

        tsmContextNew.Visible = False
        tsmContextDelete.Visible = False
        tsmContextCopy.Visible = False
        Select Case True
            ' Checked before the Tag test so that a missing selection never reaches the
            ' SelectedNode.Tag access.
            Case atSources.SelectedNode Is Nothing
                e.Cancel = True
            Case atSources.SelectedNode Is nodeJobs
                tsmContextNew.Visible = True
            Case TypeOf atSources.SelectedNode.Tag Is Job
                tsmContextDelete.Visible = True
                tsmContextCopy.Visible = True
            Case Else
                e.Cancel = True
        End Select
    End Sub

    ''' <summary>
    ''' A new job gets a unique name and is added to JobList.Jobs and to _changedList. Its node is
    ''' appended under Jobs and selected, which opens its configuration panel through
    ''' SelectionChanged.
    ''' </summary>
    Private Sub tsmContextNew_Click(sender As Object, e As EventArgs) Handles tsmContextNew.Click
        Select Case True
            Case atSources.SelectedNode Is nodeJobs
                Dim item As New Job
                item.Name = GetNewJobName()
                JobList.Jobs.Add(item)
                AddList(item, AddListEnum.Change)
                Dim newNode = New DevComponents.AdvTree.Node(item.Name)
                newNode.Tag = item
                newNode.Image = My.Resources.Job_16x
                atSources.SelectedNode.Nodes.Add(newNode)
                atSources.SelectedNode = newNode
                SaveEnabled = True
        End Select
    End Sub

    Private Sub tsmContextDelete_Click(sender As Object, e As EventArgs) Handles tsmContextDelete.Click
        Dim obj = atSources.SelectedNode.Tag
        Select Case True
            Case TypeOf obj Is Job
                If JobUsed(obj) Then
                    MsgBox(Language.Msg_JobInUse, MsgBoxStyle.Information, Language.Global_Title)
                Else
                    If (MsgBox(Language.Msg_DeleteJob, MsgBoxStyle.Question + MsgBoxStyle.YesNo, Language.Global_Title) = MsgBoxResult.Yes) Then
                        ' The job is only marked here; the database delete is deferred to
                        ' SaveJobList. The job is also removed from the in-memory list and from
                        ' the tree, so it disappears immediately.
                        AddList(obj, AddListEnum.Delete)
                        If JobList.Jobs.Contains(obj) Then JobList.Jobs.Remove(obj)
                        atSources.SelectedNode.Parent.Nodes.Remove(atSources.SelectedNode)
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' The copy is always appended under nodeJobs and is tracked as a changed job, exactly like a
    ''' new one.
    ''' </summary>
    Private Sub tsmContextCopy_Click(sender As Object, e As EventArgs) Handles tsmContextCopy.Click
        Dim job = TryCast(atSources.SelectedNode.Tag, Job)
        If job IsNot Nothing Then
            Dim item = job.CopyJob(GetNewJobName(job.Name))
            JobList.Jobs.Add(item)
            AddList(item, AddListEnum.Change)
            Dim newNode = New DevComponents.AdvTree.Node(item.Name)
            newNode.Tag = item
            newNode.Image = My.Resources.Job_16x
            nodeJobs.Nodes.Add(newNode)
            atSources.SelectedNode = newNode
            SaveEnabled = True
        End If
    End Sub

    ''' <summary>
    ''' Builds a candidate name and recurses with number + 1 until no node under nodeJobs has that
    ''' text, ignoring case. For example, a copy of "Paint" where the CopyJob text is C tries "Paint
    ''' - C", then "Paint - C (1)", then "Paint - C (2)". Number 0 means no suffix.
    ''' </summary>
    Private Function GetNewJobName(Optional ByVal originalNameForCopy As String = "", Optional ByVal number As Integer = 0) As String
        Dim jobName = Language.NewJobName
        If originalNameForCopy.Length > 0 Then
            jobName = originalNameForCopy & " - " & Language.CopyJob
        End If
        If number > 0 Then
            jobName += String.Format(" ({0})", number.ToString)
        End If
        If NodeExists(nodeJobs, jobName) Then
            Return GetNewJobName(originalNameForCopy, number + 1)
        Else
            Return jobName
        End If
    End Function

    ''' <summary>
    ''' Tests the direct children case-insensitively, then searches each child's subtree
    ''' recursively, so a name anywhere below the given node counts.
    ''' </summary>
    Private Function NodeExists(ByVal node As DevComponents.AdvTree.Node, ByVal nodeText As String) As Boolean
        If (From n As DevComponents.AdvTree.Node In node.Nodes Where n.Text.Equals(nodeText, StringComparison.OrdinalIgnoreCase)).Count() > 0 Then
            Return True
        Else
            If node IsNot Nothing AndAlso node.Nodes.Count > 0 Then
                Return node.Nodes.Cast(Of Object)().Any(Function(subNode As Object) NodeExists(CType(subNode, DevComponents.AdvTree.Node), nodeText))
            End If
            Return False
        End If
    End Function

    ''' <summary>
    ''' A click on empty space clears the selection, and SelectionChanged then clears the
    ''' description.
    ''' </summary>
    Private Sub atSources_Click(sender As Object, e As EventArgs) Handles atSources.Click
        If atSources.MouseOverNode Is Nothing Then
            atSources.SelectedNodes.Clear()
            atSources.SelectedNode = Nothing
        End If
    End Sub

    ''' <summary>
    ''' PanelClear commits and hides the visible panel. If that panel cannot end its edit, the
    ''' selection change is cancelled and the user stays on the current panel.
    ''' </summary>
    Private Sub atSources_BeforeNodeSelect(sender As Object, e As DevComponents.AdvTree.AdvTreeNodeCancelEventArgs) Handles atSources.BeforeNodeSelect
        If Not PanelClear() Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' The fixed nodes are matched first. Group nodes whose Tag is Nothing or a String only clear
    ''' the description, and job nodes open the job panel. PanelClear has already hidden the
    ''' previous panel in BeforeNodeSelect.
    ''' </summary>
    Private Sub atSources_SelectionChanged(sender As Object, e As EventArgs) Handles atSources.SelectionChanged
        If atSources.SelectedNode Is Nothing Then
            txtDescription.Text = ""
            Exit Sub
        End If
        Select Case True
            Case atSources.SelectedNode Is nodeJobs
                ShowColumnConfiguration()
            Case atSources.SelectedNode Is nodeConnecttypes
                ShowConnectiontypeConfiguration()
            Case atSources.SelectedNode Is nodeConnectorPdm
                ShowConnectorPdmConfiguration()
            Case atSources.SelectedNode.Tag Is Nothing
                txtDescription.Text = ""
            Case atSources.SelectedNode.Tag.GetType Is GetType(String)
                txtDescription.Text = ""
            Case TypeOf atSources.SelectedNode.Tag Is Job
                ShowJobConfiguration(atSources.SelectedNode.Tag)
            Case Else
                PanelClear()
                txtDescription.Text = ""
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Selects the first node whose text contains the filter. An empty filter leaves the current
    ''' selection as it is, and BeforeNodeSelect may still refuse the new node.
    ''' </summary>
    Private Sub txtFilter_TextChanged(sender As Object, e As EventArgs) Handles txtFilter.TextChanged
        If txtFilter.Text.Length > 0 Then
            Dim foundNode = Me.FindNodeByText(atSources.Nodes, txtFilter.Text)
            If foundNode IsNot Nothing Then
                If atSources.SelectedNode IsNot foundNode Then
                    atSources.SelectedNode = foundNode
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Depth-first search that checks a node before its children and returns the first match. InStr
    ''' with CompareMethod.Text makes the match case-insensitive.
    ''' </summary>
    Private Function FindNodeByText(ByVal nodes As DevComponents.AdvTree.NodeCollection, ByVal searchText As String) As DevComponents.AdvTree.Node
        For Each node As DevComponents.AdvTree.Node In nodes
            If InStr(node.Text, searchText, CompareMethod.Text) > 0 Then
                Return node
            ElseIf node.HasChildNodes Then
                Dim foundNode = FindNodeByText(node.Nodes, searchText)
                If foundNode IsNot Nothing Then
                    Return foundNode
                End If
            End If
        Next
        Return Nothing
    End Function

    Private Sub cmdClear_Click(sender As Object, e As EventArgs) Handles cmdClear.Click
        txtFilter.Text = ""
        txtFilter.Focus()
    End Sub

    ''' <summary>
    ''' Writes the title and the description on two lines and resets the whole text to regular. It
    ''' then bolds only the title, for example characters 0 to 4 for the title "Job A", and raises
    ''' it by 5. The selection length is set back to 0 so no text stays highlighted.
    ''' </summary>
    Private Sub SetDescription(ByVal title As String, ByVal description As String)
        txtDescription.Text = title & Chr(13) & Chr(10) & description
        txtDescription.SelectionStart = 0
        txtDescription.SelectionLength = txtDescription.Text.Length
        txtDescription.SelectionFont = New Font(txtDescription.Font, FontStyle.Regular)
        txtDescription.SelectionStart = 0
        txtDescription.SelectionLength = title.Length
        txtDescription.SelectionFont = New Font(txtDescription.Font, FontStyle.Bold)
        txtDescription.SelectionCharOffset = 5
        txtDescription.SelectionLength = 0
    End Sub

    ''' <summary>
    ''' Only the job nodes are removed; the fixed nodes from the designer stay in place.
    ''' </summary>
    Private Sub TreeClear()
        nodeJobs.Nodes.Clear()
    End Sub

    Private Sub TreeShow()
        Dim item As DevComponents.AdvTree.Node
        TreeClear()
        For Each job In JobList.Jobs
            item = New DevComponents.AdvTree.Node(job.Name)
            item.Tag = job
            item.Image = My.Resources.Job_16x
            nodeJobs.Nodes.Add(item)
        Next
        ' The PDM connector node is shown only when a vault was passed on the command line. The
        ' Connectors group stays hidden unless at least one of its children is visible.
        If String.IsNullOrEmpty(_startArgs.Vault) Then
            nodeConnectorPdm.Visible = False
        End If
        nodeConnectors.Visible = False
        For Each item In nodeConnectors.Nodes
            If item.Visible Then
                nodeConnectors.Visible = True
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each visible panel must end its edit before it is hidden and undocked, and the first refusal
    ''' returns False at once. The connector panel has no edit check. On success all four panels are
    ''' detached and disabled, ready for the next Show method.
    ''' </summary>
    Private Function PanelClear() As Boolean
        If ColumnConfiguration1.Visible Then
            If ColumnConfiguration1.EndEdit = False Then
                Return False
            End If
            ColumnConfiguration1.Update()
            ColumnConfiguration1.Visible = False
            ColumnConfiguration1.Dock = DockStyle.None
        End If

        If ConnectiontypeConfiguration1.Visible Then
            If ConnectiontypeConfiguration1.EndEdit = False Then
                Return False
            End If
            ConnectiontypeConfiguration1.Visible = False
            ConnectiontypeConfiguration1.Dock = DockStyle.None
        End If

        If JobConfiguration1.Visible Then
            If JobConfiguration1.EndEdit(False) = False Then
                Return False
            End If
            JobConfiguration1.Visible = False
            JobConfiguration1.Dock = DockStyle.None
        End If

        If ConnectorPdmConfiguration.Visible Then
            ConnectorPdmConfiguration.Visible = False
            ConnectorPdmConfiguration.Dock = DockStyle.None
        End If

        ClearColoumnConfiguration()
        ClearConnectiontypeConfiguration()
        ClearJobConfiguration()
        ClearConnectorPdmConfiguration()
        Return True
    End Function

#Region " ColumnConfiguration "

    ''' <summary>
    ''' Detaches the column panel from its collection and disables it while it is hidden.
    ''' </summary>
    Private Sub ClearColoumnConfiguration()
        ColumnConfiguration1.Site = Nothing
        ColumnConfiguration1.SelectedObject = Nothing
        ColumnConfiguration1.Enabled = False
    End Sub

    ''' <summary>
    ''' Binds the column collection of JobList to the panel. The collection is saved as a whole in
    ''' SaveJobList, not tracked item by item.
    ''' </summary>
    Private Sub ShowColumnConfiguration()
        ColumnConfiguration1.Visible = True
        ColumnConfiguration1.Dock = DockStyle.Fill
        JobList.ColumnsAutorefersh = True
        ColumnConfiguration1.SelectedObject = JobList.Columns
        ColumnConfiguration1.Enabled = True
        SetDescription(Language.ColumnConfiguration_Name, Language.ColumnConfiguration_Description)
    End Sub

    ''' <summary>
    ''' Column edits are not tracked per item; they only enable Save, and SaveJobList then saves all
    ''' columns.
    ''' </summary>
    Private Sub ColumnConfiguration_Changed(ByVal s As Object, ByVal e As EventArgs) Handles ColumnConfiguration1.Changed
        SaveEnabled = True
    End Sub

#End Region ' ColumnConfiguration

#Region " ConnectiontypeConfiguration "

    Private Sub ClearConnectiontypeConfiguration()
        ConnectiontypeConfiguration1.Site = Nothing
        ConnectiontypeConfiguration1.SelectedObject = Nothing
        ConnectiontypeConfiguration1.Enabled = False
    End Sub

    ''' <summary>
    ''' Binds the connection-type collection; CheckItemsToSave later validates these entries again
    ''' before anything is written.
    ''' </summary>
    Private Sub ShowConnectiontypeConfiguration()
        ConnectiontypeConfiguration1.Visible = True
        ConnectiontypeConfiguration1.Dock = DockStyle.Fill
        ConnectiontypeConfiguration1.SelectedObject = JobList.Connectiontypes
        ConnectiontypeConfiguration1.Enabled = True
        SetDescription(Language.ConnectiontypeConfiguration_Title, Language.ConnectiontypeConfiguration_Description)
    End Sub

    ''' <summary>
    ''' Connection-type edits only enable Save; SaveJobList writes the whole collection with
    ''' SaveConnectiontypes.
    ''' </summary>
    Private Sub ConnectiontypeConfiguration1_Changed(ByVal s As Object, ByVal e As System.EventArgs) Handles ConnectiontypeConfiguration1.Changed
        SaveEnabled = True
    End Sub

#End Region ' ConnectiontypeConfiguration

#Region " JobConfiguration "

    Private Sub ClearJobConfiguration()
        JobConfiguration1.Site = Nothing
        JobConfiguration1.SelectedObject = Nothing
        JobConfiguration1.Enabled = False
    End Sub

    ''' <summary>
    ''' The panel edits the Job instance from JobList.Jobs directly, so changes take effect in
    ''' memory before any save.
    ''' </summary>
    Private Sub ShowJobConfiguration(ByVal item As Job)
        JobConfiguration1.Visible = True
        JobConfiguration1.Dock = DockStyle.Fill
        JobConfiguration1.SelectedObject = item
        JobConfiguration1.Enabled = True
        SetDescription(item.Name, item.Description)
    End Sub

    Private Function JobUsed(ByVal job As Job) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Any edit in the job panel marks the selected node's job as changed.
    ''' </summary>
    Private Sub JobConfiguration1_Changed(ByVal s As Object, ByVal e As System.EventArgs) Handles JobConfiguration1.Changed
        If atSources.SelectedNode IsNot Nothing Then
            AddList(TryCast(atSources.SelectedNode.Tag, Job), AddListEnum.Change)
            SaveEnabled = True
        End If
    End Sub

    ''' <summary>
    ''' A renamed job is rejected if another job already has the name, ignoring case. The old value
    ''' is written back through the property descriptor and the grid is refreshed. Otherwise the
    ''' tree node text and the description follow the new name.
    ''' </summary>
    Private Sub JobConfiguration1_PropertyValueChanged(ByVal s As System.Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles JobConfiguration1.PropertyValueChanged
        If atSources.SelectedNode IsNot Nothing Then
            If e.ChangedItem.PropertyDescriptor.Name.ToLower = "Name".ToLower() Then
                Dim item As Job = TryCast(atSources.SelectedNode.Tag, Job)
                If (From j As Job In JobList.Jobs Where j.Name.Equals(TryCast(e.ChangedItem.Value, String), StringComparison.OrdinalIgnoreCase) And j IsNot item).Count > 0 Then
                    MsgBox(Language.Msg_NameAllreadyExists, MsgBoxStyle.Information, Language.Global_Title)
                    e.ChangedItem.PropertyDescriptor.SetValue(JobConfiguration1.SelectedObject, e.OldValue)
                    JobConfiguration1.Refresh()
                Else
                    atSources.SelectedNode.Text = e.ChangedItem.Value
                    SetDescription(item.Name, item.Description)
                End If
            End If
        End If
        SaveEnabled = True
    End Sub

#End Region ' JobConfiguration

#Region " ConnectorPdmConfiguration "

    Private Sub ClearConnectorPdmConfiguration()
        ConnectorPdmConfiguration.Site = Nothing
        ConnectorPdmConfiguration.Enabled = False
    End Sub

    ''' <summary>
    ''' Hands the command-line vault name to the connector each time the panel is shown.
    ''' </summary>
    Private Sub ShowConnectorPdmConfiguration()
        ConnectorPdmConfiguration.Visible = True
        ConnectorPdmConfiguration.Dock = DockStyle.Fill
        ConnectorPdmConfiguration.Enabled = True
        _connectorPdm.Vault = _startArgs.Vault
        SetDescription(Language.ConnectorPdmConfiguration_Title, Language.ConnectorPdmConfiguration_Description)
    End Sub

    ''' <summary>
    ''' Connector changes only enable Save.
    ''' </summary>
    Private Sub _connectorPdm_Changed(ByVal s As Object, ByVal e As System.EventArgs) Handles _connectorPdm.Changed
        SaveEnabled = True
    End Sub

#End Region ' ConnectorPdmConfiguration

    ''' <summary>
    ''' Steps, in order. The optional query: Yes continues; No disables Save and returns Ok, which
    ''' discards pending changes without writing them; Cancel aborts. Next, edits are ended on the
    ''' visible panels and required values are checked. Only then are changed jobs written, deleted
    ''' jobs removed from the database, and columns and connection types saved. Any early Cancel
    ''' leaves both lists intact, so the user can correct the input and save again.
    ''' </summary>
    Private Function SaveJobList(Optional ByVal withSaveQuery As Boolean = False) As Save
        If SaveEnabled Then
            If withSaveQuery Then
                Select Case MsgBox(Language.AdminForm_Save, MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel)
                    Case MsgBoxResult.Yes
                        'Save
                    Case MsgBoxResult.No
                        SaveEnabled = False
                        Return Save.Ok
                    Case MsgBoxResult.Cancel
                        Return Save.Cancel
                End Select
            End If
            If JobConfiguration1.Visible AndAlso (JobConfiguration1.EndEdit(True) = False) Then
                Return Save.Cancel
            End If
            If ColumnConfiguration1.Visible AndAlso (ColumnConfiguration1.EndEdit = False) Then
                Return Save.Cancel
            End If
            If ConnectiontypeConfiguration1.Visible AndAlso (ConnectiontypeConfiguration1.EndEdit = False) Then
                Return Save.Cancel
            End If
            If Not CheckItemsToSave() Then
                Return Save.Cancel
            End If
            For Each job In _changedList
                JobList.SaveJob(job)
            Next
            For Each job In _deletedList
                JobList.DeleteFromDb(job)
            Next
            JobList.SaveColumns()
            JobList.SaveConnectiontypes()
            JobList.SavePropertiesToColumns()
            ' The lists are cleared only after every write has run, so a write that throws leaves
            ' the pending changes in place.
            _changedList.Clear()
            _deletedList.Clear()
            SaveEnabled = False
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Validates every node that carries an object, then each connection type that has both a
    ''' standard job and a name. When a connection type fails, its standard-job cell is made current
    ''' so the user lands on the offending value.
    ''' </summary>
    Private Function CheckItemsToSave() As Boolean
        For Each node In ListOfNodes()
            Dim item = node.Tag
            If Not CheckItemsToSaveNode(node, item) Then
                Return False
            End If
        Next

        For Each item In JobList.Connectiontypes

            If Not String.IsNullOrEmpty(item.StandardjobGuid) AndAlso
                    Not String.IsNullOrEmpty(item.Name) AndAlso
                    CheckItemsToSaveNode(nodeConnecttypes, item) = False Then
                ConnectiontypeConfiguration1.SetCurrentCell(item, "colStandardjob")
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Uses reflection over the object's public readable properties. A property carrying
    ''' RequiredAttribute fails when its value is Nothing or its text is empty, or when it equals
    ''' the attribute's Value. An exception in that comparison is swallowed, and the property then
    ''' counts as valid. On the first failure the node is selected and scrolled into view, and a
    ''' message is shown.
    ''' </summary>
    Private Function CheckItemsToSaveNode(ByVal node As DevComponents.AdvTree.Node, ByVal item As Object) As Boolean
        'Check if all properties (marked as required) have values
        For Each pInfo In item.GetType().GetProperties()
            If pInfo.CanRead Then
                Dim ok = True
                If pInfo.GetCustomAttributes(GetType(RequiredAttribute), False).Count > 0 Then
                    Dim value = pInfo.GetValue(item, Nothing)
                    If value Is Nothing OrElse value.ToString.Length = 0 Then
                        'Null -> invalid
                        ok = False
                    Else
                        Try
                            Dim required As Object = TryCast(pInfo.GetCustomAttributes(GetType(RequiredAttribute), False)(0), RequiredAttribute).Value
                            If required IsNot Nothing AndAlso value = required Then
                                'defined required value -> invalid
                                ok = False
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                End If
                If Not ok Then
                    atSources.SelectedNode = node
                    atSources.SelectedNode.EnsureVisible()
                    MsgBox(Language.Msg_RequiredInput, MsgBoxStyle.Exclamation, Language.Global_Title)
                    Return False
                End If
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Flattens the tree into the nodes that carry objects. Nodes whose Tag is Nothing or a String
    ''' are treated as groups and descended into. Object-tagged nodes are collected and their
    ''' children are not visited; for example, the Jobs group yields its job nodes.
    ''' </summary>
    Private Function ListOfNodes(Optional ByVal node As DevComponents.AdvTree.Node = Nothing) As List(Of DevComponents.AdvTree.Node)
        Dim list As New List(Of DevComponents.AdvTree.Node)
        Dim nodes As DevComponents.AdvTree.NodeCollection
        If node Is Nothing Then
            nodes = atSources.Nodes
        Else
            nodes = node.Nodes
        End If

        If nodes IsNot Nothing Then
            For Each item As DevComponents.AdvTree.Node In nodes
                If item.Tag Is Nothing OrElse TypeOf item.Tag Is String Then
                    Dim subList = ListOfNodes(item)
                    If subList.Count > 0 Then
                        list.AddRange(subList)
                    End If
                Else
                    list.Add(item)
                End If
            Next
        End If
        Return list
    End Function

    ''' <summary>
    ''' Always enables Save. Change adds a job only once. Delete moves the job from the changed list
    ''' to the deleted list. For example, a job created and then deleted before saving ends as
    ''' changed [] and deleted [job].
    ''' </summary>
    Private Sub AddList(ByVal job As Job, ByVal e As AddListEnum)
        SaveEnabled = True
        Select Case e
            Case AddListEnum.Change
                If _changedList.Contains(job) Then Exit Select
                _changedList.Add(job)
            Case AddListEnum.Delete
                If _deletedList.Contains(job) = False Then
                    _deletedList.Add(job)
                    If _changedList.Contains(job) Then
                        _changedList.Remove(job)
                    End If
                End If
        End Select
    End Sub

End Class
