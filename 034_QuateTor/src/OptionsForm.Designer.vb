<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OptionsForm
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim TreeNode11 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Allgemein")
        Dim TreeNode12 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Umgebung", New System.Windows.Forms.TreeNode() {TreeNode11})
        Dim TreeNode13 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Anmeldung")
        Dim TreeNode14 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Datenbank", New System.Windows.Forms.TreeNode() {TreeNode13})
        Dim TreeNode15 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Global")
        Dim TreeNode16 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Lokal")
        Dim TreeNode17 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Laufzeit", New System.Windows.Forms.TreeNode() {TreeNode15, TreeNode16})
        Dim TreeNode18 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("JobTimer")
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.TabControl = New System.Windows.Forms.TabControl()
        Me.tpEnvironmentGeneral = New System.Windows.Forms.TabPage()
        Me.cboLanguage = New System.Windows.Forms.ComboBox()
        Me.lblLanguage = New System.Windows.Forms.Label()
        Me.tpDatabaseLogin = New System.Windows.Forms.TabPage()
        Me.cmdEditDatabaseCancel = New System.Windows.Forms.Button()
        Me.cmdEditDatabase = New System.Windows.Forms.Button()
        Me.chkDbWindowsAuthentication = New System.Windows.Forms.CheckBox()
        Me.lblDbWindowsAuthentication = New System.Windows.Forms.Label()
        Me.cmdTryConnect = New System.Windows.Forms.Button()
        Me.cboDbDatabase = New System.Windows.Forms.ComboBox()
        Me.txtDbPassword = New System.Windows.Forms.TextBox()
        Me.lblDbPassword = New System.Windows.Forms.Label()
        Me.txtDbUser = New System.Windows.Forms.TextBox()
        Me.lblDbUser = New System.Windows.Forms.Label()
        Me.lblDbDatabase = New System.Windows.Forms.Label()
        Me.txtDbServer = New System.Windows.Forms.TextBox()
        Me.lblDbServer = New System.Windows.Forms.Label()
        Me.tpRuntimeGlobal = New System.Windows.Forms.TabPage()
        Me.txtTimerintervall = New System.Windows.Forms.NumericUpDown()
        Me.lblDebugInfo = New System.Windows.Forms.Label()
        Me.chkDebug = New System.Windows.Forms.CheckBox()
        Me.lblDebug = New System.Windows.Forms.Label()
        Me.cmdWorkdir = New System.Windows.Forms.Button()
        Me.cmdJobpath = New System.Windows.Forms.Button()
        Me.txtJobpath = New System.Windows.Forms.TextBox()
        Me.lblJobpath = New System.Windows.Forms.Label()
        Me.txtTimeToStop = New System.Windows.Forms.MaskedTextBox()
        Me.txtTimeToStart = New System.Windows.Forms.MaskedTextBox()
        Me.lblTimeToStop = New System.Windows.Forms.Label()
        Me.lblTimeToStart = New System.Windows.Forms.Label()
        Me.lblTimerintervall = New System.Windows.Forms.Label()
        Me.txtWorkdir = New System.Windows.Forms.TextBox()
        Me.lblWorkdir = New System.Windows.Forms.Label()
        Me.tpRuntimeLocal = New System.Windows.Forms.TabPage()
        Me.lblVariables = New System.Windows.Forms.Label()
        Me.dgvVariables = New System.Windows.Forms.DataGridView()
        Me.colKey = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colStatic = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.lblGlobalTimeout = New System.Windows.Forms.Label()
        Me.txtGlobalTimeout = New System.Windows.Forms.TextBox()
        Me.TabPageJobTimer = New System.Windows.Forms.TabPage()
        Me.ElementHost1 = CreateTimeplanerHost()
        Me.tpAddJobTimer = New System.Windows.Forms.TabPage()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.LabelInfoJobSelect = New System.Windows.Forms.Label()
        Me.tvOptions = New QuateTor.OptionsForm.NativeTreeView()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TabControl.SuspendLayout()
        Me.tpEnvironmentGeneral.SuspendLayout()
        Me.tpDatabaseLogin.SuspendLayout()
        Me.tpRuntimeGlobal.SuspendLayout()
        CType(Me.txtTimerintervall, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpRuntimeLocal.SuspendLayout()
        CType(Me.dgvVariables, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageJobTimer.SuspendLayout()
        Me.tpAddJobTimer.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.cmdOK, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.cmdCancel, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(751, 420)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdOK.Location = New System.Drawing.Point(3, 3)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(67, 23)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(76, 3)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(67, 23)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Abbrechen"
        '
        'TabControl
        '
        Me.TabControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl.Controls.Add(Me.tpEnvironmentGeneral)
        Me.TabControl.Controls.Add(Me.tpDatabaseLogin)
        Me.TabControl.Controls.Add(Me.tpRuntimeGlobal)
        Me.TabControl.Controls.Add(Me.tpRuntimeLocal)
        Me.TabControl.Controls.Add(Me.TabPageJobTimer)
        Me.TabControl.Controls.Add(Me.tpAddJobTimer)
        Me.TabControl.ItemSize = New System.Drawing.Size(62, 0)
        Me.TabControl.Location = New System.Drawing.Point(150, 4)
        Me.TabControl.Margin = New System.Windows.Forms.Padding(0)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        Me.TabControl.Size = New System.Drawing.Size(744, 410)
        Me.TabControl.TabIndex = 1
        '
        'tpEnvironmentGeneral
        '
        Me.tpEnvironmentGeneral.Controls.Add(Me.cboLanguage)
        Me.tpEnvironmentGeneral.Controls.Add(Me.lblLanguage)
        Me.tpEnvironmentGeneral.Location = New System.Drawing.Point(4, 22)
        Me.tpEnvironmentGeneral.Name = "tpEnvironmentGeneral"
        Me.tpEnvironmentGeneral.Padding = New System.Windows.Forms.Padding(3)
        Me.tpEnvironmentGeneral.Size = New System.Drawing.Size(736, 384)
        Me.tpEnvironmentGeneral.TabIndex = 0
        Me.tpEnvironmentGeneral.Text = "Allgemein"
        Me.tpEnvironmentGeneral.UseVisualStyleBackColor = True
        '
        'cboLanguage
        '
        Me.cboLanguage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLanguage.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboLanguage.Location = New System.Drawing.Point(83, 41)
        Me.cboLanguage.Name = "cboLanguage"
        Me.cboLanguage.Size = New System.Drawing.Size(638, 21)
        Me.cboLanguage.TabIndex = 0
        '
        'lblLanguage
        '
        Me.lblLanguage.AutoSize = True
        Me.lblLanguage.Location = New System.Drawing.Point(6, 44)
        Me.lblLanguage.Name = "lblLanguage"
        Me.lblLanguage.Size = New System.Drawing.Size(47, 13)
        Me.lblLanguage.TabIndex = 4
        Me.lblLanguage.Text = "Sprache"
        '
        'tpDatabaseLogin
        '
        Me.tpDatabaseLogin.Controls.Add(Me.cmdEditDatabaseCancel)
        Me.tpDatabaseLogin.Controls.Add(Me.cmdEditDatabase)
        Me.tpDatabaseLogin.Controls.Add(Me.chkDbWindowsAuthentication)
        Me.tpDatabaseLogin.Controls.Add(Me.lblDbWindowsAuthentication)
        Me.tpDatabaseLogin.Controls.Add(Me.cmdTryConnect)
        Me.tpDatabaseLogin.Controls.Add(Me.cboDbDatabase)
        Me.tpDatabaseLogin.Controls.Add(Me.txtDbPassword)
        Me.tpDatabaseLogin.Controls.Add(Me.lblDbPassword)
        Me.tpDatabaseLogin.Controls.Add(Me.txtDbUser)
        Me.tpDatabaseLogin.Controls.Add(Me.lblDbUser)
        Me.tpDatabaseLogin.Controls.Add(Me.lblDbDatabase)
        Me.tpDatabaseLogin.Controls.Add(Me.txtDbServer)
        Me.tpDatabaseLogin.Controls.Add(Me.lblDbServer)
        Me.tpDatabaseLogin.Location = New System.Drawing.Point(4, 22)
        Me.tpDatabaseLogin.Name = "tpDatabaseLogin"
        Me.tpDatabaseLogin.Padding = New System.Windows.Forms.Padding(3)
        Me.tpDatabaseLogin.Size = New System.Drawing.Size(736, 374)
        Me.tpDatabaseLogin.TabIndex = 1
        Me.tpDatabaseLogin.Text = "Datenbank"
        Me.tpDatabaseLogin.UseVisualStyleBackColor = True
        '
        'cmdEditDatabaseCancel
        '
        Me.cmdEditDatabaseCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdEditDatabaseCancel.Location = New System.Drawing.Point(385, 162)
        Me.cmdEditDatabaseCancel.Name = "cmdEditDatabaseCancel"
        Me.cmdEditDatabaseCancel.Size = New System.Drawing.Size(84, 23)
        Me.cmdEditDatabaseCancel.TabIndex = 9
        Me.cmdEditDatabaseCancel.Text = "Abbrechen"
        Me.cmdEditDatabaseCancel.UseVisualStyleBackColor = True
        Me.cmdEditDatabaseCancel.Visible = False
        '
        'cmdEditDatabase
        '
        Me.cmdEditDatabase.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdEditDatabase.Location = New System.Drawing.Point(295, 162)
        Me.cmdEditDatabase.Name = "cmdEditDatabase"
        Me.cmdEditDatabase.Size = New System.Drawing.Size(84, 23)
        Me.cmdEditDatabase.TabIndex = 8
        Me.cmdEditDatabase.Text = "Ändern"
        Me.cmdEditDatabase.UseVisualStyleBackColor = True
        '
        'chkDbWindowsAuthentication
        '
        Me.chkDbWindowsAuthentication.AutoSize = True
        Me.chkDbWindowsAuthentication.Enabled = False
        Me.chkDbWindowsAuthentication.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkDbWindowsAuthentication.Location = New System.Drawing.Point(149, 47)
        Me.chkDbWindowsAuthentication.Name = "chkDbWindowsAuthentication"
        Me.chkDbWindowsAuthentication.Size = New System.Drawing.Size(12, 11)
        Me.chkDbWindowsAuthentication.TabIndex = 1
        Me.chkDbWindowsAuthentication.UseVisualStyleBackColor = True
        '
        'lblDbWindowsAuthentication
        '
        Me.lblDbWindowsAuthentication.AutoSize = True
        Me.lblDbWindowsAuthentication.Location = New System.Drawing.Point(6, 47)
        Me.lblDbWindowsAuthentication.Name = "lblDbWindowsAuthentication"
        Me.lblDbWindowsAuthentication.Size = New System.Drawing.Size(132, 13)
        Me.lblDbWindowsAuthentication.TabIndex = 7
        Me.lblDbWindowsAuthentication.Text = "Windows Authentifizierung"
        '
        'cmdTryConnect
        '
        Me.cmdTryConnect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdTryConnect.Location = New System.Drawing.Point(149, 162)
        Me.cmdTryConnect.Name = "cmdTryConnect"
        Me.cmdTryConnect.Size = New System.Drawing.Size(121, 23)
        Me.cmdTryConnect.TabIndex = 5
        Me.cmdTryConnect.Text = "Verbindungsversuch"
        Me.cmdTryConnect.UseVisualStyleBackColor = True
        '
        'cboDbDatabase
        '
        Me.cboDbDatabase.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboDbDatabase.Enabled = False
        Me.cboDbDatabase.FormattingEnabled = True
        Me.cboDbDatabase.Location = New System.Drawing.Point(149, 119)
        Me.cboDbDatabase.Name = "cboDbDatabase"
        Me.cboDbDatabase.Size = New System.Drawing.Size(581, 21)
        Me.cboDbDatabase.TabIndex = 4
        '
        'txtDbPassword
        '
        Me.txtDbPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDbPassword.Enabled = False
        Me.txtDbPassword.Location = New System.Drawing.Point(149, 93)
        Me.txtDbPassword.Name = "txtDbPassword"
        Me.txtDbPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtDbPassword.Size = New System.Drawing.Size(581, 20)
        Me.txtDbPassword.TabIndex = 3
        '
        'lblDbPassword
        '
        Me.lblDbPassword.AutoSize = True
        Me.lblDbPassword.Location = New System.Drawing.Point(6, 96)
        Me.lblDbPassword.Name = "lblDbPassword"
        Me.lblDbPassword.Size = New System.Drawing.Size(52, 13)
        Me.lblDbPassword.TabIndex = 6
        Me.lblDbPassword.Text = "Kennwort"
        '
        'txtDbUser
        '
        Me.txtDbUser.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDbUser.Enabled = False
        Me.txtDbUser.Location = New System.Drawing.Point(149, 67)
        Me.txtDbUser.Name = "txtDbUser"
        Me.txtDbUser.Size = New System.Drawing.Size(581, 20)
        Me.txtDbUser.TabIndex = 2
        '
        'lblDbUser
        '
        Me.lblDbUser.AutoSize = True
        Me.lblDbUser.Location = New System.Drawing.Point(6, 70)
        Me.lblDbUser.Name = "lblDbUser"
        Me.lblDbUser.Size = New System.Drawing.Size(49, 13)
        Me.lblDbUser.TabIndex = 4
        Me.lblDbUser.Text = "Benutzer"
        '
        'lblDbDatabase
        '
        Me.lblDbDatabase.AutoSize = True
        Me.lblDbDatabase.Location = New System.Drawing.Point(6, 122)
        Me.lblDbDatabase.Name = "lblDbDatabase"
        Me.lblDbDatabase.Size = New System.Drawing.Size(60, 13)
        Me.lblDbDatabase.TabIndex = 2
        Me.lblDbDatabase.Text = "Datenbank"
        '
        'txtDbServer
        '
        Me.txtDbServer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDbServer.Enabled = False
        Me.txtDbServer.Location = New System.Drawing.Point(149, 22)
        Me.txtDbServer.Name = "txtDbServer"
        Me.txtDbServer.Size = New System.Drawing.Size(581, 20)
        Me.txtDbServer.TabIndex = 0
        '
        'lblDbServer
        '
        Me.lblDbServer.AutoSize = True
        Me.lblDbServer.Location = New System.Drawing.Point(6, 25)
        Me.lblDbServer.Name = "lblDbServer"
        Me.lblDbServer.Size = New System.Drawing.Size(38, 13)
        Me.lblDbServer.TabIndex = 0
        Me.lblDbServer.Text = "Server"
        '
        'tpRuntimeGlobal
        '
        Me.tpRuntimeGlobal.Controls.Add(Me.txtTimerintervall)
        Me.tpRuntimeGlobal.Controls.Add(Me.lblDebugInfo)
        Me.tpRuntimeGlobal.Controls.Add(Me.chkDebug)
        Me.tpRuntimeGlobal.Controls.Add(Me.lblDebug)
        Me.tpRuntimeGlobal.Controls.Add(Me.cmdWorkdir)
        Me.tpRuntimeGlobal.Controls.Add(Me.cmdJobpath)
        Me.tpRuntimeGlobal.Controls.Add(Me.txtJobpath)
        Me.tpRuntimeGlobal.Controls.Add(Me.lblJobpath)
        Me.tpRuntimeGlobal.Controls.Add(Me.txtTimeToStop)
        Me.tpRuntimeGlobal.Controls.Add(Me.txtTimeToStart)
        Me.tpRuntimeGlobal.Controls.Add(Me.lblTimeToStop)
        Me.tpRuntimeGlobal.Controls.Add(Me.lblTimeToStart)
        Me.tpRuntimeGlobal.Controls.Add(Me.lblTimerintervall)
        Me.tpRuntimeGlobal.Controls.Add(Me.txtWorkdir)
        Me.tpRuntimeGlobal.Controls.Add(Me.lblWorkdir)
        Me.tpRuntimeGlobal.Location = New System.Drawing.Point(4, 22)
        Me.tpRuntimeGlobal.Name = "tpRuntimeGlobal"
        Me.tpRuntimeGlobal.Padding = New System.Windows.Forms.Padding(3)
        Me.tpRuntimeGlobal.Size = New System.Drawing.Size(736, 374)
        Me.tpRuntimeGlobal.TabIndex = 3
        Me.tpRuntimeGlobal.Text = "Globale Einstellungen"
        Me.tpRuntimeGlobal.UseVisualStyleBackColor = True
        '
        'txtTimerintervall
        '
        Me.txtTimerintervall.Location = New System.Drawing.Point(117, 49)
        Me.txtTimerintervall.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.txtTimerintervall.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtTimerintervall.Name = "txtTimerintervall"
        Me.txtTimerintervall.Size = New System.Drawing.Size(45, 20)
        Me.txtTimerintervall.TabIndex = 20
        Me.txtTimerintervall.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'lblDebugInfo
        '
        Me.lblDebugInfo.AutoSize = True
        Me.lblDebugInfo.Location = New System.Drawing.Point(135, 185)
        Me.lblDebugInfo.Name = "lblDebugInfo"
        Me.lblDebugInfo.Size = New System.Drawing.Size(39, 13)
        Me.lblDebugInfo.TabIndex = 19
        Me.lblDebugInfo.Text = "Debug"
        '
        'chkDebug
        '
        Me.chkDebug.AutoSize = True
        Me.chkDebug.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkDebug.Location = New System.Drawing.Point(117, 186)
        Me.chkDebug.Name = "chkDebug"
        Me.chkDebug.Size = New System.Drawing.Size(12, 11)
        Me.chkDebug.TabIndex = 18
        Me.chkDebug.UseVisualStyleBackColor = True
        '
        'lblDebug
        '
        Me.lblDebug.AutoSize = True
        Me.lblDebug.Location = New System.Drawing.Point(9, 185)
        Me.lblDebug.Name = "lblDebug"
        Me.lblDebug.Size = New System.Drawing.Size(39, 13)
        Me.lblDebug.TabIndex = 17
        Me.lblDebug.Text = "Debug"
        '
        'cmdWorkdir
        '
        Me.cmdWorkdir.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdWorkdir.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdWorkdir.Location = New System.Drawing.Point(699, 23)
        Me.cmdWorkdir.Name = "cmdWorkdir"
        Me.cmdWorkdir.Size = New System.Drawing.Size(31, 23)
        Me.cmdWorkdir.TabIndex = 1
        Me.cmdWorkdir.Text = "..."
        Me.cmdWorkdir.UseVisualStyleBackColor = True
        '
        'cmdJobpath
        '
        Me.cmdJobpath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdJobpath.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdJobpath.Location = New System.Drawing.Point(699, 139)
        Me.cmdJobpath.Name = "cmdJobpath"
        Me.cmdJobpath.Size = New System.Drawing.Size(31, 23)
        Me.cmdJobpath.TabIndex = 6
        Me.cmdJobpath.Text = "..."
        Me.cmdJobpath.UseVisualStyleBackColor = True
        '
        'txtJobpath
        '
        Me.txtJobpath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtJobpath.Location = New System.Drawing.Point(117, 143)
        Me.txtJobpath.Name = "txtJobpath"
        Me.txtJobpath.Size = New System.Drawing.Size(576, 20)
        Me.txtJobpath.TabIndex = 5
        '
        'lblJobpath
        '
        Me.lblJobpath.AutoSize = True
        Me.lblJobpath.Location = New System.Drawing.Point(9, 144)
        Me.lblJobpath.Name = "lblJobpath"
        Me.lblJobpath.Size = New System.Drawing.Size(81, 13)
        Me.lblJobpath.TabIndex = 16
        Me.lblJobpath.Text = "Job Verzeichnis"
        '
        'txtTimeToStop
        '
        Me.txtTimeToStop.HidePromptOnLeave = True
        Me.txtTimeToStop.Location = New System.Drawing.Point(117, 100)
        Me.txtTimeToStop.Mask = "90:00"
        Me.txtTimeToStop.Name = "txtTimeToStop"
        Me.txtTimeToStop.Size = New System.Drawing.Size(45, 20)
        Me.txtTimeToStop.TabIndex = 4
        Me.txtTimeToStop.ValidatingType = GetType(Date)
        '
        'txtTimeToStart
        '
        Me.txtTimeToStart.HidePromptOnLeave = True
        Me.txtTimeToStart.Location = New System.Drawing.Point(117, 74)
        Me.txtTimeToStart.Mask = "90:00"
        Me.txtTimeToStart.Name = "txtTimeToStart"
        Me.txtTimeToStart.Size = New System.Drawing.Size(45, 20)
        Me.txtTimeToStart.TabIndex = 3
        Me.txtTimeToStart.ValidatingType = GetType(Date)
        '
        'lblTimeToStop
        '
        Me.lblTimeToStop.AutoSize = True
        Me.lblTimeToStop.Location = New System.Drawing.Point(9, 106)
        Me.lblTimeToStop.Name = "lblTimeToStop"
        Me.lblTimeToStop.Size = New System.Drawing.Size(69, 13)
        Me.lblTimeToStop.TabIndex = 11
        Me.lblTimeToStop.Text = "Endzeitpunkt"
        '
        'lblTimeToStart
        '
        Me.lblTimeToStart.AutoSize = True
        Me.lblTimeToStart.Location = New System.Drawing.Point(9, 80)
        Me.lblTimeToStart.Name = "lblTimeToStart"
        Me.lblTimeToStart.Size = New System.Drawing.Size(72, 13)
        Me.lblTimeToStart.TabIndex = 9
        Me.lblTimeToStart.Text = "Startzeitpunkt"
        '
        'lblTimerintervall
        '
        Me.lblTimerintervall.AutoSize = True
        Me.lblTimerintervall.Location = New System.Drawing.Point(9, 54)
        Me.lblTimerintervall.Name = "lblTimerintervall"
        Me.lblTimerintervall.Size = New System.Drawing.Size(105, 13)
        Me.lblTimerintervall.TabIndex = 7
        Me.lblTimerintervall.Text = "Abfrageintervall (in s)"
        '
        'txtWorkdir
        '
        Me.txtWorkdir.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtWorkdir.Location = New System.Drawing.Point(117, 25)
        Me.txtWorkdir.Name = "txtWorkdir"
        Me.txtWorkdir.Size = New System.Drawing.Size(576, 20)
        Me.txtWorkdir.TabIndex = 0
        '
        'lblWorkdir
        '
        Me.lblWorkdir.AutoSize = True
        Me.lblWorkdir.Location = New System.Drawing.Point(9, 28)
        Me.lblWorkdir.Name = "lblWorkdir"
        Me.lblWorkdir.Size = New System.Drawing.Size(92, 13)
        Me.lblWorkdir.TabIndex = 5
        Me.lblWorkdir.Text = "Arbeitsverzeichnis"
        '
        'tpRuntimeLocal
        '
        Me.tpRuntimeLocal.Controls.Add(Me.lblVariables)
        Me.tpRuntimeLocal.Controls.Add(Me.dgvVariables)
        Me.tpRuntimeLocal.Controls.Add(Me.lblGlobalTimeout)
        Me.tpRuntimeLocal.Controls.Add(Me.txtGlobalTimeout)
        Me.tpRuntimeLocal.Location = New System.Drawing.Point(4, 22)
        Me.tpRuntimeLocal.Name = "tpRuntimeLocal"
        Me.tpRuntimeLocal.Padding = New System.Windows.Forms.Padding(3)
        Me.tpRuntimeLocal.Size = New System.Drawing.Size(736, 374)
        Me.tpRuntimeLocal.TabIndex = 4
        Me.tpRuntimeLocal.Text = "Lokale Einstellungen"
        Me.tpRuntimeLocal.UseVisualStyleBackColor = True
        '
        'lblVariables
        '
        Me.lblVariables.AutoSize = True
        Me.lblVariables.Location = New System.Drawing.Point(6, 84)
        Me.lblVariables.Name = "lblVariables"
        Me.lblVariables.Size = New System.Drawing.Size(51, 13)
        Me.lblVariables.TabIndex = 28
        Me.lblVariables.Text = "Variablen"
        '
        'dgvVariables
        '
        Me.dgvVariables.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvVariables.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvVariables.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvVariables.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colKey, Me.colValue, Me.colStatic})
        Me.dgvVariables.Location = New System.Drawing.Point(3, 102)
        Me.dgvVariables.MultiSelect = False
        Me.dgvVariables.Name = "dgvVariables"
        Me.dgvVariables.Size = New System.Drawing.Size(727, 266)
        Me.dgvVariables.TabIndex = 27
        '
        'colKey
        '
        Me.colKey.DataPropertyName = "key"
        Me.colKey.HeaderText = "Name"
        Me.colKey.Name = "colKey"
        '
        'colValue
        '
        Me.colValue.DataPropertyName = "value"
        Me.colValue.HeaderText = "Wert"
        Me.colValue.Name = "colValue"
        '
        'colStatic
        '
        Me.colStatic.DataPropertyName = "Static"
        Me.colStatic.HeaderText = "Statisch"
        Me.colStatic.Name = "colStatic"
        Me.colStatic.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colStatic.Width = 60
        '
        'lblGlobalTimeout
        '
        Me.lblGlobalTimeout.Location = New System.Drawing.Point(72, 25)
        Me.lblGlobalTimeout.Name = "lblGlobalTimeout"
        Me.lblGlobalTimeout.Size = New System.Drawing.Size(298, 45)
        Me.lblGlobalTimeout.TabIndex = 26
        Me.lblGlobalTimeout.Text = "Globale Zeitüberschreitung (Timeout) in Sekunden von Aktionen (bei denen dies akti" & _
            "viert ist) nachdem diese automatisch beendet werden"
        '
        'txtGlobalTimeout
        '
        Me.txtGlobalTimeout.Location = New System.Drawing.Point(6, 34)
        Me.txtGlobalTimeout.MaxLength = 6
        Me.txtGlobalTimeout.Name = "txtGlobalTimeout"
        Me.txtGlobalTimeout.Size = New System.Drawing.Size(60, 20)
        Me.txtGlobalTimeout.TabIndex = 25
        '
        'TabPageJobTimer
        '
        Me.TabPageJobTimer.Controls.Add(Me.ElementHost1)
        Me.TabPageJobTimer.Location = New System.Drawing.Point(4, 22)
        Me.TabPageJobTimer.Name = "TabPageJobTimer"
        Me.TabPageJobTimer.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageJobTimer.Size = New System.Drawing.Size(736, 384)
        Me.TabPageJobTimer.TabIndex = 5
        Me.TabPageJobTimer.Text = "JobTimer"
        Me.TabPageJobTimer.UseVisualStyleBackColor = True
        '
        'ElementHost1
        '
        Me.ElementHost1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ElementHost1.Location = New System.Drawing.Point(3, 3)
        Me.ElementHost1.Margin = New System.Windows.Forms.Padding(1, 1, 1, 0)
        Me.ElementHost1.Name = "ElementHost1"
        Me.ElementHost1.Size = New System.Drawing.Size(730, 378)
        Me.ElementHost1.TabIndex = 0
        Me.ElementHost1.Text = "andrDocumentMa"
        '
        'tpAddJobTimer
        '
        Me.tpAddJobTimer.Controls.Add(Me.ListBox1)
        Me.tpAddJobTimer.Controls.Add(Me.LabelInfoJobSelect)
        Me.tpAddJobTimer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tpAddJobTimer.Location = New System.Drawing.Point(4, 22)
        Me.tpAddJobTimer.Margin = New System.Windows.Forms.Padding(2)
        Me.tpAddJobTimer.Name = "tpAddJobTimer"
        Me.tpAddJobTimer.Size = New System.Drawing.Size(736, 374)
        Me.tpAddJobTimer.TabIndex = 6
        Me.tpAddJobTimer.Text = "AddJobTimer"
        Me.tpAddJobTimer.UseVisualStyleBackColor = True
        '
        'ListBox1
        '
        Me.ListBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.Location = New System.Drawing.Point(8, 41)
        Me.ListBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(768, 524)
        Me.ListBox1.TabIndex = 1
        '
        'LabelInfoJobSelect
        '
        Me.LabelInfoJobSelect.AutoSize = True
        Me.LabelInfoJobSelect.Location = New System.Drawing.Point(6, 25)
        Me.LabelInfoJobSelect.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelInfoJobSelect.Name = "LabelInfoJobSelect"
        Me.LabelInfoJobSelect.Size = New System.Drawing.Size(155, 13)
        Me.LabelInfoJobSelect.TabIndex = 0
        Me.LabelInfoJobSelect.Text = "Bitte wählen Sie einen Job aus:"
        '
        'tvOptions
        '
        Me.tvOptions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tvOptions.HideSelection = False
        Me.tvOptions.Location = New System.Drawing.Point(12, 12)
        Me.tvOptions.Name = "tvOptions"
        TreeNode11.Name = "nodeEnvironmentGeneral"
        TreeNode11.Text = "Allgemein"
        TreeNode12.Name = "nodeEnvironment"
        TreeNode12.Text = "Umgebung"
        TreeNode13.Name = "nodeDatabaseLogin"
        TreeNode13.Text = "Anmeldung"
        TreeNode14.Name = "nodeDatabase"
        TreeNode14.Text = "Datenbank"
        TreeNode15.Name = "nodeRuntimeGlobal"
        TreeNode15.Text = "Global"
        TreeNode16.Name = "nodeRuntimeLocal"
        TreeNode16.Text = "Lokal"
        TreeNode17.Name = "nodeRuntime"
        TreeNode17.Text = "Laufzeit"
        TreeNode18.Name = "nodeJobTimer"
        TreeNode18.Text = "JobTimer"
        Me.tvOptions.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode12, TreeNode14, TreeNode17, TreeNode18})
        Me.tvOptions.ShowLines = False
        Me.tvOptions.ShowNodeToolTips = True
        Me.tvOptions.Size = New System.Drawing.Size(138, 398)
        Me.tvOptions.TabIndex = 0
        '
        'OptionsForm
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(909, 461)
        Me.Controls.Add(Me.tvOptions)
        Me.Controls.Add(Me.TabControl)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(840, 500)
        Me.Name = "OptionsForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Optionen"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TabControl.ResumeLayout(False)
        Me.tpEnvironmentGeneral.ResumeLayout(False)
        Me.tpEnvironmentGeneral.PerformLayout()
        Me.tpDatabaseLogin.ResumeLayout(False)
        Me.tpDatabaseLogin.PerformLayout()
        Me.tpRuntimeGlobal.ResumeLayout(False)
        Me.tpRuntimeGlobal.PerformLayout()
        CType(Me.txtTimerintervall, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpRuntimeLocal.ResumeLayout(False)
        Me.tpRuntimeLocal.PerformLayout()
        CType(Me.dgvVariables, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageJobTimer.ResumeLayout(False)
        Me.tpAddJobTimer.ResumeLayout(False)
        Me.tpAddJobTimer.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents TabControl As System.Windows.Forms.TabControl
    Private WithEvents tpEnvironmentGeneral As System.Windows.Forms.TabPage
    Private WithEvents tvOptions As QuateTor.OptionsForm.NativeTreeView
    Private WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents tpDatabaseLogin As System.Windows.Forms.TabPage
    Private WithEvents cboLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents lblLanguage As System.Windows.Forms.Label
    Private WithEvents txtDbPassword As System.Windows.Forms.TextBox
    Private WithEvents lblDbPassword As System.Windows.Forms.Label
    Private WithEvents txtDbUser As System.Windows.Forms.TextBox
    Private WithEvents lblDbUser As System.Windows.Forms.Label
    Private WithEvents lblDbDatabase As System.Windows.Forms.Label
    Private WithEvents txtDbServer As System.Windows.Forms.TextBox
    Private WithEvents lblDbServer As System.Windows.Forms.Label
    Private WithEvents cmdTryConnect As System.Windows.Forms.Button
    Private WithEvents cboDbDatabase As System.Windows.Forms.ComboBox
    Private WithEvents tpRuntimeGlobal As System.Windows.Forms.TabPage
    Private WithEvents txtTimeToStop As System.Windows.Forms.MaskedTextBox
    Private WithEvents txtTimeToStart As System.Windows.Forms.MaskedTextBox
    Private WithEvents lblTimeToStop As System.Windows.Forms.Label
    Private WithEvents lblTimeToStart As System.Windows.Forms.Label
    Private WithEvents lblTimerintervall As System.Windows.Forms.Label
    Private WithEvents txtWorkdir As System.Windows.Forms.TextBox
    Private WithEvents lblWorkdir As System.Windows.Forms.Label
    Private WithEvents cmdJobpath As System.Windows.Forms.Button
    Private WithEvents txtJobpath As System.Windows.Forms.TextBox
    Private WithEvents lblJobpath As System.Windows.Forms.Label
    Private WithEvents cmdWorkdir As System.Windows.Forms.Button
    Private WithEvents chkDbWindowsAuthentication As System.Windows.Forms.CheckBox
    Private WithEvents lblDbWindowsAuthentication As System.Windows.Forms.Label
    Private WithEvents lblDebugInfo As System.Windows.Forms.Label
    Private WithEvents chkDebug As System.Windows.Forms.CheckBox
    Private WithEvents lblDebug As System.Windows.Forms.Label
    Private WithEvents txtTimerintervall As System.Windows.Forms.NumericUpDown
    Private WithEvents tpRuntimeLocal As System.Windows.Forms.TabPage
    Private WithEvents lblGlobalTimeout As System.Windows.Forms.Label
    Friend WithEvents txtGlobalTimeout As System.Windows.Forms.TextBox
    Private WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Private WithEvents dgvVariables As System.Windows.Forms.DataGridView
    Private WithEvents lblVariables As System.Windows.Forms.Label
    Friend WithEvents colKey As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colStatic As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents TabPageJobTimer As TabPage
    Friend WithEvents ElementHost1 As Control
    Friend JobTimeplaner1 As Object
    Friend WithEvents LabelInfoJobSelect As Label
    Friend WithEvents ListBox1 As ListBox
    Private WithEvents cmdEditDatabaseCancel As Button
    Private WithEvents cmdEditDatabase As Button
    Friend WithEvents tpAddJobTimer As TabPage
End Class
