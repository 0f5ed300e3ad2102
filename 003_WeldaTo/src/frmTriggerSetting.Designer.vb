<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTriggerSetting
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.dgvUsers = New System.Windows.Forms.DataGridView()
        Me.chkUser = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colUser = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colUserID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvGroups = New System.Windows.Forms.DataGridView()
        Me.chkGroup = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colGroupName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colGroupID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblUser = New System.Windows.Forms.Label()
        Me.lblGroups = New System.Windows.Forms.Label()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.lblTriggerType = New System.Windows.Forms.Label()
        Me.cboTriggerType = New System.Windows.Forms.ComboBox()
        Me.grpSQL = New System.Windows.Forms.GroupBox()
        Me.lblSQLServer = New System.Windows.Forms.Label()
        Me.cboSQLServer = New System.Windows.Forms.ComboBox()
        Me.txtJobName = New System.Windows.Forms.TextBox()
        Me.lblJobName = New System.Windows.Forms.Label()
        Me.grpFiles = New System.Windows.Forms.GroupBox()
        Me.lblFileExtensions = New System.Windows.Forms.Label()
        Me.txtExtensions = New System.Windows.Forms.TextBox()
        Me.lblRootFolder = New System.Windows.Forms.Label()
        Me.cmdSelectFolder = New System.Windows.Forms.Button()
        Me.txtFolder = New System.Windows.Forms.TextBox()
        Me.txtTriggerName = New System.Windows.Forms.TextBox()
        Me.lblTriggername = New System.Windows.Forms.Label()
        Me.flpSettings = New System.Windows.Forms.FlowLayoutPanel()
        Me.grpMenue = New System.Windows.Forms.GroupBox()
        Me.txtMenuename = New System.Windows.Forms.TextBox()
        Me.lblMenuname = New System.Windows.Forms.Label()
        Me.grpPermissions = New System.Windows.Forms.GroupBox()
        Me.grpWorkflow = New System.Windows.Forms.GroupBox()
        Me.lblDestinationWorkflow = New System.Windows.Forms.Label()
        Me.cboTargetWorkflow = New System.Windows.Forms.ComboBox()
        Me.lblTargetState = New System.Windows.Forms.Label()
        Me.lblSourceState = New System.Windows.Forms.Label()
        Me.lblWorkflow = New System.Windows.Forms.Label()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.cboDestination = New System.Windows.Forms.ComboBox()
        Me.cboSource = New System.Windows.Forms.ComboBox()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.cboWorkflow = New System.Windows.Forms.ComboBox()
        Me.dgvWorkflow = New System.Windows.Forms.DataGridView()
        Me.colSourcestate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDestinationState = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fraGeneral = New System.Windows.Forms.GroupBox()
        Me.lblPriority = New System.Windows.Forms.Label()
        Me.numPriority = New System.Windows.Forms.NumericUpDown()
        Me.chkWriteMachineName = New System.Windows.Forms.CheckBox()
        CType(Me.dgvUsers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvGroups, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpSQL.SuspendLayout()
        Me.grpFiles.SuspendLayout()
        Me.flpSettings.SuspendLayout()
        Me.grpMenue.SuspendLayout()
        Me.grpPermissions.SuspendLayout()
        Me.grpWorkflow.SuspendLayout()
        CType(Me.dgvWorkflow, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraGeneral.SuspendLayout()
        CType(Me.numPriority, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvUsers
        '
        Me.dgvUsers.AllowUserToAddRows = False
        Me.dgvUsers.AllowUserToDeleteRows = False
        Me.dgvUsers.AllowUserToResizeColumns = False
        Me.dgvUsers.AllowUserToResizeRows = False
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        Me.dgvUsers.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvUsers.BackgroundColor = System.Drawing.Color.White
        Me.dgvUsers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvUsers.ColumnHeadersVisible = False
        Me.dgvUsers.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.chkUser, Me.colUser, Me.colUserID})
        Me.dgvUsers.GridColor = System.Drawing.Color.White
        Me.dgvUsers.Location = New System.Drawing.Point(328, 39)
        Me.dgvUsers.Name = "dgvUsers"
        Me.dgvUsers.RowHeadersVisible = False
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.White
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black
        Me.dgvUsers.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvUsers.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvUsers.Size = New System.Drawing.Size(300, 150)
        Me.dgvUsers.TabIndex = 10
        '
        'chkUser
        '
        Me.chkUser.DataPropertyName = "Flag"
        Me.chkUser.HeaderText = ""
        Me.chkUser.Name = "chkUser"
        Me.chkUser.Width = 25
        '
        'colUser
        '
        Me.colUser.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colUser.DataPropertyName = "DisplayMember"
        Me.colUser.HeaderText = "[User]"
        Me.colUser.Name = "colUser"
        Me.colUser.ReadOnly = True
        '
        'colUserID
        '
        Me.colUserID.DataPropertyName = "ValueMember"
        Me.colUserID.HeaderText = "UserID"
        Me.colUserID.Name = "colUserID"
        Me.colUserID.ReadOnly = True
        Me.colUserID.Visible = False
        '
        'dgvGroups
        '
        Me.dgvGroups.AllowUserToAddRows = False
        Me.dgvGroups.AllowUserToDeleteRows = False
        Me.dgvGroups.AllowUserToResizeColumns = False
        Me.dgvGroups.AllowUserToResizeRows = False
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.White
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Black
        Me.dgvGroups.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvGroups.BackgroundColor = System.Drawing.Color.White
        Me.dgvGroups.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvGroups.ColumnHeadersVisible = False
        Me.dgvGroups.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.chkGroup, Me.colGroupName, Me.colGroupID})
        Me.dgvGroups.GridColor = System.Drawing.Color.White
        Me.dgvGroups.Location = New System.Drawing.Point(10, 39)
        Me.dgvGroups.Name = "dgvGroups"
        Me.dgvGroups.RowHeadersVisible = False
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.Color.White
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.Black
        Me.dgvGroups.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvGroups.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvGroups.Size = New System.Drawing.Size(300, 150)
        Me.dgvGroups.TabIndex = 9
        '
        'chkGroup
        '
        Me.chkGroup.DataPropertyName = "Flag"
        Me.chkGroup.HeaderText = ""
        Me.chkGroup.Name = "chkGroup"
        Me.chkGroup.Width = 25
        '
        'colGroupName
        '
        Me.colGroupName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colGroupName.DataPropertyName = "Displaymember"
        Me.colGroupName.HeaderText = "[Gruppe]"
        Me.colGroupName.Name = "colGroupName"
        Me.colGroupName.ReadOnly = True
        '
        'colGroupID
        '
        Me.colGroupID.DataPropertyName = "ValueMember"
        Me.colGroupID.HeaderText = "GroupID"
        Me.colGroupID.Name = "colGroupID"
        Me.colGroupID.ReadOnly = True
        Me.colGroupID.Visible = False
        '
        'lblUser
        '
        Me.lblUser.AutoSize = True
        Me.lblUser.Location = New System.Drawing.Point(325, 23)
        Me.lblUser.Name = "lblUser"
        Me.lblUser.Size = New System.Drawing.Size(55, 13)
        Me.lblUser.TabIndex = 3
        Me.lblUser.Text = "[Benutzer]"
        '
        'lblGroups
        '
        Me.lblGroups.AutoSize = True
        Me.lblGroups.Location = New System.Drawing.Point(7, 23)
        Me.lblGroups.Name = "lblGroups"
        Me.lblGroups.Size = New System.Drawing.Size(54, 13)
        Me.lblGroups.TabIndex = 2
        Me.lblGroups.Text = "[Gruppen]"
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(418, 501)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(122, 28)
        Me.cmdOk.TabIndex = 17
        Me.cmdOk.Text = "[Ok]"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(546, 501)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(122, 28)
        Me.cmdCancel.TabIndex = 18
        Me.cmdCancel.Text = "[Abbrechen]"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'lblTriggerType
        '
        Me.lblTriggerType.AutoSize = True
        Me.lblTriggerType.Location = New System.Drawing.Point(383, 22)
        Me.lblTriggerType.Name = "lblTriggerType"
        Me.lblTriggerType.Size = New System.Drawing.Size(40, 13)
        Me.lblTriggerType.TabIndex = 5
        Me.lblTriggerType.Text = "[Type:]"
        '
        'cboTriggerType
        '
        Me.cboTriggerType.DisplayMember = "DisplayMember"
        Me.cboTriggerType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTriggerType.FormattingEnabled = True
        Me.cboTriggerType.Location = New System.Drawing.Point(456, 19)
        Me.cboTriggerType.Name = "cboTriggerType"
        Me.cboTriggerType.Size = New System.Drawing.Size(172, 21)
        Me.cboTriggerType.TabIndex = 3
        Me.cboTriggerType.ValueMember = "ValueMember"
        '
        'grpSQL
        '
        Me.grpSQL.Controls.Add(Me.lblSQLServer)
        Me.grpSQL.Controls.Add(Me.cboSQLServer)
        Me.grpSQL.Location = New System.Drawing.Point(3, 3)
        Me.grpSQL.Name = "grpSQL"
        Me.grpSQL.Size = New System.Drawing.Size(642, 56)
        Me.grpSQL.TabIndex = 7
        Me.grpSQL.TabStop = False
        Me.grpSQL.Text = "[Datenbank]"
        '
        'lblSQLServer
        '
        Me.lblSQLServer.AutoSize = True
        Me.lblSQLServer.Location = New System.Drawing.Point(7, 26)
        Me.lblSQLServer.Name = "lblSQLServer"
        Me.lblSQLServer.Size = New System.Drawing.Size(44, 13)
        Me.lblSQLServer.TabIndex = 4
        Me.lblSQLServer.Text = "[Server]"
        '
        'cboSQLServer
        '
        Me.cboSQLServer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSQLServer.FormattingEnabled = True
        Me.cboSQLServer.Location = New System.Drawing.Point(111, 23)
        Me.cboSQLServer.Name = "cboSQLServer"
        Me.cboSQLServer.Size = New System.Drawing.Size(517, 21)
        Me.cboSQLServer.TabIndex = 5
        '
        'txtJobName
        '
        Me.txtJobName.Location = New System.Drawing.Point(111, 45)
        Me.txtJobName.Name = "txtJobName"
        Me.txtJobName.Size = New System.Drawing.Size(155, 20)
        Me.txtJobName.TabIndex = 2
        '
        'lblJobName
        '
        Me.lblJobName.AutoSize = True
        Me.lblJobName.Location = New System.Drawing.Point(7, 48)
        Me.lblJobName.Name = "lblJobName"
        Me.lblJobName.Size = New System.Drawing.Size(56, 13)
        Me.lblJobName.TabIndex = 8
        Me.lblJobName.Text = "[Jobname]"
        '
        'grpFiles
        '
        Me.grpFiles.Controls.Add(Me.lblFileExtensions)
        Me.grpFiles.Controls.Add(Me.txtExtensions)
        Me.grpFiles.Controls.Add(Me.lblRootFolder)
        Me.grpFiles.Controls.Add(Me.cmdSelectFolder)
        Me.grpFiles.Controls.Add(Me.txtFolder)
        Me.grpFiles.Location = New System.Drawing.Point(3, 65)
        Me.grpFiles.Name = "grpFiles"
        Me.grpFiles.Size = New System.Drawing.Size(642, 81)
        Me.grpFiles.TabIndex = 9
        Me.grpFiles.TabStop = False
        Me.grpFiles.Text = "[Files]"
        '
        'lblFileExtensions
        '
        Me.lblFileExtensions.AutoSize = True
        Me.lblFileExtensions.Location = New System.Drawing.Point(7, 48)
        Me.lblFileExtensions.Name = "lblFileExtensions"
        Me.lblFileExtensions.Size = New System.Drawing.Size(81, 13)
        Me.lblFileExtensions.TabIndex = 12
        Me.lblFileExtensions.Text = "[Erweiterungen]"
        '
        'txtExtensions
        '
        Me.txtExtensions.Location = New System.Drawing.Point(111, 45)
        Me.txtExtensions.Name = "txtExtensions"
        Me.txtExtensions.Size = New System.Drawing.Size(517, 20)
        Me.txtExtensions.TabIndex = 7
        '
        'lblRootFolder
        '
        Me.lblRootFolder.AutoSize = True
        Me.lblRootFolder.Location = New System.Drawing.Point(7, 22)
        Me.lblRootFolder.Name = "lblRootFolder"
        Me.lblRootFolder.Size = New System.Drawing.Size(67, 13)
        Me.lblRootFolder.TabIndex = 10
        Me.lblRootFolder.Text = "[Verzeichnis]"
        '
        'cmdSelectFolder
        '
        Me.cmdSelectFolder.Location = New System.Drawing.Point(590, 18)
        Me.cmdSelectFolder.Name = "cmdSelectFolder"
        Me.cmdSelectFolder.Size = New System.Drawing.Size(38, 20)
        Me.cmdSelectFolder.TabIndex = 6
        Me.cmdSelectFolder.Text = "..."
        Me.cmdSelectFolder.UseVisualStyleBackColor = True
        '
        'txtFolder
        '
        Me.txtFolder.Location = New System.Drawing.Point(111, 19)
        Me.txtFolder.Name = "txtFolder"
        Me.txtFolder.ReadOnly = True
        Me.txtFolder.Size = New System.Drawing.Size(473, 20)
        Me.txtFolder.TabIndex = 10
        Me.txtFolder.TabStop = False
        '
        'txtTriggerName
        '
        Me.txtTriggerName.Location = New System.Drawing.Point(111, 19)
        Me.txtTriggerName.Name = "txtTriggerName"
        Me.txtTriggerName.Size = New System.Drawing.Size(155, 20)
        Me.txtTriggerName.TabIndex = 1
        '
        'lblTriggername
        '
        Me.lblTriggername.AutoSize = True
        Me.lblTriggername.Location = New System.Drawing.Point(7, 22)
        Me.lblTriggername.Name = "lblTriggername"
        Me.lblTriggername.Size = New System.Drawing.Size(69, 13)
        Me.lblTriggername.TabIndex = 11
        Me.lblTriggername.Text = "[Triggerame:]"
        '
        'flpSettings
        '
        Me.flpSettings.AutoScroll = True
        Me.flpSettings.Controls.Add(Me.grpSQL)
        Me.flpSettings.Controls.Add(Me.grpFiles)
        Me.flpSettings.Controls.Add(Me.grpMenue)
        Me.flpSettings.Controls.Add(Me.grpPermissions)
        Me.flpSettings.Controls.Add(Me.grpWorkflow)
        Me.flpSettings.Location = New System.Drawing.Point(12, 123)
        Me.flpSettings.Name = "flpSettings"
        Me.flpSettings.Size = New System.Drawing.Size(665, 356)
        Me.flpSettings.TabIndex = 12
        '
        'grpMenue
        '
        Me.grpMenue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpMenue.Controls.Add(Me.txtMenuename)
        Me.grpMenue.Controls.Add(Me.lblMenuname)
        Me.grpMenue.Location = New System.Drawing.Point(3, 152)
        Me.grpMenue.Name = "grpMenue"
        Me.grpMenue.Size = New System.Drawing.Size(642, 56)
        Me.grpMenue.TabIndex = 13
        Me.grpMenue.TabStop = False
        Me.grpMenue.Text = "[Menue]"
        '
        'txtMenuename
        '
        Me.txtMenuename.Location = New System.Drawing.Point(111, 23)
        Me.txtMenuename.Name = "txtMenuename"
        Me.txtMenuename.Size = New System.Drawing.Size(517, 20)
        Me.txtMenuename.TabIndex = 8
        '
        'lblMenuname
        '
        Me.lblMenuname.AutoSize = True
        Me.lblMenuname.Location = New System.Drawing.Point(7, 26)
        Me.lblMenuname.Name = "lblMenuname"
        Me.lblMenuname.Size = New System.Drawing.Size(41, 13)
        Me.lblMenuname.TabIndex = 0
        Me.lblMenuname.Text = "[Name]"
        '
        'grpPermissions
        '
        Me.grpPermissions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpPermissions.Controls.Add(Me.dgvUsers)
        Me.grpPermissions.Controls.Add(Me.lblUser)
        Me.grpPermissions.Controls.Add(Me.dgvGroups)
        Me.grpPermissions.Controls.Add(Me.lblGroups)
        Me.grpPermissions.Location = New System.Drawing.Point(3, 214)
        Me.grpPermissions.Name = "grpPermissions"
        Me.grpPermissions.Size = New System.Drawing.Size(642, 201)
        Me.grpPermissions.TabIndex = 13
        Me.grpPermissions.TabStop = False
        Me.grpPermissions.Text = "[Berechtigungen"
        '
        'grpWorkflow
        '
        Me.grpWorkflow.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpWorkflow.Controls.Add(Me.lblDestinationWorkflow)
        Me.grpWorkflow.Controls.Add(Me.cboTargetWorkflow)
        Me.grpWorkflow.Controls.Add(Me.lblTargetState)
        Me.grpWorkflow.Controls.Add(Me.lblSourceState)
        Me.grpWorkflow.Controls.Add(Me.lblWorkflow)
        Me.grpWorkflow.Controls.Add(Me.cmdDelete)
        Me.grpWorkflow.Controls.Add(Me.cboDestination)
        Me.grpWorkflow.Controls.Add(Me.cboSource)
        Me.grpWorkflow.Controls.Add(Me.cmdAdd)
        Me.grpWorkflow.Controls.Add(Me.cboWorkflow)
        Me.grpWorkflow.Controls.Add(Me.dgvWorkflow)
        Me.grpWorkflow.Location = New System.Drawing.Point(3, 421)
        Me.grpWorkflow.Name = "grpWorkflow"
        Me.grpWorkflow.Size = New System.Drawing.Size(642, 194)
        Me.grpWorkflow.TabIndex = 13
        Me.grpWorkflow.TabStop = False
        Me.grpWorkflow.Text = "[Transition]"
        '
        'lblDestinationWorkflow
        '
        Me.lblDestinationWorkflow.AutoSize = True
        Me.lblDestinationWorkflow.Location = New System.Drawing.Point(321, 17)
        Me.lblDestinationWorkflow.Name = "lblDestinationWorkflow"
        Me.lblDestinationWorkflow.Size = New System.Drawing.Size(58, 13)
        Me.lblDestinationWorkflow.TabIndex = 21
        Me.lblDestinationWorkflow.Text = "[Workflow]"
        '
        'cboTargetWorkflow
        '
        Me.cboTargetWorkflow.DisplayMember = "Name"
        Me.cboTargetWorkflow.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTargetWorkflow.FormattingEnabled = True
        Me.cboTargetWorkflow.Location = New System.Drawing.Point(324, 35)
        Me.cboTargetWorkflow.Name = "cboTargetWorkflow"
        Me.cboTargetWorkflow.Size = New System.Drawing.Size(135, 21)
        Me.cboTargetWorkflow.TabIndex = 20
        Me.cboTargetWorkflow.ValueMember = "ID"
        '
        'lblTargetState
        '
        Me.lblTargetState.AutoSize = True
        Me.lblTargetState.Location = New System.Drawing.Point(471, 17)
        Me.lblTargetState.Name = "lblTargetState"
        Me.lblTargetState.Size = New System.Drawing.Size(69, 13)
        Me.lblTargetState.TabIndex = 19
        Me.lblTargetState.Text = "[TargetState]"
        '
        'lblSourceState
        '
        Me.lblSourceState.AutoSize = True
        Me.lblSourceState.Location = New System.Drawing.Point(148, 17)
        Me.lblSourceState.Name = "lblSourceState"
        Me.lblSourceState.Size = New System.Drawing.Size(72, 13)
        Me.lblSourceState.TabIndex = 18
        Me.lblSourceState.Text = "[SourceState]"
        '
        'lblWorkflow
        '
        Me.lblWorkflow.AutoSize = True
        Me.lblWorkflow.Location = New System.Drawing.Point(11, 17)
        Me.lblWorkflow.Name = "lblWorkflow"
        Me.lblWorkflow.Size = New System.Drawing.Size(58, 13)
        Me.lblWorkflow.TabIndex = 13
        Me.lblWorkflow.Text = "[Workflow]"
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDelete.Location = New System.Drawing.Point(395, 60)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(122, 22)
        Me.cmdDelete.TabIndex = 15
        Me.cmdDelete.Text = "[Löschen]"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'cboDestination
        '
        Me.cboDestination.DisplayMember = "Name"
        Me.cboDestination.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDestination.FormattingEnabled = True
        Me.cboDestination.Location = New System.Drawing.Point(465, 35)
        Me.cboDestination.Name = "cboDestination"
        Me.cboDestination.Size = New System.Drawing.Size(168, 21)
        Me.cboDestination.TabIndex = 13
        '
        'cboSource
        '
        Me.cboSource.DisplayMember = "Name"
        Me.cboSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSource.FormattingEnabled = True
        Me.cboSource.Location = New System.Drawing.Point(151, 35)
        Me.cboSource.Name = "cboSource"
        Me.cboSource.Size = New System.Drawing.Size(168, 21)
        Me.cboSource.TabIndex = 12
        '
        'cmdAdd
        '
        Me.cmdAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAdd.Enabled = False
        Me.cmdAdd.Location = New System.Drawing.Point(151, 60)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(122, 22)
        Me.cmdAdd.TabIndex = 14
        Me.cmdAdd.Text = "[Hinzufügen]"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'cboWorkflow
        '
        Me.cboWorkflow.DisplayMember = "Name"
        Me.cboWorkflow.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboWorkflow.FormattingEnabled = True
        Me.cboWorkflow.Location = New System.Drawing.Point(10, 35)
        Me.cboWorkflow.Name = "cboWorkflow"
        Me.cboWorkflow.Size = New System.Drawing.Size(135, 21)
        Me.cboWorkflow.TabIndex = 11
        Me.cboWorkflow.ValueMember = "ID"
        '
        'dgvWorkflow
        '
        Me.dgvWorkflow.AllowUserToAddRows = False
        Me.dgvWorkflow.AllowUserToDeleteRows = False
        Me.dgvWorkflow.AllowUserToResizeColumns = False
        Me.dgvWorkflow.AllowUserToResizeRows = False
        Me.dgvWorkflow.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvWorkflow.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvWorkflow.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colSourcestate, Me.colDestinationState})
        Me.dgvWorkflow.Location = New System.Drawing.Point(10, 88)
        Me.dgvWorkflow.Name = "dgvWorkflow"
        Me.dgvWorkflow.RowHeadersVisible = False
        Me.dgvWorkflow.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvWorkflow.Size = New System.Drawing.Size(621, 89)
        Me.dgvWorkflow.TabIndex = 16
        '
        'colSourcestate
        '
        Me.colSourcestate.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colSourcestate.DataPropertyName = "SourceStateName"
        Me.colSourcestate.HeaderText = "[SourceState]"
        Me.colSourcestate.Name = "colSourcestate"
        Me.colSourcestate.ReadOnly = True
        '
        'colDestinationState
        '
        Me.colDestinationState.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colDestinationState.DataPropertyName = "TargetStateName"
        Me.colDestinationState.HeaderText = "[DestinationState]"
        Me.colDestinationState.Name = "colDestinationState"
        Me.colDestinationState.ReadOnly = True
        '
        'fraGeneral
        '
        Me.fraGeneral.Controls.Add(Me.lblPriority)
        Me.fraGeneral.Controls.Add(Me.numPriority)
        Me.fraGeneral.Controls.Add(Me.chkWriteMachineName)
        Me.fraGeneral.Controls.Add(Me.txtTriggerName)
        Me.fraGeneral.Controls.Add(Me.lblTriggerType)
        Me.fraGeneral.Controls.Add(Me.lblTriggername)
        Me.fraGeneral.Controls.Add(Me.cboTriggerType)
        Me.fraGeneral.Controls.Add(Me.txtJobName)
        Me.fraGeneral.Controls.Add(Me.lblJobName)
        Me.fraGeneral.Location = New System.Drawing.Point(15, 12)
        Me.fraGeneral.Name = "fraGeneral"
        Me.fraGeneral.Size = New System.Drawing.Size(638, 105)
        Me.fraGeneral.TabIndex = 13
        Me.fraGeneral.TabStop = False
        Me.fraGeneral.Text = "[General]"
        '
        'lblPriority
        '
        Me.lblPriority.AutoSize = True
        Me.lblPriority.Location = New System.Drawing.Point(9, 74)
        Me.lblPriority.Name = "lblPriority"
        Me.lblPriority.Size = New System.Drawing.Size(48, 13)
        Me.lblPriority.TabIndex = 13
        Me.lblPriority.Text = "[Priorität]"
        '
        'numPriority
        '
        Me.numPriority.Location = New System.Drawing.Point(111, 72)
        Me.numPriority.Name = "numPriority"
        Me.numPriority.Size = New System.Drawing.Size(155, 20)
        Me.numPriority.TabIndex = 12
        '
        'chkWriteMachineName
        '
        Me.chkWriteMachineName.AutoSize = True
        Me.chkWriteMachineName.Location = New System.Drawing.Point(456, 48)
        Me.chkWriteMachineName.Name = "chkWriteMachineName"
        Me.chkWriteMachineName.Size = New System.Drawing.Size(123, 17)
        Me.chkWriteMachineName.TabIndex = 4
        Me.chkWriteMachineName.Text = "[write machinename]"
        Me.chkWriteMachineName.UseVisualStyleBackColor = True
        '
        'frmTriggerSetting
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(684, 541)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.fraGeneral)
        Me.Controls.Add(Me.flpSettings)
        Me.Controls.Add(Me.cmdCancel)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximumSize = New System.Drawing.Size(700, 580)
        Me.MinimumSize = New System.Drawing.Size(700, 580)
        Me.Name = "frmTriggerSetting"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "[Triggereinstellungen]"
        CType(Me.dgvUsers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvGroups, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpSQL.ResumeLayout(False)
        Me.grpSQL.PerformLayout()
        Me.grpFiles.ResumeLayout(False)
        Me.grpFiles.PerformLayout()
        Me.flpSettings.ResumeLayout(False)
        Me.grpMenue.ResumeLayout(False)
        Me.grpMenue.PerformLayout()
        Me.grpPermissions.ResumeLayout(False)
        Me.grpPermissions.PerformLayout()
        Me.grpWorkflow.ResumeLayout(False)
        Me.grpWorkflow.PerformLayout()
        CType(Me.dgvWorkflow, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraGeneral.ResumeLayout(False)
        Me.fraGeneral.PerformLayout()
        CType(Me.numPriority, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents lblTriggerType As System.Windows.Forms.Label
    Friend WithEvents cboTriggerType As System.Windows.Forms.ComboBox
    Friend WithEvents grpSQL As System.Windows.Forms.GroupBox
    Friend WithEvents lblSQLServer As System.Windows.Forms.Label
    Friend WithEvents cboSQLServer As System.Windows.Forms.ComboBox
    Friend WithEvents txtJobName As System.Windows.Forms.TextBox
    Friend WithEvents lblJobName As System.Windows.Forms.Label
    Friend WithEvents grpFiles As System.Windows.Forms.GroupBox
    Friend WithEvents cmdSelectFolder As System.Windows.Forms.Button
    Friend WithEvents txtFolder As System.Windows.Forms.TextBox
    Friend WithEvents lblFileExtensions As System.Windows.Forms.Label
    Friend WithEvents txtExtensions As System.Windows.Forms.TextBox
    Friend WithEvents lblRootFolder As System.Windows.Forms.Label
    Friend WithEvents lblUser As System.Windows.Forms.Label
    Friend WithEvents lblGroups As System.Windows.Forms.Label
    Friend WithEvents dgvUsers As System.Windows.Forms.DataGridView
    Friend WithEvents dgvGroups As System.Windows.Forms.DataGridView
    Friend WithEvents txtTriggerName As System.Windows.Forms.TextBox
    Friend WithEvents lblTriggername As System.Windows.Forms.Label
    Friend WithEvents flpSettings As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents grpPermissions As System.Windows.Forms.GroupBox
    Friend WithEvents grpMenue As System.Windows.Forms.GroupBox
    Friend WithEvents txtMenuename As System.Windows.Forms.TextBox
    Friend WithEvents lblMenuname As System.Windows.Forms.Label
    Friend WithEvents grpWorkflow As System.Windows.Forms.GroupBox
    Friend WithEvents lblTargetState As System.Windows.Forms.Label
    Friend WithEvents lblSourceState As System.Windows.Forms.Label
    Friend WithEvents lblWorkflow As System.Windows.Forms.Label
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents cboDestination As System.Windows.Forms.ComboBox
    Friend WithEvents cboSource As System.Windows.Forms.ComboBox
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cboWorkflow As System.Windows.Forms.ComboBox
    Friend WithEvents dgvWorkflow As System.Windows.Forms.DataGridView
    Friend WithEvents fraGeneral As System.Windows.Forms.GroupBox
    Friend WithEvents chkUser As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colUser As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colUserID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents chkGroup As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colGroupName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colGroupID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents chkWriteMachineName As System.Windows.Forms.CheckBox
    Friend WithEvents lblPriority As System.Windows.Forms.Label
    Friend WithEvents numPriority As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblDestinationWorkflow As System.Windows.Forms.Label
    Friend WithEvents cboTargetWorkflow As System.Windows.Forms.ComboBox
    Friend WithEvents colSourcestate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDestinationState As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
