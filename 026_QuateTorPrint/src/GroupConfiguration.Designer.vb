<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GroupConfiguration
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
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SolrotiaPropertyGrid1 = New QuateTor.Print.SolrotiaPropertyGrid()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.Members1 = New QuateTor.Print.Members()
        Me.dgvAssignments = New System.Windows.Forms.DataGridView()
        Me.colInputFormat = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAlternativeInputFormat = New System.Windows.Forms.DataGridViewComboBoxColumn()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.dgvAssignments, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Panel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SplitContainer1.Size = New System.Drawing.Size(269, 393)
        Me.SplitContainer1.SplitterDistance = 169
        Me.SplitContainer1.TabIndex = 4
        '
        'SolrotiaPropertyGrid1
        '
        Me.SolrotiaPropertyGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SolrotiaPropertyGrid1.Location = New System.Drawing.Point(0, 0)
        Me.SolrotiaPropertyGrid1.Name = "SolrotiaPropertyGrid1"
        Me.SolrotiaPropertyGrid1.Size = New System.Drawing.Size(269, 169)
        Me.SolrotiaPropertyGrid1.TabIndex = 0
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.Members1)
        Me.SplitContainer2.Panel1.Padding = New System.Windows.Forms.Padding(5)
        Me.SplitContainer2.Panel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.dgvAssignments)
        Me.SplitContainer2.Panel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SplitContainer2.Size = New System.Drawing.Size(269, 220)
        Me.SplitContainer2.SplitterDistance = 94
        Me.SplitContainer2.TabIndex = 5
        '
        'Members1
        '
        Me.Members1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Members1.Location = New System.Drawing.Point(5, 5)
        Me.Members1.Name = "Members1"
        Me.Members1.SelectedObject = Nothing
        Me.Members1.Size = New System.Drawing.Size(259, 84)
        Me.Members1.TabIndex = 0
        '
        'dgvAssignments
        '
        Me.dgvAssignments.AllowDrop = True
        Me.dgvAssignments.AllowUserToAddRows = False
        Me.dgvAssignments.AllowUserToDeleteRows = False
        Me.dgvAssignments.AllowUserToOrderColumns = True
        Me.dgvAssignments.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvAssignments.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colInputFormat, Me.colAlternativeInputFormat})
        Me.dgvAssignments.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvAssignments.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvAssignments.Location = New System.Drawing.Point(0, 0)
        Me.dgvAssignments.MultiSelect = False
        Me.dgvAssignments.Name = "dgvAssignments"
        Me.dgvAssignments.Size = New System.Drawing.Size(269, 122)
        Me.dgvAssignments.TabIndex = 6
        '
        'colInputFormat
        '
        Me.colInputFormat.DataPropertyName = "InputFormatName"
        Me.colInputFormat.HeaderText = "Eingangsformat"
        Me.colInputFormat.Name = "colInputFormat"
        Me.colInputFormat.ReadOnly = True
        '
        'colAlternativeInputFormat
        '
        Me.colAlternativeInputFormat.DataPropertyName = "AlternativeInputFormat"
        Me.colAlternativeInputFormat.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.colAlternativeInputFormat.HeaderText = "alternatives Eingangsformat"
        Me.colAlternativeInputFormat.Name = "colAlternativeInputFormat"
        Me.colAlternativeInputFormat.Width = 150
        '
        'GroupConfiguration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "GroupConfiguration"
        Me.Size = New System.Drawing.Size(269, 393)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.dgvAssignments, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Private WithEvents SolrotiaPropertyGrid1 As QuateTor.Print.SolrotiaPropertyGrid
    Private WithEvents dgvAssignments As System.Windows.Forms.DataGridView
    Private WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Private WithEvents Members1 As QuateTor.Print.Members
    Friend WithEvents colInputFormat As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAlternativeInputFormat As System.Windows.Forms.DataGridViewComboBoxColumn
End Class
