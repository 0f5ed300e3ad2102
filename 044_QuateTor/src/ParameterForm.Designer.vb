<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ParameterForm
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
        Me.fraCommand = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdRun = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.lblTrigger = New System.Windows.Forms.Label()
        Me.txtTrigger = New System.Windows.Forms.TextBox()
        Me.lblParameter = New System.Windows.Forms.Label()
        Me.ParameterTree1 = New QuateTor.ParameterTree()
        Me.fraCommand.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraCommand
        '
        Me.fraCommand.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraCommand.ColumnCount = 2
        Me.fraCommand.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.fraCommand.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.fraCommand.Controls.Add(Me.cmdRun, 0, 0)
        Me.fraCommand.Controls.Add(Me.cmdCancel, 1, 0)
        Me.fraCommand.Location = New System.Drawing.Point(529, 461)
        Me.fraCommand.Name = "fraCommand"
        Me.fraCommand.RowCount = 1
        Me.fraCommand.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.fraCommand.Size = New System.Drawing.Size(146, 29)
        Me.fraCommand.TabIndex = 26
        '
        'cmdRun
        '
        Me.cmdRun.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdRun.Location = New System.Drawing.Point(3, 3)
        Me.cmdRun.Name = "cmdRun"
        Me.cmdRun.Size = New System.Drawing.Size(67, 23)
        Me.cmdRun.TabIndex = 0
        Me.cmdRun.Text = "Ausführen"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(76, 3)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(67, 23)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Abbrechen"
        '
        'lblTrigger
        '
        Me.lblTrigger.AutoSize = True
        Me.lblTrigger.Location = New System.Drawing.Point(12, 9)
        Me.lblTrigger.Name = "lblTrigger"
        Me.lblTrigger.Size = New System.Drawing.Size(40, 13)
        Me.lblTrigger.TabIndex = 28
        Me.lblTrigger.Text = "Trigger"
        '
        'txtTrigger
        '
        Me.txtTrigger.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTrigger.Location = New System.Drawing.Point(73, 9)
        Me.txtTrigger.Name = "txtTrigger"
        Me.txtTrigger.Size = New System.Drawing.Size(602, 20)
        Me.txtTrigger.TabIndex = 27
        '
        'lblParameter
        '
        Me.lblParameter.AutoSize = True
        Me.lblParameter.Location = New System.Drawing.Point(12, 35)
        Me.lblParameter.Name = "lblParameter"
        Me.lblParameter.Size = New System.Drawing.Size(55, 13)
        Me.lblParameter.TabIndex = 30
        Me.lblParameter.Text = "Parameter"
        '
        'ParameterTree1
        '
        Me.ParameterTree1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ParameterTree1.DataSource = Nothing
        Me.ParameterTree1.Location = New System.Drawing.Point(73, 35)
        Me.ParameterTree1.Name = "ParameterTree1"
        Me.ParameterTree1.ParameterStyle = QuateTor.ParameterTree.ParameterStyleEnum.Parameter
        Me.ParameterTree1.Size = New System.Drawing.Size(602, 420)
        Me.ParameterTree1.TabIndex = 31
        '
        'ParameterForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(687, 502)
        Me.ControlBox = False
        Me.Controls.Add(Me.ParameterTree1)
        Me.Controls.Add(Me.lblParameter)
        Me.Controls.Add(Me.lblTrigger)
        Me.Controls.Add(Me.txtTrigger)
        Me.Controls.Add(Me.fraCommand)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(300, 218)
        Me.Name = "ParameterForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Job mit Trigger und Parameter starten"
        Me.fraCommand.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents fraCommand As System.Windows.Forms.TableLayoutPanel
    Private WithEvents cmdRun As System.Windows.Forms.Button
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents lblTrigger As Label
    Private WithEvents txtTrigger As TextBox
    Private WithEvents lblParameter As Label
    Private WithEvents ParameterTree1 As ParameterTree
End Class
