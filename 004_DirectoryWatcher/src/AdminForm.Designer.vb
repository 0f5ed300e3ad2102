<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class AdminForm
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AdminForm))
        Me.MenuStripAdmin = New System.Windows.Forms.MenuStrip()
        Me.tsmFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmTools = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmRegister = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmShowHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripAdmin = New System.Windows.Forms.ToolStrip()
        Me.tsbSave = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbServiceStart = New System.Windows.Forms.ToolStripButton()
        Me.tsbServiceStop = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbUninstallService = New System.Windows.Forms.ToolStripButton()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.ContextMenuStripActions = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmContextNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmContextDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtDescription = New System.Windows.Forms.RichTextBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtJobRename = New System.Windows.Forms.TextBox()
        Me.cmdJobRename = New System.Windows.Forms.Button()
        Me.lblExcludeFilterExample = New System.Windows.Forms.Label()
        Me.lblFilter = New System.Windows.Forms.Label()
        Me.txtFilter = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtJobInitial = New System.Windows.Forms.TextBox()
        Me.cmdJobInitial = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtServiceDescription = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.nudIntervall = New System.Windows.Forms.NumericUpDown()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtJobTimer = New System.Windows.Forms.TextBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtJobDelete = New System.Windows.Forms.TextBox()
        Me.cmdJobDelete = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtJobChange = New System.Windows.Forms.TextBox()
        Me.cmdJobChange = New System.Windows.Forms.Button()
        Me.chkTrigger = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtJobAdd = New System.Windows.Forms.TextBox()
        Me.cmdJobAdd = New System.Windows.Forms.Button()
        Me.lblDir = New System.Windows.Forms.Label()
        Me.txtDir = New System.Windows.Forms.TextBox()
        Me.cmdDir = New System.Windows.Forms.Button()
        Me.lblName = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.chkRecursive = New System.Windows.Forms.CheckBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.rdbUserAccount = New System.Windows.Forms.RadioButton()
        Me.rdbLocalSystemAccount = New System.Windows.Forms.RadioButton()
        Me.txtUser = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.lblStartMode = New System.Windows.Forms.Label()
        Me.cobStartMode = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.atSources = New Global.DirectoryWatcher.SolrotiaTree()
        Me.colService = New DevComponents.AdvTree.ColumnHeader()
        Me.colServiceStatus = New DevComponents.AdvTree.ColumnHeader()
        Me.colStartType = New DevComponents.AdvTree.ColumnHeader()
        Me.NodeConnector1 = New DevComponents.AdvTree.NodeConnector()
        Me.ElementStyle1 = New DevComponents.DotNetBar.ElementStyle()
        Me.WatcherServiceBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.MenuStripAdmin.SuspendLayout()
        Me.ToolStripAdmin.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.ContextMenuStripActions.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.nudIntervall, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.atSources, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WatcherServiceBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStripAdmin
        '
        Me.MenuStripAdmin.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmFile, Me.tsmTools, Me.tsmHelp})
        Me.MenuStripAdmin.Location = New System.Drawing.Point(0, 0)
        Me.MenuStripAdmin.Name = "MenuStripAdmin"
        Me.MenuStripAdmin.Size = New System.Drawing.Size(902, 24)
        Me.MenuStripAdmin.TabIndex = 18
        Me.MenuStripAdmin.Text = "MenuStrip1"
        '
        'tsmFile
        '
        Me.tsmFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmSave, Me.ToolStripSeparator1, Me.tsmExit})
        Me.tsmFile.Name = "tsmFile"
        Me.tsmFile.Size = New System.Drawing.Size(46, 20)
        Me.tsmFile.Text = "&Datei"
        '
        'tsmSave
        '
        Me.tsmSave.Image = My.Resources.Save_16x
        Me.tsmSave.Name = "tsmSave"
        Me.tsmSave.Size = New System.Drawing.Size(162, 22)
        Me.tsmSave.Text = "&Speichern"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(159, 6)
        '
        'tsmExit
        '
        Me.tsmExit.Name = "tsmExit"
        Me.tsmExit.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.F4), System.Windows.Forms.Keys)
        Me.tsmExit.Size = New System.Drawing.Size(162, 22)
        Me.tsmExit.Text = "Beenden"
        '
        'tsmTools
        '
        Me.tsmTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmOptions, Me.tsmRegister})
        Me.tsmTools.Name = "tsmTools"
        Me.tsmTools.Size = New System.Drawing.Size(50, 20)
        Me.tsmTools.Text = "Extras"
        '
        'tsmOptions
        '
        Me.tsmOptions.Name = "tsmOptions"
        Me.tsmOptions.Size = New System.Drawing.Size(145, 22)
        Me.tsmOptions.Text = "Optionen..."
        '
        'tsmRegister
        '
        Me.tsmRegister.Name = "tsmRegister"
        Me.tsmRegister.Size = New System.Drawing.Size(145, 22)
        Me.tsmRegister.Text = "Registrieren..."
        '
        'tsmHelp
        '
        Me.tsmHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmShowHelp, Me.tsmInfo})
        Me.tsmHelp.Name = "tsmHelp"
        Me.tsmHelp.Size = New System.Drawing.Size(44, 20)
        Me.tsmHelp.Text = "Hilfe"
        '
        'tsmShowHelp
        '
        Me.tsmShowHelp.Name = "tsmShowHelp"
        Me.tsmShowHelp.Size = New System.Drawing.Size(149, 22)
        Me.tsmShowHelp.Text = "Hilfe anzeigen"
        Me.tsmShowHelp.Visible = False
        '
        'tsmInfo
        '
        Me.tsmInfo.Name = "tsmInfo"
        Me.tsmInfo.Size = New System.Drawing.Size(149, 22)
        Me.tsmInfo.Text = "Info..."
        '
        'ToolStripAdmin
        '
        Me.ToolStripAdmin.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbSave, Me.ToolStripSeparator2, Me.tsbServiceStart, Me.tsbServiceStop, Me.ToolStripSeparator3, Me.tsbUninstallService})
        Me.ToolStripAdmin.Location = New System.Drawing.Point(0, 24)
        Me.ToolStripAdmin.Name = "ToolStripAdmin"
        Me.ToolStripAdmin.Size = New System.Drawing.Size(902, 25)
        Me.ToolStripAdmin.TabIndex = 19
        Me.ToolStripAdmin.Text = "ToolStrip1"
        '
        'tsbSave
        '
        Me.tsbSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSave.Enabled = False
        Me.tsbSave.Image = My.Resources.Save_16x
        Me.tsbSave.Name = "tsbSave"
        Me.tsbSave.Size = New System.Drawing.Size(23, 22)
        Me.tsbSave.Text = "Speichern"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'tsbServiceStart
        '
        Me.tsbServiceStart.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbServiceStart.Image = My.Resources.Start_16x
        Me.tsbServiceStart.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbServiceStart.Name = "tsbServiceStart"
        Me.tsbServiceStart.Size = New System.Drawing.Size(23, 22)
        Me.tsbServiceStart.Text = "Start"
        '
        'tsbServiceStop
        '
        Me.tsbServiceStop.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbServiceStop.Image = My.Resources.Stop_16x
        Me.tsbServiceStop.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbServiceStop.Name = "tsbServiceStop"
        Me.tsbServiceStop.Size = New System.Drawing.Size(23, 22)
        Me.tsbServiceStop.Text = "Stop"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'tsbUninstallService
        '
        Me.tsbUninstallService.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbUninstallService.Image = My.Resources.Delete_16x
        Me.tsbUninstallService.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbUninstallService.Name = "tsbUninstallService"
        Me.tsbUninstallService.Size = New System.Drawing.Size(23, 22)
        Me.tsbUninstallService.Text = "Löschen"
        Me.tsbUninstallService.ToolTipText = "Dienst deinstallieren (Diesntkonfiguration bleibt erhalten)"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 49)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer3)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.TabControl1)
        Me.SplitContainer1.Panel2.DataBindings.Add(New System.Windows.Forms.Binding("Tag", Me.WatcherServiceBindingSource, "Name", True))
        Me.SplitContainer1.Size = New System.Drawing.Size(902, 524)
        Me.SplitContainer1.SplitterDistance = 357
        Me.SplitContainer1.TabIndex = 20
        '
        'SplitContainer3
        '
        Me.SplitContainer3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.atSources)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.txtDescription)
        Me.SplitContainer3.Size = New System.Drawing.Size(357, 524)
        Me.SplitContainer3.SplitterDistance = 453
        Me.SplitContainer3.TabIndex = 9
        '
        'ContextMenuStripActions
        '
        Me.ContextMenuStripActions.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmContextNew, Me.tsmContextDelete})
        Me.ContextMenuStripActions.Name = "ContextMenuStripActions"
        Me.ContextMenuStripActions.Size = New System.Drawing.Size(278, 48)
        '
        'tsmContextNew
        '
        Me.tsmContextNew.Image = My.Resources.New_16x
        Me.tsmContextNew.Name = "tsmContextNew"
        Me.tsmContextNew.Size = New System.Drawing.Size(277, 22)
        Me.tsmContextNew.Text = "Neu"
        Me.tsmContextNew.Visible = False
        '
        'tsmContextDelete
        '
        Me.tsmContextDelete.Image = My.Resources.Delete_16x
        Me.tsmContextDelete.Name = "tsmContextDelete"
        Me.tsmContextDelete.Size = New System.Drawing.Size(277, 22)
        Me.tsmContextDelete.Text = "Dienstkonfiguration endgültig löschen"
        Me.tsmContextDelete.Visible = False
        '
        'txtDescription
        '
        Me.txtDescription.BackColor = System.Drawing.SystemColors.Control
        Me.txtDescription.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtDescription.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtDescription.Location = New System.Drawing.Point(0, 0)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.ReadOnly = True
        Me.txtDescription.Size = New System.Drawing.Size(353, 63)
        Me.txtDescription.TabIndex = 0
        Me.txtDescription.Text = ""
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(537, 520)
        Me.TabControl1.TabIndex = 42
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label15)
        Me.TabPage1.Controls.Add(Me.txtJobRename)
        Me.TabPage1.Controls.Add(Me.cmdJobRename)
        Me.TabPage1.Controls.Add(Me.lblExcludeFilterExample)
        Me.TabPage1.Controls.Add(Me.lblFilter)
        Me.TabPage1.Controls.Add(Me.txtFilter)
        Me.TabPage1.Controls.Add(Me.Label13)
        Me.TabPage1.Controls.Add(Me.txtJobInitial)
        Me.TabPage1.Controls.Add(Me.cmdJobInitial)
        Me.TabPage1.Controls.Add(Me.Label12)
        Me.TabPage1.Controls.Add(Me.txtServiceDescription)
        Me.TabPage1.Controls.Add(Me.Label11)
        Me.TabPage1.Controls.Add(Me.Label10)
        Me.TabPage1.Controls.Add(Me.nudIntervall)
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage1.Controls.Add(Me.txtJobTimer)
        Me.TabPage1.Controls.Add(Me.Button5)
        Me.TabPage1.Controls.Add(Me.CheckBox4)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.txtJobDelete)
        Me.TabPage1.Controls.Add(Me.cmdJobDelete)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.txtJobChange)
        Me.TabPage1.Controls.Add(Me.cmdJobChange)
        Me.TabPage1.Controls.Add(Me.chkTrigger)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.txtJobAdd)
        Me.TabPage1.Controls.Add(Me.cmdJobAdd)
        Me.TabPage1.Controls.Add(Me.lblDir)
        Me.TabPage1.Controls.Add(Me.txtDir)
        Me.TabPage1.Controls.Add(Me.cmdDir)
        Me.TabPage1.Controls.Add(Me.lblName)
        Me.TabPage1.Controls.Add(Me.txtName)
        Me.TabPage1.Controls.Add(Me.chkRecursive)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(529, 494)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Allgemein"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(30, 335)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(71, 13)
        Me.Label15.TabIndex = 80
        Me.Label15.Text = "Umbenennen"
        '
        'txtJobRename
        '
        Me.txtJobRename.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtJobRename.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.WatcherServiceBindingSource, "JobOnRename", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.txtJobRename.Location = New System.Drawing.Point(110, 332)
        Me.txtJobRename.Name = "txtJobRename"
        Me.txtJobRename.Size = New System.Drawing.Size(365, 20)
        Me.txtJobRename.TabIndex = 79
        '
        'cmdJobRename
        '
        Me.cmdJobRename.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdJobRename.Location = New System.Drawing.Point(481, 330)
        Me.cmdJobRename.Name = "cmdJobRename"
        Me.cmdJobRename.Size = New System.Drawing.Size(36, 23)
        Me.cmdJobRename.TabIndex = 78
        Me.cmdJobRename.Text = "..."
        Me.cmdJobRename.UseVisualStyleBackColor = True
        '
        'lblExcludeFilterExample
        '
        Me.lblExcludeFilterExample.AutoSize = True
        Me.lblExcludeFilterExample.Location = New System.Drawing.Point(110, 163)
        Me.lblExcludeFilterExample.Name = "lblExcludeFilterExample"
        Me.lblExcludeFilterExample.Size = New System.Drawing.Size(195, 13)
        Me.lblExcludeFilterExample.TabIndex = 77
        Me.lblExcludeFilterExample.Text = "z.B.: *.tmp; ~*.* (mit Semikolon getrennt)"
        '
        'lblFilter
        '
        Me.lblFilter.AutoSize = True
        Me.lblFilter.Location = New System.Drawing.Point(30, 139)
        Me.lblFilter.Name = "lblFilter"
        Me.lblFilter.Size = New System.Drawing.Size(29, 13)
        Me.lblFilter.TabIndex = 76
        Me.lblFilter.Text = "Filter"
        '
        'txtFilter
        '
        Me.txtFilter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFilter.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.WatcherServiceBindingSource, "Filter", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.txtFilter.Location = New System.Drawing.Point(110, 136)
        Me.txtFilter.Name = "txtFilter"
        Me.txtFilter.Size = New System.Drawing.Size(365, 20)
        Me.txtFilter.TabIndex = 75
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(30, 197)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(31, 13)
        Me.Label13.TabIndex = 73
        Me.Label13.Text = "Initial"
        '
        'txtJobInitial
        '
        Me.txtJobInitial.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtJobInitial.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.WatcherServiceBindingSource, "JobInitial", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.txtJobInitial.Location = New System.Drawing.Point(110, 194)
        Me.txtJobInitial.Name = "txtJobInitial"
        Me.txtJobInitial.Size = New System.Drawing.Size(365, 20)
        Me.txtJobInitial.TabIndex = 72
        '
        'cmdJobInitial
        '
        Me.cmdJobInitial.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdJobInitial.Location = New System.Drawing.Point(481, 192)
        Me.cmdJobInitial.Name = "cmdJobInitial"
        Me.cmdJobInitial.Size = New System.Drawing.Size(36, 23)
        Me.cmdJobInitial.TabIndex = 71
        Me.cmdJobInitial.Text = "..."
        Me.cmdJobInitial.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(30, 60)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(72, 13)
        Me.Label12.TabIndex = 70
        Me.Label12.Text = "Beschreibung"
        '
        'txtServiceDescription
        '
        Me.txtServiceDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtServiceDescription.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.WatcherServiceBindingSource, "Description", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.txtServiceDescription.Location = New System.Drawing.Point(110, 60)
        Me.txtServiceDescription.Name = "txtServiceDescription"
        Me.txtServiceDescription.Size = New System.Drawing.Size(365, 20)
        Me.txtServiceDescription.TabIndex = 69
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(196, 392)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(56, 13)
        Me.Label11.TabIndex = 64
        Me.Label11.Text = "Sekunden"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(30, 392)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(44, 13)
        Me.Label10.TabIndex = 63
        Me.Label10.Text = "Intervall"
        '
        'nudIntervall
        '
        Me.nudIntervall.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.WatcherServiceBindingSource, "Intervall", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.nudIntervall.Location = New System.Drawing.Point(110, 390)
        Me.nudIntervall.Maximum = New Decimal(New Integer() {86400, 0, 0, 0})
        Me.nudIntervall.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudIntervall.Name = "nudIntervall"
        Me.nudIntervall.Size = New System.Drawing.Size(80, 20)
        Me.nudIntervall.TabIndex = 62
        Me.nudIntervall.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(30, 419)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(24, 13)
        Me.Label9.TabIndex = 61
        Me.Label9.Text = "Job"
        '
        'txtJobTimer
        '
        Me.txtJobTimer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtJobTimer.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.WatcherServiceBindingSource, "JobOnTimer", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.txtJobTimer.Location = New System.Drawing.Point(110, 416)
        Me.txtJobTimer.Name = "txtJobTimer"
        Me.txtJobTimer.Size = New System.Drawing.Size(365, 20)
        Me.txtJobTimer.TabIndex = 60
        '
        'Button5
        '
        Me.Button5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button5.Location = New System.Drawing.Point(481, 414)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(36, 23)
        Me.Button5.TabIndex = 59
        Me.Button5.Text = "..."
        Me.Button5.UseVisualStyleBackColor = True
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.WatcherServiceBindingSource, "RunTimer", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckBox4.Location = New System.Drawing.Point(33, 372)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(52, 17)
        Me.CheckBox4.TabIndex = 58
        Me.CheckBox4.Text = "Timer"
        Me.CheckBox4.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(30, 309)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 13)
        Me.Label3.TabIndex = 57
        Me.Label3.Text = "Löschen"
        '
        'txtJobDelete
        '
        Me.txtJobDelete.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtJobDelete.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.WatcherServiceBindingSource, "JobOnDeleted", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.txtJobDelete.Location = New System.Drawing.Point(110, 306)
        Me.txtJobDelete.Name = "txtJobDelete"
        Me.txtJobDelete.Size = New System.Drawing.Size(365, 20)
        Me.txtJobDelete.TabIndex = 56
        '
        'cmdJobDelete
        '
        Me.cmdJobDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdJobDelete.Location = New System.Drawing.Point(481, 304)
        Me.cmdJobDelete.Name = "cmdJobDelete"
        Me.cmdJobDelete.Size = New System.Drawing.Size(36, 23)
        Me.cmdJobDelete.TabIndex = 55
        Me.cmdJobDelete.Text = "..."
        Me.cmdJobDelete.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(30, 283)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 13)
        Me.Label2.TabIndex = 54
        Me.Label2.Text = "Ändern"
        '
        'txtJobChange
        '
        Me.txtJobChange.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtJobChange.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.WatcherServiceBindingSource, "JobOnChanged", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.txtJobChange.Location = New System.Drawing.Point(110, 280)
        Me.txtJobChange.Name = "txtJobChange"
        Me.txtJobChange.Size = New System.Drawing.Size(365, 20)
        Me.txtJobChange.TabIndex = 53
        '
        'cmdJobChange
        '
        Me.cmdJobChange.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdJobChange.Location = New System.Drawing.Point(481, 278)
        Me.cmdJobChange.Name = "cmdJobChange"
        Me.cmdJobChange.Size = New System.Drawing.Size(36, 23)
        Me.cmdJobChange.TabIndex = 52
        Me.cmdJobChange.Text = "..."
        Me.cmdJobChange.UseVisualStyleBackColor = True
        '
        'chkTrigger
        '
        Me.chkTrigger.AutoSize = True
        Me.chkTrigger.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.WatcherServiceBindingSource, "RunWatcher", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.chkTrigger.Location = New System.Drawing.Point(33, 230)
        Me.chkTrigger.Name = "chkTrigger"
        Me.chkTrigger.Size = New System.Drawing.Size(93, 17)
        Me.chkTrigger.TabIndex = 51
        Me.chkTrigger.Text = "Überwachung"
        Me.chkTrigger.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(30, 257)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(61, 13)
        Me.Label1.TabIndex = 50
        Me.Label1.Text = "Hinzufügen"
        '
        'txtJobAdd
        '
        Me.txtJobAdd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtJobAdd.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.WatcherServiceBindingSource, "JobOnCreated", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.txtJobAdd.Location = New System.Drawing.Point(110, 254)
        Me.txtJobAdd.Name = "txtJobAdd"
        Me.txtJobAdd.Size = New System.Drawing.Size(365, 20)
        Me.txtJobAdd.TabIndex = 49
        '
        'cmdJobAdd
        '
        Me.cmdJobAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdJobAdd.Location = New System.Drawing.Point(481, 252)
        Me.cmdJobAdd.Name = "cmdJobAdd"
        Me.cmdJobAdd.Size = New System.Drawing.Size(36, 23)
        Me.cmdJobAdd.TabIndex = 48
        Me.cmdJobAdd.Text = "..."
        Me.cmdJobAdd.UseVisualStyleBackColor = True
        '
        'lblDir
        '
        Me.lblDir.AutoSize = True
        Me.lblDir.Location = New System.Drawing.Point(30, 87)
        Me.lblDir.Name = "lblDir"
        Me.lblDir.Size = New System.Drawing.Size(61, 13)
        Me.lblDir.TabIndex = 47
        Me.lblDir.Text = "Verzeichnis"
        '
        'txtDir
        '
        Me.txtDir.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDir.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.WatcherServiceBindingSource, "Directory", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.txtDir.Location = New System.Drawing.Point(110, 87)
        Me.txtDir.Name = "txtDir"
        Me.txtDir.Size = New System.Drawing.Size(365, 20)
        Me.txtDir.TabIndex = 46
        '
        'cmdDir
        '
        Me.cmdDir.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDir.Location = New System.Drawing.Point(481, 85)
        Me.cmdDir.Name = "cmdDir"
        Me.cmdDir.Size = New System.Drawing.Size(36, 23)
        Me.cmdDir.TabIndex = 45
        Me.cmdDir.Text = "..."
        Me.cmdDir.UseVisualStyleBackColor = True
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(30, 34)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(35, 13)
        Me.lblName.TabIndex = 44
        Me.lblName.Text = "Name"
        '
        'txtName
        '
        Me.txtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtName.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.WatcherServiceBindingSource, "Name", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.txtName.Location = New System.Drawing.Point(110, 34)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(365, 20)
        Me.txtName.TabIndex = 43
        '
        'chkRecursive
        '
        Me.chkRecursive.AutoSize = True
        Me.chkRecursive.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.WatcherServiceBindingSource, "Recursive", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.chkRecursive.Location = New System.Drawing.Point(110, 113)
        Me.chkRecursive.Name = "chkRecursive"
        Me.chkRecursive.Size = New System.Drawing.Size(138, 17)
        Me.chkRecursive.TabIndex = 42
        Me.chkRecursive.Text = "inkl. Unterverzeichnisse"
        Me.chkRecursive.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.txtPassword)
        Me.TabPage2.Controls.Add(Me.rdbUserAccount)
        Me.TabPage2.Controls.Add(Me.rdbLocalSystemAccount)
        Me.TabPage2.Controls.Add(Me.txtUser)
        Me.TabPage2.Controls.Add(Me.Label14)
        Me.TabPage2.Controls.Add(Me.lblStartMode)
        Me.TabPage2.Controls.Add(Me.cobStartMode)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(529, 494)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Anmelden"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'txtPassword
        '
        Me.txtPassword.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.WatcherServiceBindingSource, "Password", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.txtPassword.Location = New System.Drawing.Point(132, 122)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(254, 20)
        Me.txtPassword.TabIndex = 82
        '
        'rdbUserAccount
        '
        Me.rdbUserAccount.AutoSize = True
        Me.rdbUserAccount.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.WatcherServiceBindingSource, "UseUserAccount", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.rdbUserAccount.Location = New System.Drawing.Point(22, 96)
        Me.rdbUserAccount.Name = "rdbUserAccount"
        Me.rdbUserAccount.Size = New System.Drawing.Size(88, 17)
        Me.rdbUserAccount.TabIndex = 81
        Me.rdbUserAccount.Text = "Dieses Konto"
        Me.rdbUserAccount.UseVisualStyleBackColor = True
        '
        'rdbLocalSystemAccount
        '
        Me.rdbLocalSystemAccount.AutoSize = True
        Me.rdbLocalSystemAccount.Checked = True
        Me.rdbLocalSystemAccount.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.WatcherServiceBindingSource, "UseSystemAccount", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.rdbLocalSystemAccount.Location = New System.Drawing.Point(22, 73)
        Me.rdbLocalSystemAccount.Name = "rdbLocalSystemAccount"
        Me.rdbLocalSystemAccount.Size = New System.Drawing.Size(126, 17)
        Me.rdbLocalSystemAccount.TabIndex = 80
        Me.rdbLocalSystemAccount.TabStop = True
        Me.rdbLocalSystemAccount.Text = "Lokales Systemkonto"
        Me.rdbLocalSystemAccount.UseVisualStyleBackColor = True
        '
        'txtUser
        '
        Me.txtUser.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.WatcherServiceBindingSource, "User", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.txtUser.Location = New System.Drawing.Point(132, 96)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(254, 20)
        Me.txtUser.TabIndex = 79
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(41, 125)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(52, 13)
        Me.Label14.TabIndex = 78
        Me.Label14.Text = "Kennwort"
        '
        'lblStartMode
        '
        Me.lblStartMode.AutoSize = True
        Me.lblStartMode.Location = New System.Drawing.Point(19, 39)
        Me.lblStartMode.Name = "lblStartMode"
        Me.lblStartMode.Size = New System.Drawing.Size(43, 13)
        Me.lblStartMode.TabIndex = 77
        Me.lblStartMode.Text = "Starttyp"
        '
        'cobStartMode
        '
        Me.cobStartMode.DataBindings.Add(New System.Windows.Forms.Binding("SelectedValue", Me.WatcherServiceBindingSource, "StartMode", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.cobStartMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStartMode.FormattingEnabled = True
        Me.cobStartMode.Location = New System.Drawing.Point(132, 36)
        Me.cobStartMode.Name = "cobStartMode"
        Me.cobStartMode.Size = New System.Drawing.Size(121, 21)
        Me.cobStartMode.TabIndex = 76
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(0, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 23)
        Me.Label4.TabIndex = 0
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(0, 0)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(100, 20)
        Me.TextBox1.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(0, 0)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 0
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(0, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 23)
        Me.Label5.TabIndex = 0
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(0, 0)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(100, 20)
        Me.TextBox2.TabIndex = 0
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(0, 0)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 0
        '
        'CheckBox2
        '
        Me.CheckBox2.Location = New System.Drawing.Point(0, 0)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(104, 24)
        Me.CheckBox2.TabIndex = 0
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(0, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(100, 23)
        Me.Label6.TabIndex = 0
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(0, 0)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(100, 20)
        Me.TextBox3.TabIndex = 0
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(0, 0)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(75, 23)
        Me.Button3.TabIndex = 0
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(0, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(100, 23)
        Me.Label7.TabIndex = 0
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(0, 0)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(100, 20)
        Me.TextBox4.TabIndex = 0
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(0, 0)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(75, 23)
        Me.Button4.TabIndex = 0
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(0, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(100, 23)
        Me.Label8.TabIndex = 0
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(0, 0)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(100, 20)
        Me.TextBox5.TabIndex = 0
        '
        'CheckBox3
        '
        Me.CheckBox3.Location = New System.Drawing.Point(0, 0)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(104, 24)
        Me.CheckBox3.TabIndex = 0
        '
        'atSources
        '
        Me.atSources.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline
        Me.atSources.AllowDrop = True
        Me.atSources.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.atSources.BackColor = System.Drawing.SystemColors.Window
        '
        '
        '
        Me.atSources.BackgroundStyle.Class = "TreeBorderKey"
        Me.atSources.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.atSources.CheckBoxImageChecked = My.Resources.Checkbox_checked
        Me.atSources.CheckBoxImageUnChecked = My.Resources.Checkbox_Unchecked
        Me.atSources.Columns.Add(Me.colService)
        Me.atSources.Columns.Add(Me.colServiceStatus)
        Me.atSources.Columns.Add(Me.colStartType)
        Me.atSources.ContextMenuStrip = Me.ContextMenuStripActions
        Me.atSources.LicenseKey = "YOUR-DOTNETBAR-LICENSE-KEY"
        Me.atSources.Location = New System.Drawing.Point(0, 0)
        Me.atSources.Name = "atSources"
        Me.atSources.NodesConnector = Me.NodeConnector1
        Me.atSources.NodeStyle = Me.ElementStyle1
        Me.atSources.PaintDragDropInsertMarker = False
        Me.atSources.PathSeparator = ";"
        Me.atSources.Size = New System.Drawing.Size(355, 426)
        Me.atSources.Styles.Add(Me.ElementStyle1)
        Me.atSources.TabIndex = 0
        Me.atSources.Text = "AdvTree1"
        '
        'colService
        '
        Me.colService.ColumnName = "colName"
        Me.colService.DataFieldName = "Name"
        Me.colService.MinimumWidth = 100
        Me.colService.Name = "colService"
        Me.colService.Text = "Service"
        Me.colService.Width.Absolute = 100
        Me.colService.Width.AutoSize = True
        '
        'colServiceStatus
        '
        Me.colServiceStatus.ColumnName = "colStatus"
        Me.colServiceStatus.DataFieldName = "Status"
        Me.colServiceStatus.MinimumWidth = 50
        Me.colServiceStatus.Name = "colServiceStatus"
        Me.colServiceStatus.Text = "Status"
        Me.colServiceStatus.Width.Absolute = 100
        '
        'colStartType
        '
        Me.colStartType.ColumnName = "colStartMode"
        Me.colStartType.MinimumWidth = 50
        Me.colStartType.Name = "colStartType"
        Me.colStartType.Text = "StartMode"
        Me.colStartType.Width.Absolute = 50
        '
        'ElementStyle1
        '
        Me.ElementStyle1.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle1.Name = "ElementStyle1"
        Me.ElementStyle1.TextColor = System.Drawing.SystemColors.ControlText
        '
        'WatcherServiceBindingSource
        '
        Me.WatcherServiceBindingSource.DataSource = GetType(Global.DirectoryWatcher.WatcherService)
        '
        'AdminForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(902, 573)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.ToolStripAdmin)
        Me.Controls.Add(Me.MenuStripAdmin)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "AdminForm"
        Me.Text = "Directory Watcher"
        Me.MenuStripAdmin.ResumeLayout(False)
        Me.MenuStripAdmin.PerformLayout()
        Me.ToolStripAdmin.ResumeLayout(False)
        Me.ToolStripAdmin.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        Me.ContextMenuStripActions.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.nudIntervall, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.atSources, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WatcherServiceBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MenuStripAdmin As MenuStrip
    Friend WithEvents tsmOptions As ToolStripMenuItem
    Friend WithEvents ToolStripAdmin As ToolStrip
    Friend WithEvents SplitContainer1 As SplitContainer
    Private WithEvents atSources As Global.DirectoryWatcher.SolrotiaTree
    Friend WithEvents ElementStyle1 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents ContextMenuStripActions As ContextMenuStrip
    Friend WithEvents tsmContextDelete As ToolStripMenuItem
    Private WithEvents tsmContextNew As ToolStripMenuItem
    Friend WithEvents SplitContainer3 As SplitContainer
    Friend WithEvents txtDescription As RichTextBox
    Friend WithEvents NodeConnector1 As DevComponents.AdvTree.NodeConnector
    Private WithEvents tsmFile As ToolStripMenuItem
    Private WithEvents tsmSave As ToolStripMenuItem
    Private WithEvents ToolStripSeparator1 As ToolStripSeparator
    Private WithEvents tsmExit As ToolStripMenuItem
    Private WithEvents tsbSave As ToolStripButton
    Private WithEvents tsmTools As ToolStripMenuItem
    Private WithEvents tsmHelp As ToolStripMenuItem
    Private WithEvents tsmShowHelp As ToolStripMenuItem
    Private WithEvents tsmInfo As ToolStripMenuItem
    Friend WithEvents Label4 As Label
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Button1 As Button
    Friend WithEvents Label5 As Label
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents Button2 As Button
    Friend WithEvents CheckBox2 As CheckBox
    Friend WithEvents Label6 As Label
    Friend WithEvents TextBox3 As TextBox
    Friend WithEvents Button3 As Button
    Friend WithEvents Label7 As Label
    Friend WithEvents TextBox4 As TextBox
    Friend WithEvents Button4 As Button
    Friend WithEvents Label8 As Label
    Friend WithEvents TextBox5 As TextBox
    Friend WithEvents CheckBox3 As CheckBox
    Friend WithEvents WatcherServiceBindingSource As BindingSource
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents Label13 As Label
    Friend WithEvents txtJobInitial As TextBox
    Friend WithEvents cmdJobInitial As Button
    Friend WithEvents Label12 As Label
    Friend WithEvents txtServiceDescription As TextBox
    Friend WithEvents Label11 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents nudIntervall As NumericUpDown
    Friend WithEvents Label9 As Label
    Friend WithEvents txtJobTimer As TextBox
    Friend WithEvents Button5 As Button
    Friend WithEvents CheckBox4 As CheckBox
    Friend WithEvents Label3 As Label
    Friend WithEvents txtJobDelete As TextBox
    Friend WithEvents cmdJobDelete As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents txtJobChange As TextBox
    Friend WithEvents cmdJobChange As Button
    Friend WithEvents chkTrigger As CheckBox
    Friend WithEvents Label1 As Label
    Friend WithEvents txtJobAdd As TextBox
    Friend WithEvents cmdJobAdd As Button
    Friend WithEvents lblDir As Label
    Friend WithEvents txtDir As TextBox
    Friend WithEvents cmdDir As Button
    Friend WithEvents lblName As Label
    Friend WithEvents txtName As TextBox
    Friend WithEvents chkRecursive As CheckBox
    Friend WithEvents TabPage2 As TabPage
    Private WithEvents colServiceStatus As DevComponents.AdvTree.ColumnHeader
    Private WithEvents colService As DevComponents.AdvTree.ColumnHeader
    Private WithEvents colStartType As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents lblStartMode As Label
    Friend WithEvents cobStartMode As ComboBox
    Friend WithEvents txtPassword As TextBox
    Friend WithEvents rdbUserAccount As RadioButton
    Friend WithEvents rdbLocalSystemAccount As RadioButton
    Friend WithEvents txtUser As TextBox
    Friend WithEvents Label14 As Label
    Friend WithEvents tsbServiceStart As ToolStripButton
    Friend WithEvents tsbServiceStop As ToolStripButton
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents tsbUninstallService As ToolStripButton
    Friend WithEvents lblFilter As Label
    Friend WithEvents txtFilter As TextBox
    Friend WithEvents lblExcludeFilterExample As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents txtJobRename As TextBox
    Friend WithEvents cmdJobRename As Button
    Private WithEvents tsmRegister As ToolStripMenuItem
End Class
