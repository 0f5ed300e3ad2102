<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdminForm
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AdminForm))
        Me.MenuStripAdmin = New System.Windows.Forms.MenuStrip()
        Me.tsmFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmSaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmTools = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmRegister = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmShowHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripAdmin = New System.Windows.Forms.ToolStrip()
        Me.tsbNew = New System.Windows.Forms.ToolStripButton()
        Me.tsbOpen = New System.Windows.Forms.ToolStripButton()
        Me.tsbSave = New System.Windows.Forms.ToolStripButton()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.picSearch = New System.Windows.Forms.PictureBox()
        Me.atSources = New QuateTor.Print.SolrotiaTree()
        Me.ContextMenuStripActions = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmContextNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmContextDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.nodeInputFormats = New DevComponents.AdvTree.Node()
        Me.nodeOutput = New DevComponents.AdvTree.Node()
        Me.nodeOutputFormats = New DevComponents.AdvTree.Node()
        Me.nodeOutputGroups = New DevComponents.AdvTree.Node()
        Me.nodeUsersGroups = New DevComponents.AdvTree.Node()
        Me.nodeUsers = New DevComponents.AdvTree.Node()
        Me.nodeGroups = New DevComponents.AdvTree.Node()
        Me.NodeConnector1 = New DevComponents.AdvTree.NodeConnector()
        Me.ElementStyle1 = New DevComponents.DotNetBar.ElementStyle()
        Me.cmdClear = New System.Windows.Forms.Button()
        Me.txtFilter = New System.Windows.Forms.TextBox()
        Me.txtDescription = New System.Windows.Forms.RichTextBox()
        Me.InputFormatConfiguration1 = New QuateTor.Print.InputFormatConfiguration()
        Me.GroupConfiguration1 = New QuateTor.Print.GroupConfiguration()
        Me.UserConfiguration1 = New QuateTor.Print.UserConfiguration()
        Me.OutputGroupConfiguration1 = New QuateTor.Print.OutputGroupConfiguration()
        Me.OutputFormatConfiguration1 = New QuateTor.Print.OutputFormatConfiguration()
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
        CType(Me.picSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.atSources, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStripActions.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStripAdmin
        '
        Me.MenuStripAdmin.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmFile, Me.tsmTools, Me.tsmHelp})
        Me.MenuStripAdmin.Location = New System.Drawing.Point(0, 0)
        Me.MenuStripAdmin.Name = "MenuStripAdmin"
        Me.MenuStripAdmin.Size = New System.Drawing.Size(949, 24)
        Me.MenuStripAdmin.TabIndex = 18
        Me.MenuStripAdmin.Text = "MenuStrip1"
        '
        'tsmFile
        '
        Me.tsmFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmNew, Me.tsmOpen, Me.tsmSave, Me.tsmSaveAs, Me.ToolStripSeparator1, Me.tsmExit})
        Me.tsmFile.Name = "tsmFile"
        Me.tsmFile.Size = New System.Drawing.Size(46, 20)
        Me.tsmFile.Text = "&Datei"
        '
        'tsmNew
        '
        Me.tsmNew.Image = My.Resources.Resources.New_16x
        Me.tsmNew.Name = "tsmNew"
        Me.tsmNew.Size = New System.Drawing.Size(166, 22)
        Me.tsmNew.Text = "&Neu"
        Me.tsmNew.ToolTipText = "Neue Konfiguration"
        '
        'tsmOpen
        '
        Me.tsmOpen.Image = My.Resources.Resources.Open_16x
        Me.tsmOpen.Name = "tsmOpen"
        Me.tsmOpen.Size = New System.Drawing.Size(166, 22)
        Me.tsmOpen.Text = "&Öffnen"
        '
        'tsmSave
        '
        Me.tsmSave.Image = My.Resources.Resources.Save_16x
        Me.tsmSave.Name = "tsmSave"
        Me.tsmSave.Size = New System.Drawing.Size(166, 22)
        Me.tsmSave.Text = "&Speichern"
        '
        'tsmSaveAs
        '
        Me.tsmSaveAs.Name = "tsmSaveAs"
        Me.tsmSaveAs.Size = New System.Drawing.Size(166, 22)
        Me.tsmSaveAs.Text = "Speichern unter..."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(163, 6)
        '
        'tsmExit
        '
        Me.tsmExit.Name = "tsmExit"
        Me.tsmExit.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.F4), System.Windows.Forms.Keys)
        Me.tsmExit.Size = New System.Drawing.Size(166, 22)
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
        Me.tsmRegister.Visible = False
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
        Me.ToolStripAdmin.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbNew, Me.tsbOpen, Me.tsbSave})
        Me.ToolStripAdmin.Location = New System.Drawing.Point(0, 24)
        Me.ToolStripAdmin.Name = "ToolStripAdmin"
        Me.ToolStripAdmin.Size = New System.Drawing.Size(949, 25)
        Me.ToolStripAdmin.TabIndex = 19
        Me.ToolStripAdmin.Text = "ToolStrip1"
        '
        'tsbNew
        '
        Me.tsbNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbNew.Image = My.Resources.Resources.New_16x
        Me.tsbNew.Name = "tsbNew"
        Me.tsbNew.Size = New System.Drawing.Size(23, 22)
        Me.tsbNew.Text = "Neu"
        Me.tsbNew.ToolTipText = "Neue Konfiguration"
        '
        'tsbOpen
        '
        Me.tsbOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbOpen.Image = My.Resources.Resources.Open_16x
        Me.tsbOpen.Name = "tsbOpen"
        Me.tsbOpen.Size = New System.Drawing.Size(23, 22)
        Me.tsbOpen.Text = "Öffnen"
        '
        'tsbSave
        '
        Me.tsbSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSave.Enabled = False
        Me.tsbSave.Image = My.Resources.Resources.Save_16x
        Me.tsbSave.Name = "tsbSave"
        Me.tsbSave.Size = New System.Drawing.Size(23, 22)
        Me.tsbSave.Text = "Speichern"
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
        Me.SplitContainer1.Panel2.Controls.Add(Me.InputFormatConfiguration1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.GroupConfiguration1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.UserConfiguration1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.OutputGroupConfiguration1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.OutputFormatConfiguration1)
        Me.SplitContainer1.Size = New System.Drawing.Size(949, 479)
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
        Me.SplitContainer3.Panel1.Controls.Add(Me.picSearch)
        Me.SplitContainer3.Panel1.Controls.Add(Me.atSources)
        Me.SplitContainer3.Panel1.Controls.Add(Me.cmdClear)
        Me.SplitContainer3.Panel1.Controls.Add(Me.txtFilter)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.txtDescription)
        Me.SplitContainer3.Size = New System.Drawing.Size(357, 479)
        Me.SplitContainer3.SplitterDistance = 412
        Me.SplitContainer3.TabIndex = 9
        '
        'picSearch
        '
        Me.picSearch.Image = CType(resources.GetObject("picSearch.Image"), System.Drawing.Image)
        Me.picSearch.Location = New System.Drawing.Point(4, 5)
        Me.picSearch.Name = "picSearch"
        Me.picSearch.Size = New System.Drawing.Size(20, 20)
        Me.picSearch.TabIndex = 8
        Me.picSearch.TabStop = False
        '
        'atSources
        '
        Me.atSources.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline
        Me.atSources.AllowDrop = True
        Me.atSources.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.atSources.BackColor = System.Drawing.SystemColors.Window
        Me.atSources.BackgroundStyle.Class = "TreeBorderKey"
        Me.atSources.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.atSources.CheckBoxImageChecked = My.Resources.Resources.Checkbox_checked
        Me.atSources.CheckBoxImageUnChecked = My.Resources.Resources.Checkbox_Unchecked
        Me.atSources.ContextMenuStrip = Me.ContextMenuStripActions
        Me.atSources.LicenseKey = "YOUR-LICENSE-KEY"
        Me.atSources.Location = New System.Drawing.Point(0, 25)
        Me.atSources.Name = "atSources"
        Me.atSources.Nodes.AddRange(New DevComponents.AdvTree.Node() {Me.nodeInputFormats, Me.nodeOutput, Me.nodeUsersGroups})
        Me.atSources.NodesConnector = Me.NodeConnector1
        Me.atSources.NodeStyle = Me.ElementStyle1
        Me.atSources.PaintDragDropInsertMarker = False
        Me.atSources.PathSeparator = ";"
        Me.atSources.Size = New System.Drawing.Size(355, 385)
        Me.atSources.Styles.Add(Me.ElementStyle1)
        Me.atSources.TabIndex = 0
        Me.atSources.Text = "AdvTree1"
        '
        'ContextMenuStripActions
        '
        Me.ContextMenuStripActions.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmContextNew, Me.tsmContextDelete})
        Me.ContextMenuStripActions.Name = "ContextMenuStripActions"
        Me.ContextMenuStripActions.Size = New System.Drawing.Size(119, 48)
        '
        'tsmContextNew
        '
        Me.tsmContextNew.Image = My.Resources.Resources.New_16x
        Me.tsmContextNew.Name = "tsmContextNew"
        Me.tsmContextNew.Size = New System.Drawing.Size(118, 22)
        Me.tsmContextNew.Text = "Neu"
        Me.tsmContextNew.Visible = False
        '
        'tsmContextDelete
        '
        Me.tsmContextDelete.Image = My.Resources.Resources.Delete_16x
        Me.tsmContextDelete.Name = "tsmContextDelete"
        Me.tsmContextDelete.Size = New System.Drawing.Size(118, 22)
        Me.tsmContextDelete.Text = "Löschen"
        Me.tsmContextDelete.Visible = False
        '
        'nodeInputFormats
        '
        Me.nodeInputFormats.ContextMenu = Me.ContextMenuStripActions
        Me.nodeInputFormats.DragDropEnabled = False
        Me.nodeInputFormats.Expanded = True
        Me.nodeInputFormats.Image = My.Resources.Resources.InputFormat_16x
        Me.nodeInputFormats.Name = "nodeInputFormats"
        Me.nodeInputFormats.Text = "Eingangsformat"
        '
        'nodeOutput
        '
        Me.nodeOutput.ContextMenu = Me.ContextMenuStripActions
        Me.nodeOutput.DragDropEnabled = False
        Me.nodeOutput.Expanded = True
        Me.nodeOutput.Image = My.Resources.Resources.Printer_16x
        Me.nodeOutput.Name = "nodeOutput"
        Me.nodeOutput.Nodes.AddRange(New DevComponents.AdvTree.Node() {Me.nodeOutputFormats, Me.nodeOutputGroups})
        Me.nodeOutput.Text = "Ausgabe"
        '
        'nodeOutputFormats
        '
        Me.nodeOutputFormats.Expanded = True
        Me.nodeOutputFormats.Image = My.Resources.Resources.Print_16x
        Me.nodeOutputFormats.Name = "nodeOutputFormats"
        Me.nodeOutputFormats.Text = "Format"
        '
        'nodeOutputGroups
        '
        Me.nodeOutputGroups.Expanded = True
        Me.nodeOutputGroups.Image = My.Resources.Resources.Print_16x
        Me.nodeOutputGroups.Name = "nodeOutputGroups"
        Me.nodeOutputGroups.Text = "Gruppen"
        '
        'nodeUsersGroups
        '
        Me.nodeUsersGroups.ContextMenu = Me.ContextMenuStripActions
        Me.nodeUsersGroups.DragDropEnabled = False
        Me.nodeUsersGroups.Expanded = True
        Me.nodeUsersGroups.Image = My.Resources.Resources.UsersGroups_16x
        Me.nodeUsersGroups.Name = "nodeUsersGroups"
        Me.nodeUsersGroups.Nodes.AddRange(New DevComponents.AdvTree.Node() {Me.nodeUsers, Me.nodeGroups})
        Me.nodeUsersGroups.Text = "Anwender und Gruppen"
        '
        'nodeUsers
        '
        Me.nodeUsers.Expanded = True
        Me.nodeUsers.Image = My.Resources.Resources.Users_16x
        Me.nodeUsers.Name = "nodeUsers"
        Me.nodeUsers.Text = "Anwender"
        '
        'nodeGroups
        '
        Me.nodeGroups.Expanded = True
        Me.nodeGroups.Image = My.Resources.Resources.Groups_16x
        Me.nodeGroups.Name = "nodeGroups"
        Me.nodeGroups.Text = "Gruppen"
        '
        'ElementStyle1
        '
        Me.ElementStyle1.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle1.Name = "ElementStyle1"
        Me.ElementStyle1.TextColor = System.Drawing.SystemColors.ControlText
        '
        'cmdClear
        '
        Me.cmdClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClear.BackColor = System.Drawing.SystemColors.Window
        Me.cmdClear.FlatAppearance.BorderSize = 0
        Me.cmdClear.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClear.Location = New System.Drawing.Point(331, 3)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(22, 20)
        Me.cmdClear.TabIndex = 7
        Me.cmdClear.Text = "X"
        Me.cmdClear.UseVisualStyleBackColor = False
        '
        'txtFilter
        '
        Me.txtFilter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFilter.Location = New System.Drawing.Point(25, 3)
        Me.txtFilter.Name = "txtFilter"
        Me.txtFilter.Size = New System.Drawing.Size(305, 20)
        Me.txtFilter.TabIndex = 6
        '
        'txtDescription
        '
        Me.txtDescription.BackColor = System.Drawing.SystemColors.Control
        Me.txtDescription.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtDescription.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtDescription.Location = New System.Drawing.Point(0, 0)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.ReadOnly = True
        Me.txtDescription.Size = New System.Drawing.Size(353, 59)
        Me.txtDescription.TabIndex = 0
        Me.txtDescription.Text = ""
        '
        'InputFormatConfiguration1
        '
        Me.InputFormatConfiguration1.Location = New System.Drawing.Point(19, 25)
        Me.InputFormatConfiguration1.Name = "InputFormatConfiguration1"
        Me.InputFormatConfiguration1.SelectedObject = Nothing
        Me.InputFormatConfiguration1.Size = New System.Drawing.Size(137, 193)
        Me.InputFormatConfiguration1.TabIndex = 6
        Me.InputFormatConfiguration1.Visible = False
        '
        'GroupConfiguration1
        '
        Me.GroupConfiguration1.Location = New System.Drawing.Point(179, 241)
        Me.GroupConfiguration1.Name = "GroupConfiguration1"
        Me.GroupConfiguration1.SelectedObject = Nothing
        Me.GroupConfiguration1.Size = New System.Drawing.Size(137, 213)
        Me.GroupConfiguration1.TabIndex = 5
        Me.GroupConfiguration1.Visible = False
        '
        'UserConfiguration1
        '
        Me.UserConfiguration1.Location = New System.Drawing.Point(19, 241)
        Me.UserConfiguration1.Name = "UserConfiguration1"
        Me.UserConfiguration1.SelectedObject = Nothing
        Me.UserConfiguration1.Size = New System.Drawing.Size(137, 213)
        Me.UserConfiguration1.TabIndex = 4
        Me.UserConfiguration1.Visible = False
        '
        'OutputGroupConfiguration1
        '
        Me.OutputGroupConfiguration1.Location = New System.Drawing.Point(354, 25)
        Me.OutputGroupConfiguration1.Name = "OutputGroupConfiguration1"
        Me.OutputGroupConfiguration1.SelectedObject = Nothing
        Me.OutputGroupConfiguration1.Size = New System.Drawing.Size(137, 193)
        Me.OutputGroupConfiguration1.TabIndex = 3
        Me.OutputGroupConfiguration1.Visible = False
        '
        'OutputFormatConfiguration1
        '
        Me.OutputFormatConfiguration1.Location = New System.Drawing.Point(179, 25)
        Me.OutputFormatConfiguration1.Name = "OutputFormatConfiguration1"
        Me.OutputFormatConfiguration1.SelectedObject = Nothing
        Me.OutputFormatConfiguration1.Size = New System.Drawing.Size(137, 193)
        Me.OutputFormatConfiguration1.TabIndex = 2
        Me.OutputFormatConfiguration1.Visible = False
        '
        'AdminForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(949, 528)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.ToolStripAdmin)
        Me.Controls.Add(Me.MenuStripAdmin)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "AdminForm"
        Me.Text = "Print Configuration"
        Me.MenuStripAdmin.ResumeLayout(False)
        Me.MenuStripAdmin.PerformLayout()
        Me.ToolStripAdmin.ResumeLayout(False)
        Me.ToolStripAdmin.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel1.PerformLayout()
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        CType(Me.picSearch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.atSources, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStripActions.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStripAdmin As System.Windows.Forms.MenuStrip
    Friend WithEvents tsmOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmRegister As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripAdmin As System.Windows.Forms.ToolStrip
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Private WithEvents atSources As QuateTor.Print.SolrotiaTree
    Friend WithEvents ElementStyle1 As DevComponents.DotNetBar.ElementStyle
    Private WithEvents nodeInputFormats As DevComponents.AdvTree.Node

    Friend WithEvents ContextMenuStripActions As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmContextDelete As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tsmContextNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents picSearch As System.Windows.Forms.PictureBox
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents txtDescription As System.Windows.Forms.RichTextBox
    Friend WithEvents NodeConnector1 As DevComponents.AdvTree.NodeConnector
    Private WithEvents txtFilter As System.Windows.Forms.TextBox
    Private WithEvents nodeOutput As DevComponents.AdvTree.Node
    Private WithEvents nodeUsersGroups As DevComponents.AdvTree.Node
    Private WithEvents nodeUsers As DevComponents.AdvTree.Node
    Private WithEvents nodeGroups As DevComponents.AdvTree.Node
    Private WithEvents tsbNew As System.Windows.Forms.ToolStripButton
    Private WithEvents tsbOpen As System.Windows.Forms.ToolStripButton
    Private WithEvents tsmFile As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tsmNew As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tsmOpen As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tsmSave As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tsmSaveAs As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents tsmExit As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tsbSave As System.Windows.Forms.ToolStripButton
    Private WithEvents tsmTools As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tsmHelp As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tsmShowHelp As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tsmInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OutputFormatConfiguration1 As QuateTor.Print.OutputFormatConfiguration
    Private WithEvents nodeOutputFormats As DevComponents.AdvTree.Node
    Private WithEvents nodeOutputGroups As DevComponents.AdvTree.Node
    Friend WithEvents OutputGroupConfiguration1 As QuateTor.Print.OutputGroupConfiguration
    Private WithEvents UserConfiguration1 As QuateTor.Print.UserConfiguration
    Private WithEvents GroupConfiguration1 As QuateTor.Print.GroupConfiguration
    Private WithEvents InputFormatConfiguration1 As QuateTor.Print.InputFormatConfiguration
End Class
