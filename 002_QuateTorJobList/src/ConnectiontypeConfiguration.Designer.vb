<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConnectiontypeConfiguration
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
        Me.dgvConnectiontypes = New NewRowGrid()
        Me.colName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colStandardjob = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.lblCaption = New System.Windows.Forms.Label()
        CType(Me.dgvConnectiontypes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvConnectiontypes
        '
        Me.dgvConnectiontypes.AllowDrop = True
        Me.dgvConnectiontypes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvConnectiontypes.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvConnectiontypes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvConnectiontypes.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colName, Me.colStandardjob})
        Me.dgvConnectiontypes.Location = New System.Drawing.Point(0, 28)
        Me.dgvConnectiontypes.MultiSelect = False
        Me.dgvConnectiontypes.Name = "dgvConnectiontypes"
        Me.dgvConnectiontypes.Size = New System.Drawing.Size(305, 433)
        Me.dgvConnectiontypes.TabIndex = 7
        '
        'colName
        '
        Me.colName.DataPropertyName = "Name"
        Me.colName.HeaderText = "Verbindungstyp"
        Me.colName.Name = "colName"
        Me.colName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colStandardjob
        '
        Me.colStandardjob.DataPropertyName = "StandardjobGuid"
        Me.colStandardjob.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.colStandardjob.HeaderText = "Standardjob"
        Me.colStandardjob.Name = "colStandardjob"
        Me.colStandardjob.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'lblCaption
        '
        Me.lblCaption.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCaption.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCaption.Location = New System.Drawing.Point(0, 1)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Size = New System.Drawing.Size(305, 24)
        Me.lblCaption.TabIndex = 6
        Me.lblCaption.Text = "Verbindungstypen/Job Zuordnung"
        Me.lblCaption.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ConnectiontypeConfiguration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.dgvConnectiontypes)
        Me.Controls.Add(Me.lblCaption)
        Me.Name = "ConnectiontypeConfiguration"
        Me.Size = New System.Drawing.Size(305, 463)
        CType(Me.dgvConnectiontypes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents dgvConnectiontypes As System.Windows.Forms.DataGridView
    Private WithEvents lblCaption As System.Windows.Forms.Label
    Friend WithEvents colName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colStandardjob As System.Windows.Forms.DataGridViewComboBoxColumn

End Class
