<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JobConfiguration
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
        Me.components = New System.ComponentModel.Container
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.SolrotiaPropertyGrid1 = New QuateTor.JobList.SolrotiaPropertyGrid
        Me.dgvParameters = New System.Windows.Forms.DataGridView
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.colName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colAlias = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colParameterOrder = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.colControlType = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.colControlTypeAddition = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colDefaultValue = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colRequired = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.colCell = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colCellAutosize = New System.Windows.Forms.DataGridViewCheckBoxColumn
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.dgvParameters, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.SplitContainer1.Panel2.Controls.Add(Me.dgvParameters)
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
        'dgvParameters
        '
        Me.dgvParameters.AllowDrop = True
        Me.dgvParameters.AllowUserToAddRows = False
        Me.dgvParameters.AllowUserToDeleteRows = False
        Me.dgvParameters.AllowUserToOrderColumns = True
        Me.dgvParameters.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvParameters.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvParameters.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colName, Me.colAlias, Me.colParameterOrder, Me.colControlType, Me.colControlTypeAddition, Me.colDefaultValue, Me.colRequired, Me.colCell, Me.colCellAutosize})
        Me.dgvParameters.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvParameters.Location = New System.Drawing.Point(0, 0)
        Me.dgvParameters.MultiSelect = False
        Me.dgvParameters.Name = "dgvParameters"
        Me.dgvParameters.Size = New System.Drawing.Size(269, 220)
        Me.dgvParameters.TabIndex = 6
        '
        'colName
        '
        Me.colName.DataPropertyName = "Name"
        Me.colName.HeaderText = "Name"
        Me.colName.Name = "colName"
        Me.colName.ReadOnly = True
        Me.colName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colAlias
        '
        Me.colAlias.DataPropertyName = "Alias"
        Me.colAlias.HeaderText = "Alias"
        Me.colAlias.Name = "colAlias"
        '
        'colParameterOrder
        '
        Me.colParameterOrder.DataPropertyName = "ExportOrder"
        Me.colParameterOrder.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.colParameterOrder.HeaderText = "Parameterübergabe"
        Me.colParameterOrder.Name = "colParameterOrder"
        Me.colParameterOrder.Width = 150
        '
        'colControlType
        '
        Me.colControlType.DataPropertyName = "ControlType"
        Me.colControlType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.colControlType.HeaderText = "Parametertyp"
        Me.colControlType.Name = "colControlType"
        '
        'colControlTypeAddition
        '
        Me.colControlTypeAddition.DataPropertyName = "ControlTypeAddition"
        Me.colControlTypeAddition.HeaderText = "Zusatz zu Parametertyp"
        Me.colControlTypeAddition.Name = "colControlTypeAddition"
        Me.colControlTypeAddition.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colDefaultValue
        '
        Me.colDefaultValue.DataPropertyName = "DefaultValue"
        Me.colDefaultValue.HeaderText = "Standardwert"
        Me.colDefaultValue.Name = "colDefaultValue"
        Me.colDefaultValue.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colRequired
        '
        Me.colRequired.DataPropertyName = "Required"
        Me.colRequired.FalseValue = "False"
        Me.colRequired.HeaderText = "Pflichtfeld"
        Me.colRequired.Name = "colRequired"
        Me.colRequired.TrueValue = "True"
        '
        'colCell
        '
        Me.colCell.DataPropertyName = "Cell"
        Me.colCell.HeaderText = "Zelle"
        Me.colCell.MaxInputLength = 3
        Me.colCell.Name = "colCell"
        Me.colCell.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colCellAutosize
        '
        Me.colCellAutosize.DataPropertyName = "CellAutosize"
        Me.colCellAutosize.FalseValue = "False"
        Me.colCellAutosize.HeaderText = "automatisch Vergrößern"
        Me.colCellAutosize.Name = "colCellAutosize"
        Me.colCellAutosize.TrueValue = "True"
        '
        'JobConfiguration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "JobConfiguration"
        Me.Size = New System.Drawing.Size(269, 393)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.dgvParameters, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Private WithEvents SolrotiaPropertyGrid1 As QuateTor.JobList.SolrotiaPropertyGrid
    Private WithEvents dgvParameters As System.Windows.Forms.DataGridView
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents colName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAlias As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colParameterOrder As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents colControlType As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents colControlTypeAddition As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDefaultValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colRequired As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colCell As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCellAutosize As System.Windows.Forms.DataGridViewCheckBoxColumn

End Class
