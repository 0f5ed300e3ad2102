<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ActionsConfiguration
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
    Me.lblCaption = New System.Windows.Forms.Label()
    Me.dgvActions = New System.Windows.Forms.DataGridView()
    Me.ContextMenuStripActions = New System.Windows.Forms.ContextMenuStrip(Me.components)
    Me.cmsNew = New System.Windows.Forms.ToolStripMenuItem()
    Me.cmsDelete = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
    Me.cmsGoto = New System.Windows.Forms.ToolStripMenuItem()
    Me.colIcon = New System.Windows.Forms.DataGridViewImageColumn()
    Me.colName = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.colDescription = New System.Windows.Forms.DataGridViewTextBoxColumn()
    CType(Me.dgvActions, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.ContextMenuStripActions.SuspendLayout()
    Me.SuspendLayout()
    '
    'lblCaption
    '
    Me.lblCaption.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblCaption.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.lblCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblCaption.Location = New System.Drawing.Point(0, 0)
    Me.lblCaption.Name = "lblCaption"
    Me.lblCaption.Size = New System.Drawing.Size(305, 24)
    Me.lblCaption.TabIndex = 3
    Me.lblCaption.Text = "Aktionen konfigurieren"
    Me.lblCaption.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'dgvActions
    '
    Me.dgvActions.AllowDrop = True
    Me.dgvActions.AllowUserToAddRows = False
    Me.dgvActions.AllowUserToDeleteRows = False
    Me.dgvActions.AllowUserToOrderColumns = True
    Me.dgvActions.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.dgvActions.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.dgvActions.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colIcon, Me.colName, Me.colDescription})
    Me.dgvActions.ContextMenuStrip = Me.ContextMenuStripActions
    Me.dgvActions.Location = New System.Drawing.Point(0, 27)
    Me.dgvActions.MultiSelect = False
    Me.dgvActions.Name = "dgvActions"
    Me.dgvActions.Size = New System.Drawing.Size(305, 433)
    Me.dgvActions.TabIndex = 5
    '
    'ContextMenuStripActions
    '
    Me.ContextMenuStripActions.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmsNew, Me.cmsDelete, Me.ToolStripMenuItem1, Me.cmsGoto})
    Me.ContextMenuStripActions.Name = "ContextMenuStripActions"
    Me.ContextMenuStripActions.Size = New System.Drawing.Size(119, 76)
    '
    'cmsNew
    '
    Me.cmsNew.Image = My.Resources.Resources.New_16x
    Me.cmsNew.Name = "cmsNew"
    Me.cmsNew.Size = New System.Drawing.Size(118, 22)
    Me.cmsNew.Text = "Neu"
    '
    'cmsDelete
    '
    Me.cmsDelete.Enabled = False
    Me.cmsDelete.Image = My.Resources.Resources.Delete_16x
    Me.cmsDelete.Name = "cmsDelete"
    Me.cmsDelete.Size = New System.Drawing.Size(118, 22)
    Me.cmsDelete.Text = "Löschen"
    '
    'ToolStripMenuItem1
    '
    Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
    Me.ToolStripMenuItem1.Size = New System.Drawing.Size(115, 6)
    '
    'cmsGoto
    '
    Me.cmsGoto.Enabled = False
    Me.cmsGoto.Name = "cmsGoto"
    Me.cmsGoto.Size = New System.Drawing.Size(118, 22)
    Me.cmsGoto.Text = "Gehe zu"
    '
    'colIcon
    '
    Me.colIcon.HeaderText = "Symbol"
    Me.colIcon.Name = "colIcon"
    Me.colIcon.ReadOnly = True
    Me.colIcon.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
    Me.colIcon.Width = 60
    '
    'colName
    '
    Me.colName.DataPropertyName = "Name"
    Me.colName.HeaderText = "Aktion"
    Me.colName.Name = "colName"
    Me.colName.ReadOnly = True
    Me.colName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
    '
    'colDescription
    '
    Me.colDescription.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.colDescription.DataPropertyName = "Description"
    Me.colDescription.HeaderText = "Beschreibung"
    Me.colDescription.Name = "colDescription"
    Me.colDescription.ReadOnly = True
    Me.colDescription.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
    Me.colDescription.Width = 78
    '
    'ActionsConfiguration
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.dgvActions)
    Me.Controls.Add(Me.lblCaption)
    Me.Name = "ActionsConfiguration"
    Me.Size = New System.Drawing.Size(305, 463)
    CType(Me.dgvActions, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ContextMenuStripActions.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Private WithEvents dgvActions As System.Windows.Forms.DataGridView
  Friend WithEvents ContextMenuStripActions As System.Windows.Forms.ContextMenuStrip
  Private WithEvents cmsNew As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
  Private WithEvents cmsGoto As System.Windows.Forms.ToolStripMenuItem
  Private WithEvents lblCaption As System.Windows.Forms.Label
    Private WithEvents cmsDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents colIcon As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents colName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDescription As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
