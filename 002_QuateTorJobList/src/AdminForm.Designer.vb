<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdminForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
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
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.picSearch = New System.Windows.Forms.PictureBox()
        Me.atSources = New SolrotiaTree()
        Me.ContextMenuStripActions = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmContextNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmContextDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmContextCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.nodeJobs = New DevComponents.AdvTree.Node()
        Me.nodeConnecttypes = New DevComponents.AdvTree.Node()
        Me.nodeConnectors = New DevComponents.AdvTree.Node()
        Me.nodeConnectorPdm = New DevComponents.AdvTree.Node()
        Me.NodeConnector1 = New DevComponents.AdvTree.NodeConnector()
        Me.ElementStyle1 = New DevComponents.DotNetBar.ElementStyle()
        Me.cmdClear = New System.Windows.Forms.Button()
        Me.txtFilter = New System.Windows.Forms.TextBox()
        Me.txtDescription = New System.Windows.Forms.RichTextBox()
        Me.ConnectorPdmConfiguration = CreateConnectorPdmHost()
        Me.ConnectiontypeConfiguration1 = New ConnectiontypeConfiguration()
        Me.ColumnConfiguration1 = New ColumnConfiguration()
        Me.JobConfiguration1 = New JobConfiguration()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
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
        Me.MenuStripAdmin.BackColor = System.Drawing.SystemColors.Control
        Me.MenuStripAdmin.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmFile, Me.tsmTools, Me.tsmHelp})
        Me.MenuStripAdmin.Location = New System.Drawing.Point(0, 0)
        Me.MenuStripAdmin.Name = "MenuStripAdmin"
        Me.MenuStripAdmin.Size = New System.Drawing.Size(949, 24)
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
        Me.tsmSave.Image = Global.QuateTor.JobList.My.Resources.Resources.Save_16x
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
        Me.ToolStripAdmin.BackColor = System.Drawing.Color.White
        Me.ToolStripAdmin.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripAdmin.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbSave})
        Me.ToolStripAdmin.Location = New System.Drawing.Point(0, 24)
        Me.ToolStripAdmin.Name = "ToolStripAdmin"
        Me.ToolStripAdmin.Padding = New System.Windows.Forms.Padding(12, 0, 1, 0)
        Me.ToolStripAdmin.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStripAdmin.Size = New System.Drawing.Size(949, 25)
        Me.ToolStripAdmin.TabIndex = 19
        Me.ToolStripAdmin.Text = "ToolStrip1"
        '
        'tsbSave
        '
        Me.tsbSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSave.Enabled = False
        Me.tsbSave.Image = Global.QuateTor.JobList.My.Resources.Resources.Save_16x
        Me.tsbSave.Name = "tsbSave"
        Me.tsbSave.Size = New System.Drawing.Size(23, 22)
        Me.tsbSave.Text = "Speichern"
        '
        'SplitContainer1
        '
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
        Me.SplitContainer1.Panel2.Controls.Add(Me.ConnectorPdmConfiguration)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ConnectiontypeConfiguration1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ColumnConfiguration1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.JobConfiguration1)
        Me.SplitContainer1.Size = New System.Drawing.Size(949, 479)
        Me.SplitContainer1.SplitterDistance = 357
        Me.SplitContainer1.TabIndex = 20
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.BackColor = System.Drawing.SystemColors.Control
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
        Me.atSources.CheckBoxImageChecked = Global.QuateTor.JobList.My.Resources.Resources.Checkbox_checked
        Me.atSources.CheckBoxImageUnChecked = Global.QuateTor.JobList.My.Resources.Resources.Checkbox_Unchecked
        Me.atSources.ContextMenuStrip = Me.ContextMenuStripActions
        Me.atSources.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.atSources.Location = New System.Drawing.Point(0, 25)
        Me.atSources.Name = "atSources"
        Me.atSources.Nodes.AddRange(New DevComponents.AdvTree.Node() {Me.nodeJobs, Me.nodeConnecttypes, Me.nodeConnectors})
        Me.atSources.NodesConnector = Me.NodeConnector1
        Me.atSources.NodeStyle = Me.ElementStyle1
        Me.atSources.PaintDragDropInsertMarker = False
        Me.atSources.PathSeparator = ";"
        Me.atSources.Size = New System.Drawing.Size(359, 389)
        Me.atSources.Styles.Add(Me.ElementStyle1)
        Me.atSources.TabIndex = 0
        Me.atSources.Text = "AdvTree1"
        '
        'ContextMenuStripActions
        '
        Me.ContextMenuStripActions.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmContextNew, Me.tsmContextDelete, Me.tsmContextCopy})
        Me.ContextMenuStripActions.Name = "ContextMenuStripActions"
        Me.ContextMenuStripActions.Size = New System.Drawing.Size(152, 70)
        '
        'tsmContextNew
        '
        Me.tsmContextNew.Image = Global.QuateTor.JobList.My.Resources.Resources.New_16x
        Me.tsmContextNew.Name = "tsmContextNew"
        Me.tsmContextNew.Size = New System.Drawing.Size(151, 22)
        Me.tsmContextNew.Text = "Neu"
        Me.tsmContextNew.Visible = False
        '
        'tsmContextDelete
        '
        Me.tsmContextDelete.Image = Global.QuateTor.JobList.My.Resources.Resources.Delete_16x
        Me.tsmContextDelete.Name = "tsmContextDelete"
        Me.tsmContextDelete.Size = New System.Drawing.Size(151, 22)
        Me.tsmContextDelete.Text = "Löschen"
        Me.tsmContextDelete.Visible = False
        '
        'tsmContextCopy
        '
        Me.tsmContextCopy.Image = Global.QuateTor.JobList.My.Resources.Resources.Copy_16x
        Me.tsmContextCopy.Name = "tsmContextCopy"
        Me.tsmContextCopy.Size = New System.Drawing.Size(151, 22)
        Me.tsmContextCopy.Text = "Kopie erstellen"
        '
        'nodeJobs
        '
        Me.nodeJobs.Expanded = True
        Me.nodeJobs.Image = Global.QuateTor.JobList.My.Resources.Resources.Jobs_16x
        Me.nodeJobs.Name = "nodeJobs"
        Me.nodeJobs.Text = "Jobs"
        '
        'nodeConnecttypes
        '
        Me.nodeConnecttypes.Expanded = True
        Me.nodeConnecttypes.Image = Global.QuateTor.JobList.My.Resources.Resources.Extensions_16x
        Me.nodeConnecttypes.Name = "nodeConnecttypes"
        Me.nodeConnecttypes.Text = "Verbindungstypen"
        '
        'nodeConnectors
        '
        Me.nodeConnectors.Expanded = True
        Me.nodeConnectors.Image = Global.QuateTor.JobList.My.Resources.Resources.Connectors_16x
        Me.nodeConnectors.Name = "nodeConnectors"
        Me.nodeConnectors.Nodes.AddRange(New DevComponents.AdvTree.Node() {Me.nodeConnectorPdm})
        Me.nodeConnectors.Text = "Konnektoren"
        '
        'nodeConnectorPdm
        '
        Me.nodeConnectorPdm.Expanded = True
        Me.nodeConnectorPdm.Image = Global.QuateTor.JobList.My.Resources.Resources.EPDM_16x
        Me.nodeConnectorPdm.Name = "nodeConnectorPdm"
        Me.nodeConnectorPdm.Text = "PDM"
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
        Me.cmdClear.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdClear.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClear.Location = New System.Drawing.Point(335, 3)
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
        Me.txtFilter.Margin = New System.Windows.Forms.Padding(3, 10, 3, 3)
        Me.txtFilter.Name = "txtFilter"
        Me.txtFilter.Size = New System.Drawing.Size(309, 20)
        Me.txtFilter.TabIndex = 6
        Me.txtFilter.Text = Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'txtDescription
        '
        Me.txtDescription.BackColor = System.Drawing.SystemColors.Control
        Me.txtDescription.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtDescription.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtDescription.Location = New System.Drawing.Point(0, 0)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.ReadOnly = True
        Me.txtDescription.Size = New System.Drawing.Size(357, 63)
        Me.txtDescription.TabIndex = 0
        Me.txtDescription.Text = ""
        '
        'ConnectorPdmConfiguration
        '
        Me.ConnectorPdmConfiguration.Location = New System.Drawing.Point(4, 234)
        Me.ConnectorPdmConfiguration.Name = "ConnectorPdmConfiguration"
        Me.ConnectorPdmConfiguration.Size = New System.Drawing.Size(161, 180)
        Me.ConnectorPdmConfiguration.TabIndex = 3
        Me.ConnectorPdmConfiguration.Text = "ElementHost1"
        Me.ConnectorPdmConfiguration.Visible = False
        '
        'ConnectiontypeConfiguration1
        '
        Me.ConnectiontypeConfiguration1.Location = New System.Drawing.Point(373, 5)
        Me.ConnectiontypeConfiguration1.Name = "ConnectiontypeConfiguration1"
        Me.ConnectiontypeConfiguration1.SelectedObject = Nothing
        Me.ConnectiontypeConfiguration1.Size = New System.Drawing.Size(134, 205)
        Me.ConnectiontypeConfiguration1.TabIndex = 2
        Me.ConnectiontypeConfiguration1.Visible = False
        '
        'ColumnConfiguration1
        '
        Me.ColumnConfiguration1.Location = New System.Drawing.Point(202, 5)
        Me.ColumnConfiguration1.Name = "ColumnConfiguration1"
        Me.ColumnConfiguration1.SelectedObject = Nothing
        Me.ColumnConfiguration1.Size = New System.Drawing.Size(140, 207)
        Me.ColumnConfiguration1.TabIndex = 1
        Me.ColumnConfiguration1.Visible = False
        '
        'JobConfiguration1
        '
        Me.JobConfiguration1.Location = New System.Drawing.Point(3, 5)
        Me.JobConfiguration1.Name = "JobConfiguration1"
        Me.JobConfiguration1.SelectedObject = Nothing
        Me.JobConfiguration1.Size = New System.Drawing.Size(162, 208)
        Me.JobConfiguration1.TabIndex = 0
        Me.JobConfiguration1.Visible = False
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
        Me.Text = "JobList Admin"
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

    Friend WithEvents MenuStripAdmin As MenuStrip
    Friend WithEvents tsmRegister As ToolStripMenuItem
    Friend WithEvents SplitContainer1 As SplitContainer
    Private WithEvents atSources As SolrotiaTree
    Friend WithEvents ElementStyle1 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents ContextMenuStripActions As ContextMenuStrip
    Private WithEvents tsmContextNew As ToolStripMenuItem
    Friend WithEvents SplitContainer3 As SplitContainer
    Friend WithEvents picSearch As PictureBox
    Friend WithEvents txtDescription As RichTextBox
    Friend WithEvents NodeConnector1 As DevComponents.AdvTree.NodeConnector
    Private WithEvents txtFilter As TextBox
    Private WithEvents tsmFile As ToolStripMenuItem
    Private WithEvents tsmSave As ToolStripMenuItem
    Private WithEvents ToolStripSeparator1 As ToolStripSeparator
    Private WithEvents tsmExit As ToolStripMenuItem
    Private WithEvents tsbSave As ToolStripButton
    Private WithEvents tsmTools As ToolStripMenuItem
    Private WithEvents tsmHelp As ToolStripMenuItem
    Private WithEvents tsmShowHelp As ToolStripMenuItem
    Private WithEvents tsmInfo As ToolStripMenuItem
    Private WithEvents nodeJobs As DevComponents.AdvTree.Node
    Private WithEvents JobConfiguration1 As JobConfiguration
    Private WithEvents nodeConnecttypes As DevComponents.AdvTree.Node
    Friend WithEvents ToolTip1 As ToolTip
    Private WithEvents ColumnConfiguration1 As ColumnConfiguration
    Private WithEvents ConnectiontypeConfiguration1 As ConnectiontypeConfiguration
    Private WithEvents tsmContextCopy As ToolStripMenuItem
    Private WithEvents tsmContextDelete As ToolStripMenuItem
    Private WithEvents tsmOptions As ToolStripMenuItem
    Private WithEvents cmdClear As Button
    Private WithEvents ToolStripAdmin As ToolStrip
    Private WithEvents nodeConnectors As DevComponents.AdvTree.Node
    Private WithEvents nodeConnectorPdm As DevComponents.AdvTree.Node
    Private WithEvents ConnectorPdmConfiguration As System.Windows.Forms.Control
    Private ConnectorPdm1 As Object
End Class
