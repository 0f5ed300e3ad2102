<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSettings))
        Me.tvaSettings = New Aga.Controls.Tree.TreeViewAdv()
        Me.colJobname = New Aga.Controls.Tree.TreeColumn()
        Me.colFolder = New Aga.Controls.Tree.TreeColumn()
        Me.colSQLSetting = New Aga.Controls.Tree.TreeColumn()
        Me.nodImage = New Aga.Controls.Tree.NodeControls.NodeIcon()
        Me.nodTriggername = New Aga.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodJobname = New Aga.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodFolder = New Aga.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodExtensions = New Aga.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodSQLSetting = New Aga.Controls.Tree.NodeControls.NodeTextBox()
        Me.Server = New Aga.Controls.Tree.NodeControls.NodeTextBox()
        Me.Database = New Aga.Controls.Tree.NodeControls.NodeTextBox()
        Me.Loginname = New Aga.Controls.Tree.NodeControls.NodeTextBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdNew = New System.Windows.Forms.Button()
        Me.cmdEdit = New System.Windows.Forms.Button()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tabTrigger = New System.Windows.Forms.TabPage()
        Me.tabDatabases = New System.Windows.Forms.TabPage()
        Me.tgvDBServer = New Aga.Controls.Tree.TreeViewAdv()
        Me.colDBName = New Aga.Controls.Tree.TreeColumn()
        Me.colServername = New Aga.Controls.Tree.TreeColumn()
        Me.nodIcon = New Aga.Controls.Tree.NodeControls.NodeIcon()
        Me.nodDBSettingName = New Aga.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodServer = New Aga.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodDatabase = New Aga.Controls.Tree.NodeControls.NodeTextBox()
        Me.cmdDeleteDatabase = New System.Windows.Forms.Button()
        Me.cmdNewDatabase = New System.Windows.Forms.Button()
        Me.cmdEditDatabase = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.tabTrigger.SuspendLayout()
        Me.tabDatabases.SuspendLayout()
        Me.SuspendLayout()
        '
        'tvaSettings
        '
        Me.tvaSettings.BackColor = System.Drawing.SystemColors.Window
        Me.tvaSettings.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tvaSettings.Columns.Add(Me.colJobname)
        Me.tvaSettings.Columns.Add(Me.colFolder)
        Me.tvaSettings.Columns.Add(Me.colSQLSetting)
        Me.tvaSettings.DefaultToolTipProvider = Nothing
        Me.tvaSettings.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvaSettings.FullRowSelect = True
        Me.tvaSettings.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvaSettings.Location = New System.Drawing.Point(6, 6)
        Me.tvaSettings.Model = Nothing
        Me.tvaSettings.Name = "tvaSettings"
        Me.tvaSettings.NodeControls.Add(Me.nodImage)
        Me.tvaSettings.NodeControls.Add(Me.nodTriggername)
        Me.tvaSettings.NodeControls.Add(Me.nodJobname)
        Me.tvaSettings.NodeControls.Add(Me.nodFolder)
        Me.tvaSettings.NodeControls.Add(Me.nodExtensions)
        Me.tvaSettings.NodeControls.Add(Me.nodSQLSetting)
        Me.tvaSettings.SelectedNode = Nothing
        Me.tvaSettings.Size = New System.Drawing.Size(702, 318)
        Me.tvaSettings.TabIndex = 1
        Me.tvaSettings.UseColumns = True
        '
        'colJobname
        '
        Me.colJobname.Header = "[Jobname]"
        Me.colJobname.SortOrder = System.Windows.Forms.SortOrder.None
        Me.colJobname.TooltipText = Nothing
        Me.colJobname.Width = 200
        '
        'colFolder
        '
        Me.colFolder.Header = "[Folder]"
        Me.colFolder.SortOrder = System.Windows.Forms.SortOrder.None
        Me.colFolder.TooltipText = Nothing
        Me.colFolder.Width = 330
        '
        'colSQLSetting
        '
        Me.colSQLSetting.Header = "[SQLSetting]"
        Me.colSQLSetting.SortOrder = System.Windows.Forms.SortOrder.None
        Me.colSQLSetting.TooltipText = Nothing
        Me.colSQLSetting.Width = 150
        '
        'nodImage
        '
        Me.nodImage.DataPropertyName = "Icon"
        Me.nodImage.LeftMargin = 1
        Me.nodImage.ParentColumn = Me.colJobname
        Me.nodImage.ScaleMode = Aga.Controls.Tree.ImageScaleMode.Clip
        '
        'nodTriggername
        '
        Me.nodTriggername.DataPropertyName = "Triggername"
        Me.nodTriggername.IncrementalSearchEnabled = True
        Me.nodTriggername.LeftMargin = 3
        Me.nodTriggername.ParentColumn = Me.colJobname
        '
        'nodJobname
        '
        Me.nodJobname.DataPropertyName = "Jobname"
        Me.nodJobname.IncrementalSearchEnabled = True
        Me.nodJobname.LeftMargin = 3
        Me.nodJobname.ParentColumn = Me.colJobname
        '
        'nodFolder
        '
        Me.nodFolder.DataPropertyName = "FolderPath"
        Me.nodFolder.IncrementalSearchEnabled = True
        Me.nodFolder.LeftMargin = 3
        Me.nodFolder.ParentColumn = Me.colFolder
        '
        'nodExtensions
        '
        Me.nodExtensions.DataPropertyName = "Extensions"
        Me.nodExtensions.IncrementalSearchEnabled = True
        Me.nodExtensions.LeftMargin = 3
        Me.nodExtensions.ParentColumn = Me.colFolder
        '
        'nodSQLSetting
        '
        Me.nodSQLSetting.DataPropertyName = "SQLSetting"
        Me.nodSQLSetting.IncrementalSearchEnabled = True
        Me.nodSQLSetting.LeftMargin = 3
        Me.nodSQLSetting.ParentColumn = Me.colSQLSetting
        '
        'Server
        '
        Me.Server.DataPropertyName = "Server"
        Me.Server.IncrementalSearchEnabled = True
        Me.Server.LeftMargin = 3
        Me.Server.ParentColumn = Me.colJobname
        '
        'Database
        '
        Me.Database.DataPropertyName = "Database"
        Me.Database.IncrementalSearchEnabled = True
        Me.Database.LeftMargin = 3
        Me.Database.ParentColumn = Me.colFolder
        '
        'Loginname
        '
        Me.Loginname.DataPropertyName = "Loginname"
        Me.Loginname.IncrementalSearchEnabled = True
        Me.Loginname.LeftMargin = 3
        Me.Loginname.ParentColumn = Nothing
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(593, 396)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(122, 28)
        Me.cmdCancel.TabIndex = 10
        Me.cmdCancel.Text = "[Abbrechen]"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(465, 396)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(122, 28)
        Me.cmdSave.TabIndex = 9
        Me.cmdSave.Text = "[Speichern]"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdNew
        '
        Me.cmdNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdNew.Location = New System.Drawing.Point(6, 327)
        Me.cmdNew.Name = "cmdNew"
        Me.cmdNew.Size = New System.Drawing.Size(122, 28)
        Me.cmdNew.TabIndex = 3
        Me.cmdNew.Text = "[Neu]"
        Me.cmdNew.UseVisualStyleBackColor = True
        '
        'cmdEdit
        '
        Me.cmdEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdEdit.Location = New System.Drawing.Point(134, 327)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.Size = New System.Drawing.Size(122, 28)
        Me.cmdEdit.TabIndex = 4
        Me.cmdEdit.Text = "[Bearbeiten]"
        Me.cmdEdit.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdDelete.Location = New System.Drawing.Point(262, 327)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(122, 28)
        Me.cmdDelete.TabIndex = 5
        Me.cmdDelete.Text = "[Löschen]"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tabTrigger)
        Me.TabControl1.Controls.Add(Me.tabDatabases)
        Me.TabControl1.Location = New System.Drawing.Point(2, 3)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(722, 387)
        Me.TabControl1.TabIndex = 0
        '
        'tabTrigger
        '
        Me.tabTrigger.Controls.Add(Me.tvaSettings)
        Me.tabTrigger.Controls.Add(Me.cmdDelete)
        Me.tabTrigger.Controls.Add(Me.cmdNew)
        Me.tabTrigger.Controls.Add(Me.cmdEdit)
        Me.tabTrigger.Location = New System.Drawing.Point(4, 22)
        Me.tabTrigger.Name = "tabTrigger"
        Me.tabTrigger.Padding = New System.Windows.Forms.Padding(3)
        Me.tabTrigger.Size = New System.Drawing.Size(714, 361)
        Me.tabTrigger.TabIndex = 0
        Me.tabTrigger.Text = "[Trigger]"
        Me.tabTrigger.UseVisualStyleBackColor = True
        '
        'tabDatabases
        '
        Me.tabDatabases.Controls.Add(Me.tgvDBServer)
        Me.tabDatabases.Controls.Add(Me.cmdDeleteDatabase)
        Me.tabDatabases.Controls.Add(Me.cmdNewDatabase)
        Me.tabDatabases.Controls.Add(Me.cmdEditDatabase)
        Me.tabDatabases.Location = New System.Drawing.Point(4, 22)
        Me.tabDatabases.Name = "tabDatabases"
        Me.tabDatabases.Padding = New System.Windows.Forms.Padding(3)
        Me.tabDatabases.Size = New System.Drawing.Size(714, 361)
        Me.tabDatabases.TabIndex = 1
        Me.tabDatabases.Text = "[Databases]"
        Me.tabDatabases.UseVisualStyleBackColor = True
        '
        'tgvDBServer
        '
        Me.tgvDBServer.BackColor = System.Drawing.SystemColors.Window
        Me.tgvDBServer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tgvDBServer.Columns.Add(Me.colDBName)
        Me.tgvDBServer.Columns.Add(Me.colServername)
        Me.tgvDBServer.DefaultToolTipProvider = Nothing
        Me.tgvDBServer.DragDropMarkColor = System.Drawing.Color.Black
        Me.tgvDBServer.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tgvDBServer.Location = New System.Drawing.Point(6, 6)
        Me.tgvDBServer.Model = Nothing
        Me.tgvDBServer.Name = "tgvDBServer"
        Me.tgvDBServer.NodeControls.Add(Me.nodIcon)
        Me.tgvDBServer.NodeControls.Add(Me.nodDBSettingName)
        Me.tgvDBServer.NodeControls.Add(Me.nodServer)
        Me.tgvDBServer.NodeControls.Add(Me.nodDatabase)
        Me.tgvDBServer.SelectedNode = Nothing
        Me.tgvDBServer.Size = New System.Drawing.Size(702, 318)
        Me.tgvDBServer.TabIndex = 2
        Me.tgvDBServer.Text = "TreeViewAdv1"
        Me.tgvDBServer.UseColumns = True
        '
        'colDBName
        '
        Me.colDBName.Header = "[DB Setting]"
        Me.colDBName.SortOrder = System.Windows.Forms.SortOrder.None
        Me.colDBName.TooltipText = Nothing
        Me.colDBName.Width = 200
        '
        'colServername
        '
        Me.colServername.Header = "[Server]"
        Me.colServername.SortOrder = System.Windows.Forms.SortOrder.None
        Me.colServername.TooltipText = Nothing
        Me.colServername.Width = 480
        '
        'nodIcon
        '
        Me.nodIcon.DataPropertyName = "Icon"
        Me.nodIcon.LeftMargin = 1
        Me.nodIcon.ParentColumn = Me.colDBName
        Me.nodIcon.ScaleMode = Aga.Controls.Tree.ImageScaleMode.Clip
        '
        'nodDBSettingName
        '
        Me.nodDBSettingName.DataPropertyName = "Name"
        Me.nodDBSettingName.IncrementalSearchEnabled = True
        Me.nodDBSettingName.LeftMargin = 3
        Me.nodDBSettingName.ParentColumn = Me.colDBName
        '
        'nodServer
        '
        Me.nodServer.DataPropertyName = "Server"
        Me.nodServer.IncrementalSearchEnabled = True
        Me.nodServer.LeftMargin = 3
        Me.nodServer.ParentColumn = Me.colServername
        '
        'nodDatabase
        '
        Me.nodDatabase.DataPropertyName = "Database"
        Me.nodDatabase.IncrementalSearchEnabled = True
        Me.nodDatabase.LeftMargin = 3
        Me.nodDatabase.ParentColumn = Me.colServername
        '
        'cmdDeleteDatabase
        '
        Me.cmdDeleteDatabase.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdDeleteDatabase.Location = New System.Drawing.Point(262, 327)
        Me.cmdDeleteDatabase.Name = "cmdDeleteDatabase"
        Me.cmdDeleteDatabase.Size = New System.Drawing.Size(122, 28)
        Me.cmdDeleteDatabase.TabIndex = 8
        Me.cmdDeleteDatabase.Text = "[Löschen]"
        Me.cmdDeleteDatabase.UseVisualStyleBackColor = True
        '
        'cmdNewDatabase
        '
        Me.cmdNewDatabase.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdNewDatabase.Location = New System.Drawing.Point(6, 327)
        Me.cmdNewDatabase.Name = "cmdNewDatabase"
        Me.cmdNewDatabase.Size = New System.Drawing.Size(122, 28)
        Me.cmdNewDatabase.TabIndex = 6
        Me.cmdNewDatabase.Text = "[Neu]"
        Me.cmdNewDatabase.UseVisualStyleBackColor = True
        '
        'cmdEditDatabase
        '
        Me.cmdEditDatabase.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdEditDatabase.Location = New System.Drawing.Point(134, 327)
        Me.cmdEditDatabase.Name = "cmdEditDatabase"
        Me.cmdEditDatabase.Size = New System.Drawing.Size(122, 28)
        Me.cmdEditDatabase.TabIndex = 7
        Me.cmdEditDatabase.Text = "[Bearbeiten]"
        Me.cmdEditDatabase.UseVisualStyleBackColor = True
        '
        'frmSettings
        '
        Me.AcceptButton = Me.cmdSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(727, 431)
        Me.ControlBox = False
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdCancel)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(743, 470)
        Me.MinimumSize = New System.Drawing.Size(743, 470)
        Me.Name = "frmSettings"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmSettings"
        Me.TabControl1.ResumeLayout(False)
        Me.tabTrigger.ResumeLayout(False)
        Me.tabDatabases.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tvaSettings As Aga.Controls.Tree.TreeViewAdv
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdNew As System.Windows.Forms.Button
    Friend WithEvents cmdEdit As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents colJobname As Aga.Controls.Tree.TreeColumn
    Friend WithEvents colFolder As Aga.Controls.Tree.TreeColumn
    Friend WithEvents Loginname As Aga.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents Server As Aga.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents Database As Aga.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tabTrigger As System.Windows.Forms.TabPage
    Friend WithEvents tabDatabases As System.Windows.Forms.TabPage
    Friend WithEvents cmdDeleteDatabase As System.Windows.Forms.Button
    Friend WithEvents cmdNewDatabase As System.Windows.Forms.Button
    Friend WithEvents cmdEditDatabase As System.Windows.Forms.Button
    Friend WithEvents nodJobname As Aga.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodFolder As Aga.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodExtensions As Aga.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodTriggername As Aga.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents tgvDBServer As Aga.Controls.Tree.TreeViewAdv
    Friend WithEvents colDBName As Aga.Controls.Tree.TreeColumn
    Friend WithEvents colServername As Aga.Controls.Tree.TreeColumn
    Friend WithEvents nodDBSettingName As Aga.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodServer As Aga.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodDatabase As Aga.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents colSQLSetting As Aga.Controls.Tree.TreeColumn
    Friend WithEvents nodSQLSetting As Aga.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodImage As Aga.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents nodIcon As Aga.Controls.Tree.NodeControls.NodeIcon
End Class
