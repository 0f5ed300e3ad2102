<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated(), _
 Global.System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.DataGridView))> _
Partial Class FilterGrid
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
		Me.dgvFilter = New System.Windows.Forms.DataGridView()
		Me.cms = New System.Windows.Forms.ContextMenuStrip(Me.components)
		Me.miSave = New System.Windows.Forms.ToolStripMenuItem()
		Me.miLoad = New System.Windows.Forms.ToolStripMenuItem()
		Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
		Me.miDelete = New System.Windows.Forms.ToolStripMenuItem()
		Me.dgvData = New System.Windows.Forms.DataGridView()
		Me.miStandard = New System.Windows.Forms.ToolStripMenuItem()
		CType(Me.dgvFilter, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.cms.SuspendLayout()
		CType(Me.dgvData, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'dgvFilter
		'
		Me.dgvFilter.AllowUserToAddRows = False
		Me.dgvFilter.AllowUserToDeleteRows = False
		Me.dgvFilter.AllowUserToOrderColumns = True
		Me.dgvFilter.AllowUserToResizeRows = False
		Me.dgvFilter.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
		Me.dgvFilter.ContextMenuStrip = Me.cms
		Me.dgvFilter.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
		Me.dgvFilter.Location = New System.Drawing.Point(0, 0)
		Me.dgvFilter.MultiSelect = False
		Me.dgvFilter.Name = "dgvFilter"
		Me.dgvFilter.RowHeadersVisible = False
		Me.dgvFilter.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.White
		Me.dgvFilter.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
		Me.dgvFilter.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.dgvFilter.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
		Me.dgvFilter.Size = New System.Drawing.Size(617, 47)
		Me.dgvFilter.TabIndex = 0
		'
		'cms
		'
		Me.cms.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miSave, Me.miLoad, Me.ToolStripMenuItem1, Me.miDelete, Me.miStandard})
		Me.cms.Name = "cms"
		Me.cms.Size = New System.Drawing.Size(228, 120)
		'
		'miSave
		'
		Me.miSave.Image = Global.ViewBox.My.Resources.Resources.Save_16x
		Me.miSave.Name = "miSave"
		Me.miSave.Size = New System.Drawing.Size(227, 22)
		Me.miSave.Text = "Spaltenreihenfolge speichern"
		'
		'miLoad
		'
		Me.miLoad.Image = Global.ViewBox.My.Resources.Resources.Open_16x
		Me.miLoad.Name = "miLoad"
		Me.miLoad.Size = New System.Drawing.Size(227, 22)
		Me.miLoad.Text = "Spaltenreihenfolge laden"
		'
		'ToolStripMenuItem1
		'
		Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
		Me.ToolStripMenuItem1.Size = New System.Drawing.Size(224, 6)
		'
		'miDelete
		'
		Me.miDelete.Image = Global.ViewBox.My.Resources.Resources.Delete_16x
		Me.miDelete.Name = "miDelete"
		Me.miDelete.Size = New System.Drawing.Size(227, 22)
		Me.miDelete.Text = "Spaltenreihenfolge löschen"
		'
		'dgvData
		'
		Me.dgvData.AllowUserToAddRows = False
		Me.dgvData.AllowUserToDeleteRows = False
		Me.dgvData.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.dgvData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.dgvData.ColumnHeadersVisible = False
		Me.dgvData.ContextMenuStrip = Me.cms
		Me.dgvData.Location = New System.Drawing.Point(0, 45)
		Me.dgvData.Name = "dgvData"
		Me.dgvData.ReadOnly = True
		Me.dgvData.RowHeadersVisible = False
		Me.dgvData.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
		Me.dgvData.Size = New System.Drawing.Size(617, 102)
		Me.dgvData.TabIndex = 1
		'
		'miStandard
		'
		Me.miStandard.Name = "miStandard"
		Me.miStandard.Size = New System.Drawing.Size(227, 22)
		Me.miStandard.Text = "Spaltenreihenfolge standard"
		'
		'FilterGrid
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Controls.Add(Me.dgvData)
		Me.Controls.Add(Me.dgvFilter)
		Me.Name = "FilterGrid"
		Me.Size = New System.Drawing.Size(617, 150)
		CType(Me.dgvFilter, System.ComponentModel.ISupportInitialize).EndInit()
		Me.cms.ResumeLayout(False)
		CType(Me.dgvData, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents dgvData As System.Windows.Forms.DataGridView
	Private WithEvents dgvFilter As System.Windows.Forms.DataGridView
	Friend WithEvents cms As System.Windows.Forms.ContextMenuStrip
	Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
	Private WithEvents miSave As System.Windows.Forms.ToolStripMenuItem
	Private WithEvents miLoad As System.Windows.Forms.ToolStripMenuItem
	Private WithEvents miDelete As System.Windows.Forms.ToolStripMenuItem
	Private WithEvents miStandard As System.Windows.Forms.ToolStripMenuItem
End Class
