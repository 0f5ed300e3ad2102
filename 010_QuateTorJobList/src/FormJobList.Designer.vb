<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormJobList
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
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormJobList))
    Me.MenuStripAdmin = New System.Windows.Forms.MenuStrip()
    Me.tsmFile = New System.Windows.Forms.ToolStripMenuItem()
    Me.tsmExit = New System.Windows.Forms.ToolStripMenuItem()
    Me.tsmTools = New System.Windows.Forms.ToolStripMenuItem()
    Me.tsmOptions = New System.Windows.Forms.ToolStripMenuItem()
    Me.tsmRegister = New System.Windows.Forms.ToolStripMenuItem()
    Me.tsmHelp = New System.Windows.Forms.ToolStripMenuItem()
    Me.tsmShowHelp = New System.Windows.Forms.ToolStripMenuItem()
    Me.tsmInfo = New System.Windows.Forms.ToolStripMenuItem()
    Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
    Me.TableLayoutPanelList = New System.Windows.Forms.TableLayoutPanel()
    Me.dgvJobs = New QuateTor.JobList.FilterGrid()
    Me.ContextMenuStripActions = New System.Windows.Forms.ContextMenuStrip(Me.components)
    Me.cmsTransferToQuateTor = New System.Windows.Forms.ToolStripMenuItem()
    Me.cmsTransferToQuateTorWithoutDelete = New System.Windows.Forms.ToolStripMenuItem()
    Me.cmsDelete = New System.Windows.Forms.ToolStripMenuItem()
    Me.cmsDuplicate = New System.Windows.Forms.ToolStripMenuItem()
    Me.ParameterGrid1 = New QuateTor.JobList.ParameterGrid()
    Me.ToolStripAdmin = New System.Windows.Forms.ToolStrip()
    Me.tsbTransferToQuateTor = New System.Windows.Forms.ToolStripButton()
    Me.tsbUpdate = New System.Windows.Forms.ToolStripButton()
    Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
    Me.tsbUndo = New System.Windows.Forms.ToolStripButton()
    Me.TabControl1 = New System.Windows.Forms.TabControl()
    Me.tpJobs = New System.Windows.Forms.TabPage()
    Me.tpQuateTorServer = New System.Windows.Forms.TabPage()
    Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
    Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
    Me.dgvOutstandingJobs = New QuateTor.JobList.FilterGrid()
    Me.dgvCompletedJobs = New QuateTor.JobList.FilterGrid()
    Me.ContextMenuStripCompletedJobs = New System.Windows.Forms.ContextMenuStrip(Me.components)
    Me.cmsDeleteCompleted = New System.Windows.Forms.ToolStripMenuItem()
    Me.MenuStripAdmin.SuspendLayout()
    CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SplitContainer1.Panel1.SuspendLayout()
    Me.SplitContainer1.Panel2.SuspendLayout()
    Me.SplitContainer1.SuspendLayout()
    Me.TableLayoutPanelList.SuspendLayout()
    Me.ContextMenuStripActions.SuspendLayout()
    Me.ToolStripAdmin.SuspendLayout()
    Me.TabControl1.SuspendLayout()
    Me.tpJobs.SuspendLayout()
    Me.tpQuateTorServer.SuspendLayout()
    CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SplitContainer2.Panel1.SuspendLayout()
    Me.SplitContainer2.Panel2.SuspendLayout()
    Me.SplitContainer2.SuspendLayout()
    Me.TableLayoutPanel1.SuspendLayout()
    Me.ContextMenuStripCompletedJobs.SuspendLayout()
    Me.SuspendLayout()
    '
    'MenuStripAdmin
    '
    Me.MenuStripAdmin.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmFile, Me.tsmTools, Me.tsmHelp})
    Me.MenuStripAdmin.Location = New System.Drawing.Point(0, 0)
    Me.MenuStripAdmin.Name = "MenuStripAdmin"
    Me.MenuStripAdmin.Size = New System.Drawing.Size(710, 24)
    Me.MenuStripAdmin.TabIndex = 21
    Me.MenuStripAdmin.Text = "MenuStrip1"
    '
    'tsmFile
    '
    Me.tsmFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmExit})
    Me.tsmFile.Name = "tsmFile"
    Me.tsmFile.Size = New System.Drawing.Size(46, 20)
    Me.tsmFile.Text = "&Datei"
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
    Me.tsmRegister.Name = "tsmRegister"
    Me.tsmRegister.Size = New System.Drawing.Size(136, 22)
    Me.tsmRegister.Text = "Registrieren"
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
    'SplitContainer1
    '
    Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.SplitContainer1.Location = New System.Drawing.Point(3, 3)
    Me.SplitContainer1.Name = "SplitContainer1"
    Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
    '
    'SplitContainer1.Panel1
    '
    Me.SplitContainer1.Panel1.AccessibleName = "List"
    Me.SplitContainer1.Panel1.Controls.Add(Me.TableLayoutPanelList)
    '
    'SplitContainer1.Panel2
    '
    Me.SplitContainer1.Panel2.Controls.Add(Me.ParameterGrid1)
    Me.SplitContainer1.Size = New System.Drawing.Size(696, 391)
    Me.SplitContainer1.SplitterDistance = 205
    Me.SplitContainer1.TabIndex = 20
    '
    'TableLayoutPanelList
    '
    Me.TableLayoutPanelList.ColumnCount = 2
    Me.TableLayoutPanelList.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanelList.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanelList.Controls.Add(Me.dgvJobs, 0, 0)
    Me.TableLayoutPanelList.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TableLayoutPanelList.Location = New System.Drawing.Point(0, 0)
    Me.TableLayoutPanelList.Name = "TableLayoutPanelList"
    Me.TableLayoutPanelList.RowCount = 1
    Me.TableLayoutPanelList.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanelList.Size = New System.Drawing.Size(692, 201)
    Me.TableLayoutPanelList.TabIndex = 19
    '
    'dgvJobs
    '
    Me.dgvJobs.ContextMenuStrip = Me.ContextMenuStripActions
    Me.dgvJobs.Dock = System.Windows.Forms.DockStyle.Fill
    Me.dgvJobs.Location = New System.Drawing.Point(3, 3)
    Me.dgvJobs.Name = "dgvJobs"
    Me.dgvJobs.Size = New System.Drawing.Size(686, 195)
    Me.dgvJobs.TabIndex = 0
    '
    'ContextMenuStripActions
    '
    Me.ContextMenuStripActions.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmsTransferToQuateTor, Me.cmsTransferToQuateTorWithoutDelete, Me.cmsDelete, Me.cmsDuplicate})
    Me.ContextMenuStripActions.Name = "ContextMenuStripActions"
    Me.ContextMenuStripActions.Size = New System.Drawing.Size(295, 92)
    '
    'cmsTransferToQuateTor
    '
    Me.cmsTransferToQuateTor.Enabled = False
    Me.cmsTransferToQuateTor.Image = My.Resources.Resources.export_16x
    Me.cmsTransferToQuateTor.Name = "cmsTransferToQuateTor"
    Me.cmsTransferToQuateTor.Size = New System.Drawing.Size(294, 22)
    Me.cmsTransferToQuateTor.Text = "Übergabe an QuateTor Server"
    '
    'cmsTransferToQuateTorWithoutDelete
    '
    Me.cmsTransferToQuateTorWithoutDelete.Enabled = False
    Me.cmsTransferToQuateTorWithoutDelete.Image = My.Resources.Resources.export_16x
    Me.cmsTransferToQuateTorWithoutDelete.Name = "cmsTransferToQuateTorWithoutDelete"
    Me.cmsTransferToQuateTorWithoutDelete.Size = New System.Drawing.Size(294, 22)
    Me.cmsTransferToQuateTorWithoutDelete.Text = "Übergabe an QuateTor Server ohne Löschen"
    '
    'cmsDelete
    '
    Me.cmsDelete.Enabled = False
    Me.cmsDelete.Image = My.Resources.Resources.delete_16x
    Me.cmsDelete.Name = "cmsDelete"
    Me.cmsDelete.Size = New System.Drawing.Size(294, 22)
    Me.cmsDelete.Text = "Löschen"
    '
    'cmsDuplicate
    '
    Me.cmsDuplicate.Image = My.Resources.Resources.duplicate_16x
    Me.cmsDuplicate.Name = "cmsDuplicate"
    Me.cmsDuplicate.Size = New System.Drawing.Size(294, 22)
    Me.cmsDuplicate.Text = "Duplizieren"
    '
    'ParameterGrid1
    '
    Me.ParameterGrid1.Changed = False
    Me.ParameterGrid1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ParameterGrid1.Location = New System.Drawing.Point(0, 0)
    Me.ParameterGrid1.Name = "ParameterGrid1"
    Me.ParameterGrid1.SelectedObjects = Nothing
    Me.ParameterGrid1.Size = New System.Drawing.Size(692, 178)
    Me.ParameterGrid1.TabIndex = 0
    '
    'ToolStripAdmin
    '
    Me.ToolStripAdmin.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbTransferToQuateTor, Me.tsbUpdate, Me.ToolStripSeparator1, Me.tsbUndo})
    Me.ToolStripAdmin.Location = New System.Drawing.Point(0, 24)
    Me.ToolStripAdmin.Name = "ToolStripAdmin"
    Me.ToolStripAdmin.Size = New System.Drawing.Size(710, 25)
    Me.ToolStripAdmin.TabIndex = 22
    Me.ToolStripAdmin.Text = "ToolStrip1"
    '
    'tsbTransferToQuateTor
    '
    Me.tsbTransferToQuateTor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.tsbTransferToQuateTor.Enabled = False
    Me.tsbTransferToQuateTor.Image = My.Resources.Resources.export_16x
    Me.tsbTransferToQuateTor.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.tsbTransferToQuateTor.Name = "tsbTransferToQuateTor"
    Me.tsbTransferToQuateTor.Size = New System.Drawing.Size(23, 22)
    Me.tsbTransferToQuateTor.Text = "Übergabe an den QuateTor Server"
    '
    'tsbUpdate
    '
    Me.tsbUpdate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.tsbUpdate.Image = My.Resources.Resources.update_16x
    Me.tsbUpdate.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.tsbUpdate.Name = "tsbUpdate"
    Me.tsbUpdate.Size = New System.Drawing.Size(23, 22)
    Me.tsbUpdate.Text = "Aktualisieren"
    '
    'ToolStripSeparator1
    '
    Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
    Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
    '
    'tsbUndo
    '
    Me.tsbUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.tsbUndo.Enabled = False
    Me.tsbUndo.Image = My.Resources.Resources.undo_16x
    Me.tsbUndo.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.tsbUndo.Name = "tsbUndo"
    Me.tsbUndo.Size = New System.Drawing.Size(23, 22)
    Me.tsbUndo.Text = "Rückgängig"
    '
    'TabControl1
    '
    Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
    Me.TabControl1.Controls.Add(Me.tpJobs)
    Me.TabControl1.Controls.Add(Me.tpQuateTorServer)
    Me.TabControl1.Location = New System.Drawing.Point(0, 52)
    Me.TabControl1.Name = "TabControl1"
    Me.TabControl1.SelectedIndex = 0
    Me.TabControl1.Size = New System.Drawing.Size(710, 423)
    Me.TabControl1.TabIndex = 23
    '
    'tpJobs
    '
    Me.tpJobs.Controls.Add(Me.SplitContainer1)
    Me.tpJobs.Location = New System.Drawing.Point(4, 22)
    Me.tpJobs.Name = "tpJobs"
    Me.tpJobs.Padding = New System.Windows.Forms.Padding(3)
    Me.tpJobs.Size = New System.Drawing.Size(702, 397)
    Me.tpJobs.TabIndex = 0
    Me.tpJobs.Text = "Jobs"
    Me.tpJobs.UseVisualStyleBackColor = True
    '
    'tpQuateTorServer
    '
    Me.tpQuateTorServer.Controls.Add(Me.SplitContainer2)
    Me.tpQuateTorServer.Location = New System.Drawing.Point(4, 22)
    Me.tpQuateTorServer.Name = "tpQuateTorServer"
    Me.tpQuateTorServer.Padding = New System.Windows.Forms.Padding(3)
    Me.tpQuateTorServer.Size = New System.Drawing.Size(702, 397)
    Me.tpQuateTorServer.TabIndex = 1
    Me.tpQuateTorServer.Text = "QuateTor Server"
    Me.tpQuateTorServer.UseVisualStyleBackColor = True
    '
    'SplitContainer2
    '
    Me.SplitContainer2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
    Me.SplitContainer2.Location = New System.Drawing.Point(3, 3)
    Me.SplitContainer2.Name = "SplitContainer2"
    Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
    '
    'SplitContainer2.Panel1
    '
    Me.SplitContainer2.Panel1.AccessibleName = "List"
    Me.SplitContainer2.Panel1.Controls.Add(Me.TableLayoutPanel1)
    '
    'SplitContainer2.Panel2
    '
    Me.SplitContainer2.Panel2.Controls.Add(Me.dgvCompletedJobs)
    Me.SplitContainer2.Size = New System.Drawing.Size(696, 391)
    Me.SplitContainer2.SplitterDistance = 205
    Me.SplitContainer2.TabIndex = 21
    '
    'TableLayoutPanel1
    '
    Me.TableLayoutPanel1.ColumnCount = 2
    Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel1.Controls.Add(Me.dgvOutstandingJobs, 0, 0)
    Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
    Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
    Me.TableLayoutPanel1.RowCount = 1
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel1.Size = New System.Drawing.Size(692, 201)
    Me.TableLayoutPanel1.TabIndex = 19
    '
    'dgvOutstandingJobs
    '
    Me.dgvOutstandingJobs.Dock = System.Windows.Forms.DockStyle.Fill
    Me.dgvOutstandingJobs.Location = New System.Drawing.Point(3, 3)
    Me.dgvOutstandingJobs.Name = "dgvOutstandingJobs"
    Me.dgvOutstandingJobs.Size = New System.Drawing.Size(686, 195)
    Me.dgvOutstandingJobs.TabIndex = 0
    '
    'dgvCompletedJobs
    '
    Me.dgvCompletedJobs.ContextMenuStrip = Me.ContextMenuStripCompletedJobs
    Me.dgvCompletedJobs.Dock = System.Windows.Forms.DockStyle.Fill
    Me.dgvCompletedJobs.Location = New System.Drawing.Point(0, 0)
    Me.dgvCompletedJobs.Name = "dgvCompletedJobs"
    Me.dgvCompletedJobs.Size = New System.Drawing.Size(692, 178)
    Me.dgvCompletedJobs.TabIndex = 1
    '
    'ContextMenuStripCompletedJobs
    '
    Me.ContextMenuStripCompletedJobs.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmsDeleteCompleted})
    Me.ContextMenuStripCompletedJobs.Name = "ContextMenuStripActions"
    Me.ContextMenuStripCompletedJobs.Size = New System.Drawing.Size(119, 26)
    '
    'cmsDeleteCompleted
    '
    Me.cmsDeleteCompleted.Enabled = False
    Me.cmsDeleteCompleted.Image = My.Resources.Resources.delete_16x
    Me.cmsDeleteCompleted.Name = "cmsDeleteCompleted"
    Me.cmsDeleteCompleted.Size = New System.Drawing.Size(118, 22)
    Me.cmsDeleteCompleted.Text = "Löschen"
    '
    'FormJobList
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(710, 475)
    Me.Controls.Add(Me.TabControl1)
    Me.Controls.Add(Me.ToolStripAdmin)
    Me.Controls.Add(Me.MenuStripAdmin)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Name = "FormJobList"
    Me.Text = "JobList"
    Me.MenuStripAdmin.ResumeLayout(False)
    Me.MenuStripAdmin.PerformLayout()
    Me.SplitContainer1.Panel1.ResumeLayout(False)
    Me.SplitContainer1.Panel2.ResumeLayout(False)
    CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.SplitContainer1.ResumeLayout(False)
    Me.TableLayoutPanelList.ResumeLayout(False)
    Me.ContextMenuStripActions.ResumeLayout(False)
    Me.ToolStripAdmin.ResumeLayout(False)
    Me.ToolStripAdmin.PerformLayout()
    Me.TabControl1.ResumeLayout(False)
    Me.tpJobs.ResumeLayout(False)
    Me.tpQuateTorServer.ResumeLayout(False)
    Me.SplitContainer2.Panel1.ResumeLayout(False)
    Me.SplitContainer2.Panel2.ResumeLayout(False)
    CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
    Me.SplitContainer2.ResumeLayout(False)
    Me.TableLayoutPanel1.ResumeLayout(False)
    Me.ContextMenuStripCompletedJobs.ResumeLayout(False)
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Private WithEvents MenuStripAdmin As System.Windows.Forms.MenuStrip
  Friend WithEvents tsmFile As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents tsmExit As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents tsmTools As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents tsmOptions As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents tsmHelp As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents tsmShowHelp As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents tsmInfo As System.Windows.Forms.ToolStripMenuItem
  Private WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
  Private WithEvents TableLayoutPanelList As System.Windows.Forms.TableLayoutPanel
  Private WithEvents dgvJobs As QuateTor.JobList.FilterGrid
  Friend WithEvents ParameterGrid1 As QuateTor.JobList.ParameterGrid
  Friend WithEvents tsbTransferToQuateTor As System.Windows.Forms.ToolStripButton
  Private WithEvents cmsTransferToQuateTor As System.Windows.Forms.ToolStripMenuItem
  Private WithEvents cmsDelete As System.Windows.Forms.ToolStripMenuItem
  Private WithEvents tsbUpdate As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
  Private WithEvents tsbUndo As System.Windows.Forms.ToolStripButton
  Private WithEvents cmsDuplicate As System.Windows.Forms.ToolStripMenuItem
  Private WithEvents TabControl1 As System.Windows.Forms.TabControl
  Private WithEvents tpJobs As System.Windows.Forms.TabPage
  Private WithEvents tpQuateTorServer As System.Windows.Forms.TabPage
  Private WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
  Private WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
  Private WithEvents dgvOutstandingJobs As QuateTor.JobList.FilterGrid
  Private WithEvents dgvCompletedJobs As QuateTor.JobList.FilterGrid
  Private WithEvents ContextMenuStripCompletedJobs As System.Windows.Forms.ContextMenuStrip
  Private WithEvents cmsDeleteCompleted As System.Windows.Forms.ToolStripMenuItem
  Private WithEvents ToolStripAdmin As System.Windows.Forms.ToolStrip
  Private WithEvents ContextMenuStripActions As System.Windows.Forms.ContextMenuStrip
  Private WithEvents cmsTransferToQuateTorWithoutDelete As System.Windows.Forms.ToolStripMenuItem
  Private WithEvents tsmRegister As ToolStripMenuItem
End Class
