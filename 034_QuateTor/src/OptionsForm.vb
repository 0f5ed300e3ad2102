' Implements the options dialog, which edits the UI language, the database connection, runtime
' values stored in the database, user variables and per-job timers. The constructor localizes
' captions and context menus. Load fills the controls from the shared settings object and from
' QuateTorSettings, then reads the job timers unless DbFail is set. The tree acts as the only
' navigation: AfterSelect picks the tab page and loads runtime values from the database on first
' visit, while BeforeSelect saves the timer being edited before the selection moves. Every
' database call goes through GetNewDb, which builds a fresh connection from the current text
' fields. OK writes the settings, the variables and changed database values, then offers a restart
' if the language changed.
Imports QuateTor.JobTimer

Public Class OptionsForm

    ''' <summary>
    ''' Rows bound to dgvVariables. Load rebuilds them from QuateTorSettings each time, and OK
    ''' writes them all back.
    ''' </summary>
    Private ReadOnly _listVariables As New ComponentModel.BindingList(Of VarData)
    ''' <summary>
    ''' Set only by EndEditDatabase after a successful CheckDb. It makes OK copy the connection
    ''' fields into _settings, and Load resets it.
    ''' </summary>
    Private _datasourceChanged As Boolean = False
    ''' <summary>
    ''' Set by any change to the runtime-global fields. OK writes the six database config values
    ''' only while this is True.
    ''' </summary>
    Private _dbValuesChanged As Boolean = False
    ''' <summary>
    ''' True once the runtime-global page has been filled from the database. GetJobPath then reads
    ''' txtJobpath instead of the database. It is reset whenever the connection is re-validated.
    ''' </summary>
    Private _dbValuesLoaded As Boolean = False
    ''' <summary>
    ''' When the caller sets this before showing the form, Load opens the login page in edit mode
    ''' and skips loading timers. Load then clears it.
    ''' </summary>
    Public Property DbFail As Boolean = False

    ''' <summary>
    ''' Settings object passed in by the caller. OK changes and saves it, and GetNewDb hands it to
    ''' every database object.
    ''' </summary>
    Private _settings As QuateTorServerSettings

    ''' <summary>
    ''' One grid row. Value is an Object because a new grid cell can leave it Nothing, and OK turns
    ''' that into an empty string.
    ''' </summary>
    Private Class VarData
        Property Key As String
        Property Value As Object
        Property [Static] As Boolean
    End Class


#Region "JobTimer"
    ''' <summary>
    ''' Timer shown in the editor. Whenever it and _mycontrol are set, each switch point
    ''' (BeforeSelect, Add, Delete, OK) saves it through QuateTorTimerSave and WriteNewTimer.
    ''' Nothing means no edit is pending.
    ''' </summary>
    Private _myjobTimer As QuateTorTimer
    ''' <summary>
    ''' Rebuilt in each LoadQuateTorTimers call from a new database object and _machine. It performs
    ''' the timer writes and deletes.
    ''' </summary>
    Private _timerList As TimerList
    ''' <summary>
    ''' In-memory timers mirrored by the children of the job-timer root node. AfterSelect finds a
    ''' timer here by node text, so Delete_Click and the double-click handler keep the list and tree
    ''' in step.
    ''' </summary>
    Private _listofJobTimerFromDB As List(Of QuateTorTimer)
    ''' <summary>
    ''' Typed as Object, so QuateTorTimerSave and ShowMyJob are resolved by late binding at run
    ''' time.
    ''' </summary>
    Private _mycontrol As Object
    Private _cmNew As ContextMenu
    Private _cmDelete As ContextMenu
    ''' <summary>
    ''' Last right-clicked node. The Delete menu handler gets no node argument, so it acts on this
    ''' one.
    ''' </summary>
    Private _myclickedNodes As TreeNode

