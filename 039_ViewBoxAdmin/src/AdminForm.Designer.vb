Imports ViewBox.BaseFormTypes
Imports ViewBox.Types

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AdminForm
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

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AdminForm))
        Me.MenuStripAdmin = New System.Windows.Forms.MenuStrip()
        Me.tsmFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmTools = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmRegister = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmRegisterTest = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmRegisterFull = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmShowHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripAdmin = New System.Windows.Forms.ToolStrip()
        Me.tsbSave = New System.Windows.Forms.ToolStripButton()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.picSearch = New System.Windows.Forms.PictureBox()
        Me.atSources = New SolrotiaTree()
        Me.ContextMenuStripActions = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmsNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmContextDividerShowInViewBox = New System.Windows.Forms.ToolStripSeparator()
        Me.cmsShowInViewBox = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmContextDivider1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmsFolderNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.nodeClasses = New DevComponents.AdvTree.Node()
        Me.nodeDatasources = New DevComponents.AdvTree.Node()
        Me.nodeActions = New DevComponents.AdvTree.Node()
        Me.nodeIcons = New DevComponents.AdvTree.Node()
        Me.nodeUsersGroups = New DevComponents.AdvTree.Node()
        Me.nodeUsers = New DevComponents.AdvTree.Node()
        Me.nodeGroups = New DevComponents.AdvTree.Node()
        Me.NodeConnector1 = New DevComponents.AdvTree.NodeConnector()
        Me.ElementStyle1 = New DevComponents.DotNetBar.ElementStyle()
        Me.cmdClear = New System.Windows.Forms.Button()
        Me.txtFilter = New System.Windows.Forms.TextBox()
        Me.txtDescription = New System.Windows.Forms.RichTextBox()
        Me.StructuredConfiguration1 = New StructuredConfiguration()
        Me.ActionsSettingsConfiguration1 = New ActionsSettingsConfiguration()
        Me.MembersConfiguration1 = New MembersConfiguration()
        Me.ActionsConfiguration1 = New ActionsConfiguration()
        Me.ColumnsConfiguration1 = New ColumnConfiguration()
        Me.PropertyGrid1 = New SolrotiaPropertyGridTab()
        Me.ToolTipText = New System.Windows.Forms.ToolTip(Me.components)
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
        Me.tsmFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmSave, Me.ToolStripMenuItem1, Me.tsmExit})
        Me.tsmFile.Name = "tsmFile"
        Me.tsmFile.Size = New System.Drawing.Size(46, 20)
        Me.tsmFile.Text = "&Datei"
        '
        'tsmSave
        '
        Me.tsmSave.Enabled = False
        Me.tsmSave.Image = My.Resources.Resources.Save_16x
        Me.tsmSave.Name = "tsmSave"
        Me.tsmSave.Size = New System.Drawing.Size(162, 22)
        Me.tsmSave.Text = "&Speichern"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(159, 6)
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
        Me.tsmOptions.Size = New System.Drawing.Size(136, 22)
        Me.tsmOptions.Text = "Optionen..."
        '
        'tsmRegister
        '
        Me.tsmRegister.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmRegisterTest, Me.tsmRegisterFull})
        Me.tsmRegister.Name = "tsmRegister"
        Me.tsmRegister.Size = New System.Drawing.Size(136, 22)
        Me.tsmRegister.Text = "Registrieren"
        '
        'tsmRegisterTest
        '
        Me.tsmRegisterTest.Name = "tsmRegisterTest"
        Me.tsmRegisterTest.Size = New System.Drawing.Size(221, 22)
        Me.tsmRegisterTest.Text = "Testlizenz online registrieren"
        '
        'tsmRegisterFull
        '
        Me.tsmRegisterFull.Name = "tsmRegisterFull"
        Me.tsmRegisterFull.Size = New System.Drawing.Size(221, 22)
        Me.tsmRegisterFull.Text = "Registriere Volllizenz"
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
        Me.ToolStripAdmin.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbSave})
        Me.ToolStripAdmin.Location = New System.Drawing.Point(0, 24)
        Me.ToolStripAdmin.Name = "ToolStripAdmin"
        Me.ToolStripAdmin.Size = New System.Drawing.Size(949, 25)
        Me.ToolStripAdmin.TabIndex = 19
        Me.ToolStripAdmin.Text = "ToolStrip1"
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
        Me.SplitContainer1.Panel2.Controls.Add(Me.StructuredConfiguration1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ActionsSettingsConfiguration1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.MembersConfiguration1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ActionsConfiguration1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ColumnsConfiguration1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.PropertyGrid1)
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
        Me.atSources.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.atSources.BackColor = System.Drawing.SystemColors.Window
        '
        '
        '
        Me.atSources.BackgroundStyle.Class = "TreeBorderKey"
        Me.atSources.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.atSources.CheckBoxImageChecked = My.Resources.Resources.Checkbox_checked
        Me.atSources.CheckBoxImageUnChecked = My.Resources.Resources.Checkbox_Unchecked
        Me.atSources.ContextMenuStrip = Me.ContextMenuStripActions
        Me.atSources.LicenseKey = "YOUR-DOTNETBAR-LICENSE-KEY"
        Me.atSources.Location = New System.Drawing.Point(0, 25)
        Me.atSources.Name = "atSources"
        Me.atSources.Nodes.AddRange(New DevComponents.AdvTree.Node() {Me.nodeClasses, Me.nodeDatasources, Me.nodeActions, Me.nodeIcons, Me.nodeUsersGroups})
        Me.atSources.NodesConnector = Me.NodeConnector1
        Me.atSources.NodeStyle = Me.ElementStyle1
        Me.atSources.PaintDragDropInsertMarker = False
        Me.atSources.PathSeparator = ";"
        Me.atSources.Size = New System.Drawing.Size(355, 385)
        Me.atSources.Styles.Add(Me.ElementStyle1)
        Me.atSources.TabIndex = 5
        Me.atSources.Text = "AdvTree1"
        '
        'ContextMenuStripActions
        '
        Me.ContextMenuStripActions.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmsNew, Me.cmsEdit, Me.cmsDelete, Me.cmsAdd, Me.cmsCopy, Me.tsmContextDividerShowInViewBox, Me.cmsShowInViewBox, Me.tsmContextDivider1, Me.cmsFolderNew})
        Me.ContextMenuStripActions.Name = "ContextMenuStripActions"
        Me.ContextMenuStripActions.Size = New System.Drawing.Size(183, 170)
        '
        'cmsNew
        '
        Me.cmsNew.Image = My.Resources.Resources.New_16x
        Me.cmsNew.Name = "cmsNew"
        Me.cmsNew.Size = New System.Drawing.Size(182, 22)
        Me.cmsNew.Text = "Neu"
        '
        'cmsEdit
        '
        Me.cmsEdit.Image = My.Resources.Resources.Edit_16x
        Me.cmsEdit.Name = "cmsEdit"
        Me.cmsEdit.Size = New System.Drawing.Size(182, 22)
        Me.cmsEdit.Text = "Bearbeiten"
        Me.cmsEdit.Visible = False
        '
        'cmsDelete
        '
        Me.cmsDelete.Image = My.Resources.Resources.Delete_16x
        Me.cmsDelete.Name = "cmsDelete"
        Me.cmsDelete.Size = New System.Drawing.Size(182, 22)
        Me.cmsDelete.Text = "Löschen"
        '
        'cmsAdd
        '
        Me.cmsAdd.Image = My.Resources.Resources.add_16x
        Me.cmsAdd.Name = "cmsAdd"
        Me.cmsAdd.Size = New System.Drawing.Size(182, 22)
        Me.cmsAdd.Text = "Hinzufügen"
        Me.cmsAdd.Visible = False
        '
        'cmsCopy
        '
        Me.cmsCopy.Image = My.Resources.Resources.Copy_16x
        Me.cmsCopy.Name = "cmsCopy"
        Me.cmsCopy.Size = New System.Drawing.Size(182, 22)
        Me.cmsCopy.Text = "Kopie erstellen"
        Me.cmsCopy.Visible = False
        '
        'tsmContextDividerShowInViewBox
        '
        Me.tsmContextDividerShowInViewBox.Name = "tsmContextDividerShowInViewBox"
        Me.tsmContextDividerShowInViewBox.Size = New System.Drawing.Size(179, 6)
        '
        'cmsShowInViewBox
        '
        Me.cmsShowInViewBox.Image = My.Resources.Resources.NewWindow_16x
        Me.cmsShowInViewBox.Name = "cmsShowInViewBox"
        Me.cmsShowInViewBox.Size = New System.Drawing.Size(182, 22)
        Me.cmsShowInViewBox.Text = "in ViewBox anzeigen"
        '
        'tsmContextDivider1
        '
        Me.tsmContextDivider1.Name = "tsmContextDivider1"
        Me.tsmContextDivider1.Size = New System.Drawing.Size(179, 6)
        '
        'cmsFolderNew
        '
        Me.cmsFolderNew.Image = My.Resources.Resources.FolderOpen_16x
        Me.cmsFolderNew.Name = "cmsFolderNew"
        Me.cmsFolderNew.Size = New System.Drawing.Size(182, 22)
        Me.cmsFolderNew.Text = "neuer Ordner"
        '
        'nodeClasses
        '
        Me.nodeClasses.ContextMenu = Me.ContextMenuStripActions
        Me.nodeClasses.DragDropEnabled = False
        Me.nodeClasses.Expanded = True
        Me.nodeClasses.Image = My.Resources.Resources.Classes_16x
        Me.nodeClasses.Name = "nodeClasses"
        Me.nodeClasses.Text = "Klassen"
        '
        'nodeDatasources
        '
        Me.nodeDatasources.ContextMenu = Me.ContextMenuStripActions
        Me.nodeDatasources.DragDropEnabled = False
        Me.nodeDatasources.Image = CType(resources.GetObject("nodeDatasources.Image"), System.Drawing.Image)
        Me.nodeDatasources.Name = "nodeDatasources"
        Me.nodeDatasources.Text = "Datenquelle"
        '
        'nodeActions
        '
        Me.nodeActions.ContextMenu = Me.ContextMenuStripActions
        Me.nodeActions.DragDropEnabled = False
        Me.nodeActions.Image = My.Resources.Resources.Buttons_16x
        Me.nodeActions.Name = "nodeActions"
        Me.nodeActions.Text = "Funktionen"
        '
        'nodeIcons
        '
        Me.nodeIcons.ContextMenu = Me.ContextMenuStripActions
        Me.nodeIcons.DragDropEnabled = False
        Me.nodeIcons.Image = My.Resources.Resources.Icons_16x
        Me.nodeIcons.Name = "nodeIcons"
        Me.nodeIcons.Text = "Symbole"
        '
        'nodeUsersGroups
        '
        Me.nodeUsersGroups.DragDropEnabled = False
        Me.nodeUsersGroups.Image = My.Resources.Resources.UsersGroups_16x
        Me.nodeUsersGroups.Name = "nodeUsersGroups"
        Me.nodeUsersGroups.Nodes.AddRange(New DevComponents.AdvTree.Node() {Me.nodeUsers, Me.nodeGroups})
        Me.nodeUsersGroups.Text = "Anwender und Gruppen"
        '
        'nodeUsers
        '
        Me.nodeUsers.ContextMenu = Me.ContextMenuStripActions
        Me.nodeUsers.DragDropEnabled = False
        Me.nodeUsers.Image = My.Resources.Resources.Users_16x
        Me.nodeUsers.Name = "nodeUsers"
        Me.nodeUsers.Text = "Anwender"
        '
        'nodeGroups
        '
        Me.nodeGroups.ContextMenu = Me.ContextMenuStripActions
        Me.nodeGroups.DragDropEnabled = False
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
        'StructuredConfiguration1
        '
        Me.StructuredConfiguration1.Location = New System.Drawing.Point(490, 218)
        Me.StructuredConfiguration1.Name = "StructuredConfiguration1"
        Me.StructuredConfiguration1.SelectedObject = Nothing
        Me.StructuredConfiguration1.Size = New System.Drawing.Size(91, 186)
        Me.StructuredConfiguration1.TabIndex = 14
        Me.StructuredConfiguration1.Visible = False
        '
        'ActionsSettingsConfiguration1
        '
        Me.ActionsSettingsConfiguration1.Location = New System.Drawing.Point(479, 40)
        Me.ActionsSettingsConfiguration1.Name = "ActionsSettingsConfiguration1"
        Me.ActionsSettingsConfiguration1.Size = New System.Drawing.Size(160, 160)
        Me.ActionsSettingsConfiguration1.TabIndex = 13
        Me.ActionsSettingsConfiguration1.Visible = False
        '
        'MembersConfiguration1
        '
        Me.MembersConfiguration1.AllItems = Nothing
        Me.MembersConfiguration1.AllListName = "Zugehörig"
        Me.MembersConfiguration1.Location = New System.Drawing.Point(15, 227)
        Me.MembersConfiguration1.Name = "MembersConfiguration1"
        Me.MembersConfiguration1.SelectedItems = Nothing
        Me.MembersConfiguration1.SelectedListName = "Zugehörig"
        Me.MembersConfiguration1.SelectedObject = Nothing
        Me.MembersConfiguration1.Size = New System.Drawing.Size(215, 204)
        Me.MembersConfiguration1.TabIndex = 12
        Me.MembersConfiguration1.Visible = False
        '
        'ActionsConfiguration1
        '
        Me.ActionsConfiguration1.Location = New System.Drawing.Point(245, 227)
        Me.ActionsConfiguration1.Name = "ActionsConfiguration1"
        Me.ActionsConfiguration1.Size = New System.Drawing.Size(215, 177)
        Me.ActionsConfiguration1.TabIndex = 11
        Me.ActionsConfiguration1.Visible = False
        '
        'ColumnsConfiguration1
        '
        Me.ColumnsConfiguration1.Location = New System.Drawing.Point(245, 40)
        Me.ColumnsConfiguration1.Name = "ColumnsConfiguration1"
        Me.ColumnsConfiguration1.Size = New System.Drawing.Size(215, 170)
        Me.ColumnsConfiguration1.TabIndex = 10
        Me.ColumnsConfiguration1.Visible = False
        '
        'PropertyGrid1
        '
        Me.PropertyGrid1.CategoryForeColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.PropertyGrid1.LineColor = System.Drawing.Color.FromArgb(CType(CType(243, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.PropertyGrid1.Location = New System.Drawing.Point(15, 16)
        Me.PropertyGrid1.Name = "PropertyGrid1"
        Me.PropertyGrid1.Size = New System.Drawing.Size(215, 194)
        Me.PropertyGrid1.TabIndex = 8
        Me.PropertyGrid1.Visible = False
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
        Me.MinimumSize = New System.Drawing.Size(700, 450)
        Me.Name = "AdminForm"
        Me.Text = "ViewBox Administration"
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

    Friend WithEvents tsmFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmTools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmShowHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripAdmin As System.Windows.Forms.ToolStrip
    Private WithEvents atSources As SolrotiaTree
    Friend WithEvents ElementStyle1 As DevComponents.DotNetBar.ElementStyle
    Private WithEvents nodeClasses As DevComponents.AdvTree.Node
    Friend WithEvents ContextMenuStripActions As System.Windows.Forms.ContextMenuStrip
    Private WithEvents cmsNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents picSearch As System.Windows.Forms.PictureBox
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents txtDescription As System.Windows.Forms.RichTextBox
    Friend WithEvents tsmContextDivider1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents cmsFolderNew As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents PropertyGrid1 As SolrotiaPropertyGridTab
    Private WithEvents cmsAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmSave As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents cmsShowInViewBox As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NodeConnector1 As DevComponents.AdvTree.NodeConnector
    Private WithEvents nodeIcons As DevComponents.AdvTree.Node
    Private WithEvents cmsCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmContextDividerShowInViewBox As System.Windows.Forms.ToolStripSeparator
    Private WithEvents txtFilter As System.Windows.Forms.TextBox
    Private WithEvents cmsEdit As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents cmsDelete As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ToolTipText As System.Windows.Forms.ToolTip
    Private WithEvents MenuStripAdmin As System.Windows.Forms.MenuStrip
    Private WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Private WithEvents nodeUsersGroups As DevComponents.AdvTree.Node
    Private WithEvents nodeDatasources As DevComponents.AdvTree.Node
    Private WithEvents nodeActions As DevComponents.AdvTree.Node
    Private WithEvents nodeUsers As DevComponents.AdvTree.Node
    Private WithEvents nodeGroups As DevComponents.AdvTree.Node
    Private WithEvents tsmRegister As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tsmRegisterTest As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tsmRegisterFull As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ActionsSettingsConfiguration1 As ActionsSettingsConfiguration
    Private WithEvents ColumnsConfiguration1 As ColumnConfiguration
    Private WithEvents ActionsConfiguration1 As ActionsConfiguration
    Private WithEvents MembersConfiguration1 As MembersConfiguration
    Friend WithEvents StructuredConfiguration1 As StructuredConfiguration
End Class
