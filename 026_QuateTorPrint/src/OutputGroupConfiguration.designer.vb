<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OutputGroupConfiguration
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
        Me.components = New System.ComponentModel.Container
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.SolrotiaPropertyGrid1 = New QuateTor.Print.SolrotiaPropertyGrid
        Me.dgvAssignments = New System.Windows.Forms.DataGridView
        Me.OutputFormatBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.colInputFormat = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colOutputFormat = New System.Windows.Forms.DataGridViewComboBoxColumn
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.dgvAssignments, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OutputFormatBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SolrotiaPropertyGrid1)
        Me.SplitContainer1.Panel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.dgvAssignments)
        Me.SplitContainer1.Panel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SplitContainer1.Size = New System.Drawing.Size(269, 393)
        Me.SplitContainer1.SplitterDistance = 169
        Me.SplitContainer1.TabIndex = 3
        '
        'SolrotiaPropertyGrid1
        '
        Me.SolrotiaPropertyGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SolrotiaPropertyGrid1.Location = New System.Drawing.Point(0, 0)
        Me.SolrotiaPropertyGrid1.Name = "SolrotiaPropertyGrid1"
        Me.SolrotiaPropertyGrid1.Size = New System.Drawing.Size(269, 169)
        Me.SolrotiaPropertyGrid1.TabIndex = 0
        '
        'dgvAssignments
        '
        Me.dgvAssignments.AllowDrop = True
        Me.dgvAssignments.AllowUserToAddRows = False
        Me.dgvAssignments.AllowUserToDeleteRows = False
        Me.dgvAssignments.AllowUserToOrderColumns = True
        Me.dgvAssignments.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvAssignments.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colInputFormat, Me.colOutputFormat})
        Me.dgvAssignments.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvAssignments.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvAssignments.Location = New System.Drawing.Point(0, 0)
        Me.dgvAssignments.MultiSelect = False
        Me.dgvAssignments.Name = "dgvAssignments"
        Me.dgvAssignments.Size = New System.Drawing.Size(269, 220)
        Me.dgvAssignments.TabIndex = 6
        '
        'OutputFormatBindingSource
        '
        Me.OutputFormatBindingSource.DataSource = GetType(QuateTor.Print.OutputFormat)
        '
        'colInputFormat
        '
        Me.colInputFormat.DataPropertyName = "InputFormatName"
        Me.colInputFormat.HeaderText = "Eingangsformat"
        Me.colInputFormat.Name = "colInputFormat"
        Me.colInputFormat.ReadOnly = True
        '
        'colOutputFormat
        '
        Me.colOutputFormat.DataPropertyName = "OutputFormat"
        Me.colOutputFormat.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.colOutputFormat.HeaderText = "Ausgabeformat"
        Me.colOutputFormat.Name = "colOutputFormat"
        Me.colOutputFormat.Width = 150
        '
        'OutputGroupConfiguration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "OutputGroupConfiguration"
        Me.Size = New System.Drawing.Size(269, 393)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.dgvAssignments, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OutputFormatBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Private WithEvents SolrotiaPropertyGrid1 As QuateTor.Print.SolrotiaPropertyGrid
    Private WithEvents dgvAssignments As System.Windows.Forms.DataGridView
    Friend WithEvents OutputFormatBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents colInputFormat As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colOutputFormat As System.Windows.Forms.DataGridViewComboBoxColumn

End Class