#End Region


    ''' <summary>
    ''' Passed to each TimerList created in LoadQuateTorTimers.
    ''' </summary>
    Private ReadOnly _machine As String
    ''' <summary>
    ''' Node captions are looked up by designer key. An unknown key makes Nodes(key) return Nothing,
    ''' and the following caption assignment then fails.
    ''' </summary>
    Public Sub New(settings As QuateTorServerSettings, machine As String)
        InitializeComponent()
        _settings = settings
        _machine = machine
        ' An empty culture string stands for no explicit language. LanguageItems shows it with the
        ' "same as Windows" text.
        cboLanguage.Items.Add(New LanguageItems(""))
        cboLanguage.Items.Add(New LanguageItems("de-DE"))
        cboLanguage.Items.Add(New LanguageItems("en-US"))
        cmdOK.Text = My.Resources.Language.Options_cmdOk
        cmdCancel.Text = My.Resources.Language.Options_cmdCancel
        cmdEditDatabase.Text = My.Resources.Language.Options_cmdEditDatabase
        cmdEditDatabaseCancel.Text = My.Resources.Language.Options_cmdCancel
        Me.Text = My.Resources.Language.Options_Title
        Dim node = tvOptions.Nodes("nodeEnvironment")
        node.Text = My.Resources.Language.Options_nodeEnvironment
        node.Nodes("nodeEnvironmentGeneral").Text = My.Resources.Language.Options_nodeEnvironmentGerneral
        node = Nothing
        node = tvOptions.Nodes("nodeDatabase")
        node.Text = My.Resources.Language.Options_nodeDatabase
        node.Nodes("nodeDatabaseLogin").Text = My.Resources.Language.Options_nodeDatabaseLogin
        node = Nothing
        node = tvOptions.Nodes("nodeRuntime")
        node.Text = My.Resources.Language.Options_nodeRuntime
        node.Nodes("nodeRuntimeGlobal").Text = My.Resources.Language.Options_nodeRuntimeGlobal
        node.Nodes("nodeRuntimeLocal").Text = My.Resources.Language.Options_nodeRuntimeLocal
        node = Nothing

        NewJobTimeplaner()

        ' The "New" menu goes on the job-timer root. The "Delete" menu is attached to each job
        ' child node when it is created.
        _cmNew = New ContextMenu
        _cmNew.MenuItems.Add(New MenuItem(My.Resources.Language.JobTimer_Neu, AddressOf Add1_Click))

        _cmDelete = New ContextMenu
        _cmDelete.MenuItems.Add(New MenuItem(My.Resources.Language.JobTimerDelete, AddressOf Delete_Click))

        Dim l = tvOptions.Nodes("nodeJobTimer")
        l.Text = My.Resources.Language.JobTimer_JobTimerName
        l.ContextMenu = _cmNew
        l = Nothing

        tpEnvironmentGeneral.Text = My.Resources.Language.Options_nodeEnvironmentGerneral
        tpDatabaseLogin.Text = My.Resources.Language.Options_nodeDatabase
        tpRuntimeGlobal.Text = My.Resources.Language.Options_nodeRuntimeGlobal

        lblLanguage.Text = My.Resources.Language.Options_lblLanguage
        lblDbServer.Text = My.Resources.Language.Options_lblDbServer
        lblDbWindowsAuthentication.Text = My.Resources.Language.Options_lblWindowsAuthentication
        lblDbUser.Text = My.Resources.Language.Options_lblDbUser
        lblDbPassword.Text = My.Resources.Language.Options_lblDbPassword
        lblDbDatabase.Text = My.Resources.Language.Options_lblDbDatabase
        cmdTryConnect.Text = My.Resources.Language.Options_cmdTryConnect
        lblWorkdir.Text = My.Resources.Language.Options_lblWorkdir
        lblTimerintervall.Text = My.Resources.Language.Options_lblTimerintervall
        lblTimeToStart.Text = My.Resources.Language.Options_lblTimeToStart
        lblTimeToStop.Text = My.Resources.Language.Options_lblTimeToStop
        lblJobpath.Text = My.Resources.Language.Options_lblJobpath
        lblDebug.Text = My.Resources.Language.Options_lblDebug
        lblDebugInfo.Text = My.Resources.Language.Options_lblDebugInfo

        lblGlobalTimeout.Text = My.Resources.Language.Options_lblGlobalTimeout

        colKey.HeaderText = My.Resources.Language.Options_dgvVariables_Name
        colValue.HeaderText = My.Resources.Language.Options_dgvVariables_Value
        colStatic.HeaderText = My.Resources.Language.Options_dgvVariables_Static
        colStatic.ToolTipText = My.Resources.Language.Options_dgvVariables_StaticT
        LabelInfoJobSelect.Text = My.Resources.Language.JobTimer_AddnewJobTimer

    End Sub
    ''' <summary>
    ''' Saves any pending timer, switches to the add page, and lists the .dpsjob files in the job
    ''' path that have no node yet. With A.dpsjob and B.dpsjob on disk and node SubnodeJob_A
    ''' present, only B is listed.
    ''' </summary>
    Private Sub Add1_Click(sender As Object, e As EventArgs)
        TabControl.SelectedTab = tpAddJobTimer
        If _myjobTimer IsNot Nothing AndAlso _mycontrol IsNot Nothing Then
            _myjobTimer = _mycontrol.QuateTorTimerSave(_myjobTimer)
            _timerList.WriteNewTimer(_myjobTimer)
        End If

        ListBox1.Items.Clear()
        Dim jobpath = GetJobPath()

        If IO.Directory.Exists(jobpath) Then
            For Each sFile As String In My.Computer.FileSystem.GetFiles(
                     jobpath, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, "*.dpsjob")

                ' InStrRev is 1-based and Substring is 0-based, so the result starts just after
                ' the last backslash. In "C:\jobs\A.dpsjob" the last backslash is at 8, and
                ' Substring(8) gives "A.dpsjob". With no backslash, InStrRev returns 0 and the
                ' string is kept whole.
                sFile = sFile.Substring(InStrRev(sFile, "\"))
                ' Replace removes every occurrence of ".dpsjob" in the name, not only the trailing
                ' extension.
                sFile = sFile.Replace(".dpsjob", "")

                Dim existflag As Boolean = False
                Dim jobTimerNode As TreeNode = Nothing
                For Each jobTimerNode In tvOptions.Nodes
                    If jobTimerNode.Name = "nodeJobTimer" Then
                        Exit For
                    End If
                Next

                Dim jobNodes = jobTimerNode?.Nodes
                For Each jobNode As TreeNode In jobNodes
                    ' Job nodes are named "SubnodeJob_" plus the job name, the same scheme used by
                    ' LoadQuateTorTimers and the double-click handler.
                    If jobNode.Name = "SubnodeJob_" & sFile Then existflag = True
                Next
                If existflag = False Then ListBox1.Items.Add(sFile)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Saves any pending edit first, asks for confirmation, and then removes the right-clicked
    ''' timer from the database, the in-memory list and the tree.
    ''' </summary>
    Private Sub Delete_Click(sender As Object, e As EventArgs)

        If _myjobTimer IsNot Nothing AndAlso _mycontrol IsNot Nothing Then
            _myjobTimer = _mycontrol.QuateTorTimerSave(_myjobTimer)
            _timerList.WriteNewTimer(_myjobTimer)
        End If

        Dim msg = System.Windows.Forms.MessageBox.Show(My.Resources.Language.JobTimer_Löschen,
            My.Resources.Language.JobTimer_TitelLöschen, MessageBoxButtons.YesNo)
        If msg = DialogResult.Yes Then
            ' Substring(11) strips the 11-character prefix "SubnodeJob_". For example,
            ' "SubnodeJob_Backup" becomes "Backup".
            _timerList.DeleteTimer(_myclickedNodes.Name.ToString.Substring(11))
            ' index is counted 1-based while scanning, so RemoveAt(index - 1) removes the matching
            ' entry.
            Dim index As Integer = 0
            For Each timer In _listofJobTimerFromDB
                index += 1
                If timer.JobName = _myclickedNodes.Name.ToString.Substring(11) Then Exit For
            Next
            _listofJobTimerFromDB.RemoveAt(index - 1)

            tvOptions.SelectedNode = _myclickedNodes
            tvOptions.Nodes.Remove(_myclickedNodes)
            ' Cleared so the next BeforeSelect does not write the deleted timer back to the
            ' database.
            _myjobTimer = Nothing
        Else
            Exit Sub
        End If

    End Sub


    ''' <summary>
    ''' Lets the caller see after the dialog closes that the connection was edited and validated
    ''' during this session.
    ''' </summary>
    Public ReadOnly Property DatasourceChanged As Boolean
        Get
            Return _datasourceChanged
        End Get
    End Property

    ''' <summary>
    ''' Resets the form for each showing. It fills the controls from settings, selects the general
    ''' page, and rebuilds the variable rows and job-timer nodes.
    ''' </summary>
    Private Sub Optionen_Load(sender As Object, e As EventArgs) Handles Me.Load
        With TabControl
            .SizeMode = TabSizeMode.Fixed
            ' A fixed 1-pixel tab height with button appearance hides the tab headers, so pages
            ' are chosen only through the tree.
            .ItemSize = New Size(0, 1)
            .Appearance = TabAppearance.Buttons
        End With

        tvOptions.ExpandAll()
        TabControl.SelectedTab = tpEnvironmentGeneral
        tvOptions.SelectedNode = tvOptions.Nodes("nodeEnvironment").Nodes("nodeEnvironmentGeneral")

        txtGlobalTimeout.Text = _settings.GlobalTimeout.ToString()

        For Each l As LanguageItems In cboLanguage.Items
            ' Selects the entry whose culture string equals the current setting, the empty string
            ' included.
            If l.Language = Options.Environment.General.Language Then
                cboLanguage.SelectedItem = l
                Exit For
            End If
        Next

        ' Tooltip on two lines: the UI culture and the formatting culture, each with its display
        ' name and code.
        Dim tooltip As String = String.Format("UI: {0}   ({1})" & vbCrLf & "IO: {2}   ({3})",
                                     System.Threading.Thread.CurrentThread.CurrentUICulture.DisplayName,
                                     System.Threading.Thread.CurrentThread.CurrentUICulture.Name,
                                     System.Threading.Thread.CurrentThread.CurrentCulture.DisplayName,
                                     System.Threading.Thread.CurrentThread.CurrentCulture.Name)
        ToolTip1.SetToolTip(cboLanguage, tooltip)


        txtGlobalTimeout.Text = _settings.GlobalTimeout.ToString()
        txtDbServer.Text = _settings.Server
        txtDbUser.Text = _settings.User
        txtDbPassword.Text = _settings.Password
        cboDbDatabase.Text = _settings.Database
        chkDbWindowsAuthentication.Checked = _settings.WindowsAuthentication
        ' These flags track edits made in this session only, so they start cleared.
        _datasourceChanged = False
        _dbValuesLoaded = False
        _dbValuesChanged = False

        ' A failed connection opens the login page already in edit mode.
        If Me.DbFail Then
            Dim node = tvOptions.Nodes("nodeDatabase").Nodes("nodeDatabaseLogin")
            node.EnsureVisible()
            tvOptions.SelectedNode = node
            TabControl.SelectedTab = tpDatabaseLogin
            Me.BeginEditDatabase()
        End If

        _listVariables.Clear()
        For Each var In QuateTorSettings.VariableGetList()
            ' AddNew appends a fresh row to the binding list and returns it, and the With block
            ' fills that row.
            With _listVariables.AddNew
                .Key = var.Key
                .Value = var.Value
                .Static = var.Static
            End With
        Next
        dgvVariables.DataSource = _listVariables

        Dim nodeJobTimer As TreeNode = Nothing
        For Each rootNode As TreeNode In tvOptions.Nodes
            If rootNode.Name = "nodeJobTimer" Then nodeJobTimer = rootNode
        Next

        If nodeJobTimer IsNot Nothing Then

            If nodeJobTimer.Nodes.Count > 0 Then
                For i As Integer = nodeJobTimer.Nodes.Count To 1 Step -1
                    Dim node = nodeJobTimer.Nodes(i - 1)
                    If node IsNot Nothing Then
                        tvOptions.Nodes.Remove(node)
                    End If
                Next
            End If
        End If

        ' After a connection failure, _timerList and _listofJobTimerFromDB stay Nothing until
        ' EndEditDatabase calls LoadQuateTorTimers.
        If Not Me.DbFail Then LoadQuateTorTimers()
        Me.DbFail = False
    End Sub
    ''' <summary>
    ''' Leaves edit mode and drops the saved connection snapshot so the next showing starts locked.
    ''' </summary>
    Private Sub OptionsForm_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        Me.DbEditEnabled = False

        txtDbServer.Tag = Nothing
    End Sub
    ''' <summary>
    ''' Drops any pending timer without saving it, reads the timers through a new TimerList, and
    ''' rebuilds the child nodes. A timer whose job file is missing is shown in red, and its tooltip
    ''' gets an extra line with the expected file path.
    ''' </summary>
    Private Sub LoadQuateTorTimers()
        _myjobTimer = Nothing
        _timerList = New TimerList(Me.GetNewDb(), _machine)
        _listofJobTimerFromDB = _timerList.GetTimerList(False, Me.GetNewDb())

        Dim foundNodes = tvOptions.Nodes.Find("nodeJobTimer", True)
        ' Find searches all levels. First throws if the designer's job-timer node is absent.
        Dim jobTimerNode = foundNodes.First()
        jobTimerNode.Nodes.Clear()
        Dim jobpath = GetJobPath()
        For Each timer In _listofJobTimerFromDB
            Dim timerNode As New TreeNode
            timerNode.Text = timer.JobName
            timerNode.Name = "SubnodeJob_" & timer.JobName
            timerNode.ToolTipText = My.Resources.Language.JobTimer_Rechtsklick
            timerNode.ContextMenu = _cmDelete
            If Not timer.JobExists Then
                timerNode.ForeColor = Color.Red
                timerNode.ToolTipText += String.Format("{0}Der Job '{1}' existiert nicht.", vbCrLf, IO.Path.Combine(jobpath, timer.JobName & ".dpsjob"))
            End If
            foundNodes(0).Nodes.Add(timerNode)
        Next
    End Sub
    ''' <summary>
    ''' Once the runtime page is loaded, the text box is preferred so unsaved edits count. Otherwise
    ''' the value is read from the database. If JOBPATH is empty, the application's startup folder
    ''' is used.
    ''' </summary>
    Private Function GetJobPath() As String
        Dim jobpath As String

        If _dbValuesLoaded Then
            jobpath = txtJobpath.Text
        Else
            jobpath = GetDbConfigValue("JOBPATH")
        End If

        If String.IsNullOrEmpty(jobpath) Then jobpath = Application.StartupPath
        Return jobpath
    End Function

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles cmdOK.Click

        ' A job path that does not exist only triggers a warning and moves focus to the field.
        If Me.txtJobpath.Text.Length > 0 Then
            If Not IO.Directory.Exists(Me.txtJobpath.Text) Then
                TabControl.SelectedTab = tpRuntimeGlobal
                txtJobpath.Focus()
                MsgBox(
                        My.Resources.Language.Msg_PathToJobsNotExists,
                        MsgBoxStyle.Exclamation,
                        My.Resources.Language.Global_Title
                )
            End If
        End If

        If _myjobTimer IsNot Nothing AndAlso _mycontrol IsNot Nothing Then
            _myjobTimer = _mycontrol.QuateTorTimerSave(_myjobTimer)
            _timerList.WriteNewTimer(_myjobTimer)
        End If

        ' Compared before the setting is overwritten on the next line, so the restart prompt below
        ' knows whether the language changed.
        Dim changeLanguage As Boolean = (Options.Environment.General.Language <> DirectCast(cboLanguage.SelectedItem, LanguageItems).Language)
        Options.Environment.General.Language = DirectCast(cboLanguage.SelectedItem, LanguageItems).Language

        If _datasourceChanged Then
            ' The connection is checked again with the current fields. On failure the dialog stays
            ' open on the login page, and the settings, variables and database values below are
            ' not saved.
            If Not Me.CheckDb() Then
                Dim node = tvOptions.Nodes("nodeDatabase").Nodes("nodeDatabaseLogin")
                node.EnsureVisible()
                tvOptions.SelectedNode = node
                TabControl.SelectedTab = tpDatabaseLogin
                Exit Sub
            End If

            _settings.Server = txtDbServer.Text
            _settings.WindowsAuthentication = chkDbWindowsAuthentication.Checked
            _settings.User = txtDbUser.Text
            _settings.Password = txtDbPassword.Text
            _settings.Database = cboDbDatabase.Text

        End If

        ' Val reads the leading number: "30s" gives 30, and text with no leading digits gives 0.
        _settings.GlobalTimeout = CInt(Val(txtGlobalTimeout.Text))

        ' Variables are cleared and rewritten from the grid. Rows without a key, such as an
        ' untouched new row, are skipped.
        QuateTorSettings.VariableClear()
        For Each var In _listVariables
            If var.Key Is Nothing Then Continue For
            If var.Value Is Nothing Then var.Value = ""
            QuateTorSettings.Variable(var.Key) = CStr(var.Value)
            QuateTorSettings.VariableStatic(var.Key) = var.Static
        Next

        _settings.Save()
        QuateTorSettings.Save()

        If _dbValuesChanged Then

            SetDbConfigValue("WORKDIR", txtWorkdir.Text)
            ' The form shows seconds and the database stores milliseconds, so "5" is written as
            ' "5000".
            SetDbConfigValue("TIMERINTERVALL", (Val(txtTimerintervall.Text) * 1000).ToString())
            SetDbConfigValue("TIMETOSTART", txtTimeToStart.Text)
            SetDbConfigValue("TIMETOSTOP", txtTimeToStop.Text)
            SetDbConfigValue("JOBPATH", txtJobpath.Text)
            ' CInt(True) is -1 in VB, so Math.Abs stores "1" when checked and "0" when unchecked.
            SetDbConfigValue("DEBUG", Math.Abs(CInt(chkDebug.Checked)).ToString())

        End If

        ' The language is persisted to the user settings before any restart, so the restarted
        ' process picks it up.
        My.Settings.Language = Options.Environment.General.Language
        My.Settings.Save()


        If changeLanguage Then
            If MsgBox(
                My.Resources.Language.Msg_Restart,
                MsgBoxStyle.OkCancel Or MsgBoxStyle.Information,
                My.Resources.Language.Global_Title
                ) = MsgBoxResult.Ok Then
                Application.Restart()
            End If
        End If

        DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Selecting a parent node other than the job-timer root moves the selection to its first
    ''' child. This raises AfterSelect again for the child, and Exit Sub stops the parent from being
    ''' handled. The Do While runs at most once.
    ''' </summary>
    Private Sub tvOptionen_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvOptions.AfterSelect
        Dim node As TreeNode = e.Node

        If node.Name <> "nodeJobTimer" Then
            Do While (node.Nodes.Count > 0)
                node = node.Nodes(0)
                tvOptions.SelectedNode = node
                Exit Sub
            Loop
        End If

        Select Case (node.Name)
            Case "nodeEnvironmentGeneral"
                TabControl.SelectedTab = tpEnvironmentGeneral
            Case "nodeDatabaseLogin"
                TabControl.SelectedTab = tpDatabaseLogin
            Case "nodeRuntimeGlobal"
                ' Runtime values live in the database and are read on the first visit only. If the
                ' connection fails, the user is sent to the login page in edit mode.
                If Not _dbValuesLoaded Then
                    If Not CheckDb() Then

                        Dim selectnode = tvOptions.Nodes("nodeDatabase").Nodes("nodeDatabaseLogin")
                        selectnode.EnsureVisible()
                        tvOptions.SelectedNode = selectnode
                        TabControl.SelectedTab = tpDatabaseLogin
                        BeginEditDatabase()
                        Exit Sub
                    End If
                    txtWorkdir.Text = GetDbConfigValue("WORKDIR")
                    ' Milliseconds are converted to seconds, and CInt rounds halves to even.
                    ' "5000" gives 5, and "2500" gives 2. Empty or zero gives 0, which is then
                    ' replaced by the default of 4.
                    Dim timerintervall As Integer = CInt(Val(GetDbConfigValue("TIMERINTERVALL")) / 1000)
                    If timerintervall = 0 Then timerintervall = 4

                    txtTimerintervall.Text = timerintervall.ToString()
                    txtTimeToStart.Text = GetDbConfigValue("TIMETOSTART")
                    txtTimeToStop.Text = GetDbConfigValue("TIMETOSTOP")
                    txtJobpath.Text = GetDbConfigValue("JOBPATH")
                    ' Any nonzero stored DEBUG value checks the box.
                    chkDebug.Checked = Val(GetDbConfigValue("DEBUG")) <> 0

                    ' These flags are set after the fields are filled, so the change events
                    ' from loading do not count as user edits.
                    _dbValuesLoaded = True
                    _dbValuesChanged = False

                End If
                TabControl.SelectedTab = tpRuntimeGlobal

            Case "nodeRuntimeLocal"
                TabControl.SelectedTab = tpRuntimeLocal
            Case "nodeJobTimer"

                ' Shows the same list of unassigned job files as the "New" menu.
                TabControl.SelectedTab = tpAddJobTimer

                ListBox1.Items.Clear()

                Dim jobpath = GetJobPath()

                If IO.Directory.Exists(jobpath) Then
                    For Each sFile As String In My.Computer.FileSystem.GetFiles(
                             jobpath, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, "*.dpsjob")

                        sFile = sFile.Substring(InStrRev(sFile, "\"))
                        sFile = sFile.Replace(".dpsjob", "")

                        Dim existflag As Boolean = False

                        Dim jobTimerNode As TreeNode = Nothing
                        For Each jobTimerNode In tvOptions.Nodes
                            If jobTimerNode.Name = "nodeJobTimer" Then
                                Exit For
                            End If
                        Next

                        Dim jobNodes = jobTimerNode?.Nodes
                        For Each jobNode As TreeNode In jobNodes
                            If jobNode.Name = "SubnodeJob_" & sFile Then existflag = True
                        Next
                        If existflag = False Then ListBox1.Items.Add(sFile)
                    Next
                End If

            Case Else

                ' Only child nodes reach this point, meaning job timers. The timer whose JobName
                ' matches the node text is shown in a fresh editor, and _myjobTimer records it so
                ' the next switch saves it.
                If e.Node.Parent IsNot Nothing Then
                    TabControl.SelectedTab = TabPageJobTimer

                    For Each timer As QuateTorTimer In _listofJobTimerFromDB
                        If timer.JobName = e.Node.Text Then
                            _mycontrol = NewJobTimeplaner()

                            _mycontrol?.ShowMyJob(timer)
                            _myjobTimer = timer
                            Exit For
                        End If

                    Next
                End If
        End Select

    End Sub


#Region "Dirs"

    ''' <summary>
    ''' Used with BeginInvoke so the combo box text changes after the current event returns, rather
    ''' than while the combo box is still handling its own selection change.
    ''' </summary>
    Private Delegate Sub ChangeComboBoxTextDelegate(sender As ComboBox, txt As String)

    Private Sub ChangeComboBoxText(sender As ComboBox, txt As String)
        sender.Text = txt
    End Sub

    ''' <summary>
    ''' The dialog opens on the current path. ShowDialog returns a nullable Boolean, and
    ''' GetValueOrDefault treats Nothing as a cancel.
    ''' </summary>
    Private Sub cmdJobpath_Click(sender As Object, e As EventArgs) Handles cmdJobpath.Click
        Dim fb As New SOLROTIA.FrameWork.Common.Dialogs.FolderBrowserDialog

        With fb
            .UseDescriptionForTitle = True
            .Description = My.Resources.Language.Options_PathToJobsDialogDescription
            .ShowNewFolderButton = True
            .SelectedPath = txtJobpath.Text
            If .ShowDialog().GetValueOrDefault() Then txtJobpath.Text = .SelectedPath
        End With
    End Sub
    Private Sub cmdWorkdir_Click(sender As Object, e As EventArgs) Handles cmdWorkdir.Click
        Dim fb As New SOLROTIA.FrameWork.Common.Dialogs.FolderBrowserDialog

        With fb
            .UseDescriptionForTitle = True
            .Description = My.Resources.Language.Options_WorkdirDialogDescription
            .ShowNewFolderButton = True
            .SelectedPath = txtWorkdir.Text
            If .ShowDialog().GetValueOrDefault() Then txtWorkdir.Text = .SelectedPath
        End With

    End Sub
#End Region

    Private Sub dgvVariables_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvVariables.CellClick

        Dim dgv = TryCast(sender, DataGridView)
        ' A click on the row header switches to full-row selection. A cell click enters edit mode
        ' at once. Checkbox columns are left alone so a click toggles them. A click on a column header
        ' (row -1) is left to the grid.
        If e.RowIndex = -1 Then Exit Sub
        If e.ColumnIndex = -1 Then
            dgv.EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
            dgv.EndEdit()
            dgv.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            dgv.Rows(e.RowIndex).Selected = True
        Else
            If dgv.Columns(e.ColumnIndex).ValueType Is GetType(Boolean) Then Exit Sub
            ' Already in EditOnEnter, the grid starts editing by itself.
            If dgv.EditMode = DataGridViewEditMode.EditOnEnter Then Exit Sub

            dgv.EditMode = DataGridViewEditMode.EditOnEnter
            dgv.SelectionMode = DataGridViewSelectionMode.CellSelect
            dgv.Rows(e.RowIndex).Selected = False

            dgv.BeginEdit(False)
        End If
    End Sub
    ''' <summary>
    ''' Also fires while AfterSelect fills the fields, which is why AfterSelect clears the flag
    ''' afterwards.
    ''' </summary>
    Private Sub DbValues_Changed(sender As Object, e As EventArgs) Handles txtWorkdir.TextChanged, txtTimerintervall.TextChanged, txtTimeToStart.TextChanged, txtTimeToStop.TextChanged, txtJobpath.TextChanged, chkDebug.CheckedChanged
        _dbValuesChanged = True
    End Sub
    Private Sub chkWindowsAuthentication_CheckedChanged(sender As Object, e As EventArgs) Handles chkDbWindowsAuthentication.CheckedChanged
        ' User and password are enabled only in edit mode (txtDbServer enabled) and when Windows
        ' authentication is off. DbEditEnabled applies the same rule.
        txtDbUser.Enabled = Not chkDbWindowsAuthentication.Checked And txtDbServer.Enabled
        txtDbPassword.Enabled = txtDbUser.Enabled
    End Sub

    ''' <summary>
    ''' Databases are queried with the unsaved connection fields. The "new database" entry is added
    ''' last so the list always ends with it.
    ''' </summary>
    Private Sub cboDbDatabase_DropDown(sender As Object, e As EventArgs) Handles cboDbDatabase.DropDown
        cboDbDatabase.Items.Clear()
        cboDbDatabase.Items.AddRange(GetNewDb().GetDatabases().ToArray())
        cboDbDatabase.Items.Add(My.Resources.Language.Options_cboDbDatabase_NewDatabase)
    End Sub
    ''' <summary>
    ''' Picking the "new database" entry clears the text, asks for a name, and rejects names already
    ''' in the list, ignoring case. It then creates the database. Any other choice checks the named
    ''' database instead.
    ''' </summary>
    Private Sub cboSqlDatabase_SelectedValueChanged(sender As Object, e As EventArgs) Handles cboDbDatabase.SelectedValueChanged
        Dim db = ""
        Dim isNew As Boolean = False
        If cboDbDatabase.Text.Equals(My.Resources.Language.Options_cboDbDatabase_NewDatabase) Then
            BeginInvoke(New ChangeComboBoxTextDelegate(AddressOf ChangeComboBoxText), cboDbDatabase, "")
            isNew = True
            db = InputBox(My.Resources.Language.OptionsForm_Msg_NameOfTheNewDatabase, My.Resources.Language.Global_Title)
            If String.IsNullOrEmpty(db) Then
                Exit Sub
            End If
            Dim existingDatabases As New List(Of String)
            ' The list includes the "new database" entry itself, so typing that text is rejected
            ' as well.
            For Each existingDatabase In cboDbDatabase.Items
                existingDatabases.Add(existingDatabase.ToString())
            Next

            If existingDatabases.Contains(db, StringComparer.OrdinalIgnoreCase) Then
                MsgBox(String.Format(My.Resources.Language.OptionsForm_Msg_DatabaseAlreadyExists, db), vbCritical, My.Resources.Language.Global_Title)
                Exit Sub
            End If
        Else
            If String.IsNullOrEmpty(cboDbDatabase.Text.Trim()) Then Exit Sub
            db = cboDbDatabase.Text
        End If

        Dim ok As Boolean = GetNewDb().DbCheckOrCreate(
            isNew, txtDbServer.Text, db,
            chkDbWindowsAuthentication.Checked, txtDbUser.Text, txtDbPassword.Text, "", True)

        If ok Then
            If isNew Then
                ' Inserting at Count - 1 keeps the "new database" entry last: [A, B, new] becomes
                ' [A, B, db, new].
                cboDbDatabase.Items.Insert(cboDbDatabase.Items.Count - 1, db)
                BeginInvoke(New ChangeComboBoxTextDelegate(AddressOf ChangeComboBoxText), cboDbDatabase, db)
            End If

        Else
            ' On failure the combo box text is cleared.
            BeginInvoke(New ChangeComboBoxTextDelegate(AddressOf ChangeComboBoxText), cboDbDatabase, "")
        End If
    End Sub

    Private Sub cmdTryConnect_Click(sender As Object, e As EventArgs) Handles cmdTryConnect.Click
        If CheckDb() Then
            MsgBox(My.Resources.Language.Msg_ConnectionOk, vbInformation, My.Resources.Language.Global_Title)
        End If
    End Sub
    Private Sub cmdEditDatabase_Click(sender As Object, e As EventArgs) Handles cmdEditDatabase.Click

        ' Toggles edit mode. While editing, the button reads OK and commits through
        ' EndEditDatabase.
        If DbEditEnabled Then
            EndEditDatabase()
        Else
            BeginEditDatabase()
        End If
    End Sub

    ''' <summary>
    ''' Snapshots the connection fields into txtDbServer.Tag so Cancel can restore them, then locks
    ''' the rest of the form.
    ''' </summary>
    Private Sub BeginEditDatabase()
        Dim old As New Dictionary(Of String, Object)
        old.Add("Server", txtDbServer.Text)
        old.Add("WindowsAuthentication", chkDbWindowsAuthentication.Checked)
        old.Add("User", txtDbUser.Text)
        old.Add("Password", txtDbPassword.Text)
        old.Add("Database", cboDbDatabase.Text)
        txtDbServer.Tag = old

        Me.DbEditEnabled = True
    End Sub
    ''' <summary>
    ''' Edit mode ends only if the new connection works. Runtime values are then marked stale so
    ''' they are reread, and the timers are reloaded from the new database.
    ''' </summary>
    Private Sub EndEditDatabase()

        If Me.CheckDb() Then

            Me.DbEditEnabled = False

            txtDbServer.Tag = Nothing
            _datasourceChanged = True
            _dbValuesChanged = False
            _dbValuesLoaded = False

            Me.LoadQuateTorTimers()
        End If
    End Sub

    Private Sub cmdEditDatabaseCancel_Click(sender As Object, e As EventArgs) Handles cmdEditDatabaseCancel.Click

        ' With no snapshot, the fields are left as they are and only edit mode ends.
        Dim old = TryCast(txtDbServer.Tag, Dictionary(Of String, Object))
        If old IsNot Nothing Then

            txtDbServer.Text = CStr(old("Server"))
            txtDbUser.Text = CStr(old("User"))
            txtDbPassword.Text = CStr(old("Password"))
            cboDbDatabase.Text = CStr(old("Database"))
            chkDbWindowsAuthentication.Checked = CBool(old("WindowsAuthentication"))

        End If

        Me.DbEditEnabled = False


    End Sub

    ''' <summary>
    ''' The edit state is stored only as txtDbServer.Enabled. Turning it on disables the tree and
    ''' OK, so the user cannot leave the login page with an unchecked connection.
    ''' </summary>
    Private Property DbEditEnabled As Boolean
        Get
            Return txtDbServer.Enabled
        End Get
        Set(value As Boolean)
            If value Then
                tvOptions.Enabled = False
                cmdOK.Enabled = False
                cmdEditDatabase.Text = My.Resources.Language.Options_cmdOk
                cmdEditDatabaseCancel.Visible = True
                txtDbServer.Enabled = True
            Else
                tvOptions.Enabled = True
                cmdOK.Enabled = True
                cmdEditDatabase.Text = My.Resources.Language.Options_cmdEditDatabase
                cmdEditDatabaseCancel.Visible = False
                txtDbServer.Enabled = False
            End If

            chkDbWindowsAuthentication.Enabled = txtDbServer.Enabled
            txtDbUser.Enabled = Not chkDbWindowsAuthentication.Checked And txtDbServer.Enabled
            txtDbPassword.Enabled = txtDbUser.Enabled
            cboDbDatabase.Enabled = txtDbServer.Enabled
        End Set
    End Property

#Region "Db Helpers"

    ''' <summary>
    ''' Checks the connection built from the current form fields, with the create flag False.
    ''' </summary>
    Private Function CheckDb() As Boolean
        Return Me.GetNewDb().DbCheckOrCreate(False, "", True)
    End Function
    Private Function GetDbConfigValue(ByVal paramName As String) As String
        Dim value As String = ""
        ' Each read opens a new database object from the current form fields.
        GetNewDb().GetConfigValue(paramName, "", value, "")
        Return value
    End Function
    ''' <summary>
    ''' A new object for each call, built from the form fields rather than the saved settings, so
    ''' tests and queries use unsaved edits.
    ''' </summary>
    Private Function GetNewDb() As QuateTorDatabase

        Return New QuateTorDatabase(_settings) With {.Server = txtDbServer.Text,
              .IntegratedSecurity = chkDbWindowsAuthentication.Checked, .User = txtDbUser.Text,
              .Password = txtDbPassword.Text, .Database = cboDbDatabase.Text}

    End Function
    Private Sub SetDbConfigValue(ByVal paramName As String, ByVal value As String)
        ' Writes always pass "GLOBAL" as the scope argument.
        GetNewDb().SetConfigValue(paramName, "GLOBAL", value)
    End Sub

#End Region

    ''' <summary>
    ''' Runs before the selection moves. Leaving a job node (Case Else) saves the editor's contents
    ''' into the database, and leaving the job-timer root shows the add page. The other cases do
    ''' nothing.
    ''' </summary>
    Private Sub tvOptions_BeforeSelect(sender As Object, e As TreeViewCancelEventArgs) Handles tvOptions.BeforeSelect
        Dim selected_node = tvOptions.SelectedNode

        If selected_node Is Nothing Then Exit Sub
        Select Case selected_node.Name
            Case "nodeEnvironmentGeneral"
            Case "nodeDatabaseLogin"
            Case "nodeRuntimeGlobal"
            Case "nodeRuntimeLocal"
            Case "nodeJobTimer"
                TabControl.SelectedTab = tpAddJobTimer

            Case "nodeAddJobTimer"

            Case Else

                If _mycontrol IsNot Nothing AndAlso _myjobTimer IsNot Nothing Then

                    _myjobTimer = _mycontrol.QuateTorTimerSave(_myjobTimer)
                    _timerList.WriteNewTimer(_myjobTimer)
                End If

        End Select

    End Sub
    Private Sub tvOptions_NodeMouseClick_1(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvOptions.NodeMouseClick

        ' A right-click does not change the selected node, so the node is remembered here for
        ' Delete_Click.
        If e.Button = MouseButtons.Right Then
            _myclickedNodes = e.Node
        End If

    End Sub
    ''' <summary>
    ''' Adds a node for the double-clicked job file and selects it. The selection raises
    ''' BeforeSelect, which saves the previously edited timer while _myjobTimer still refers to it.
    ''' Only after that is _myjobTimer replaced by the new timer.
    ''' </summary>
    Private Sub ListBox1_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseDoubleClick

        Dim index As Integer = ListBox1.IndexFromPoint(e.Location)

        If index = -1 Then Exit Sub

        Dim timerNode As New TreeNode
        timerNode.Text = ListBox1.Items(index).ToString
        timerNode.Name = "SubnodeJob_" & ListBox1.Items(index).ToString
        timerNode.ToolTipText = My.Resources.Language.JobTimer_Rechtsklick
        timerNode.ContextMenu = _cmDelete

        Dim foundNodes = tvOptions.Nodes.Find("nodeJobTimer", True)

        foundNodes(0).Nodes.Add(timerNode)
        tvOptions.SelectedNode = timerNode
        Dim newTimer As New QuateTorTimer(ListBox1.Items(index).ToString, Nothing, True)

        _myjobTimer = newTimer

        _mycontrol = NewJobTimeplaner()
        ListBox1.Items.RemoveAt(index)

        ' Added to the list so later selections of the node find the timer. It reaches the
        ' database at the next save point.
        _listofJobTimerFromDB.Add(newTimer)

    End Sub
    ''' <summary>
    ''' Combo box entry. ToString returns Text, which is the culture's native name (for example,
    ''' "de-DE" shows as "Deutsch (Deutschland)") or the "same as Windows" text for an empty
    ''' culture.
    ''' </summary>
    Private Class LanguageItems
        Public Property Text As String
        Public Property Language As String
        Public Sub New(ByVal language As String)
            If Not language Is Nothing AndAlso language.Length > 0 Then
                Me.Text = System.Globalization.CultureInfo.GetCultureInfo(language).NativeName
            Else
                Me.Text = My.Resources.Language.LanguageItems_SameAsMicrosoftWindows
            End If
            Me.Language = language
        End Sub
        Public Overrides Function ToString() As String
            Return Me.Text
        End Function
    End Class
    ''' <summary>
    ''' Tree view that asks uxtheme to draw it with the "explorer" visual style.
    ''' </summary>
    Public Class NativeTreeView
        Inherits TreeView

        ''' <summary>
        ''' The theme is set in CreateHandle so it is applied again whenever the handle is
        ''' recreated. Without uxtheme (Mono) the tree keeps its plain look.
        ''' </summary>
        Protected Overrides Sub CreateHandle()
            MyBase.CreateHandle()
            Try
                SetWindowTheme(Handle, "explorer", Nothing)
            Catch ex As DllNotFoundException
            End Try
        End Sub

        ''' <summary>
        ''' Passing Nothing for pszSubIdList sends a null pointer for the third argument.
        ''' </summary>
        <Runtime.InteropServices.DllImport("uxtheme.dll",
                                       CharSet:=Runtime.InteropServices.CharSet.Unicode)>
        Private Shared Function SetWindowTheme(
        ByVal hWnd As System.IntPtr,
        ByVal pszSubAppName As String,
        ByVal pszSubIdList As String
                                          ) As Integer
        End Function
    End Class

End Class
