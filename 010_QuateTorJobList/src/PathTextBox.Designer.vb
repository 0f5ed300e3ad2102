<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PathTextBox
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
    Me.txtPath = New QuateTor.JobList.SolrotiaTextBox()
    Me.cmdPath = New System.Windows.Forms.Button()
    Me.SuspendLayout()
    '
    'txtPath
    '
    Me.txtPath.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtPath.Location = New System.Drawing.Point(0, 0)
    Me.txtPath.Name = "txtPath"
    Me.txtPath.Size = New System.Drawing.Size(129, 20)
    Me.txtPath.TabIndex = 0
    '
    'cmdPath
    '
    Me.cmdPath.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.cmdPath.Location = New System.Drawing.Point(135, 0)
    Me.cmdPath.Name = "cmdPath"
    Me.cmdPath.Size = New System.Drawing.Size(36, 20)
    Me.cmdPath.TabIndex = 1
    Me.cmdPath.Text = "..."
    Me.cmdPath.UseVisualStyleBackColor = True
    '
    'PathTextBox
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.cmdPath)
    Me.Controls.Add(Me.txtPath)
    Me.Name = "PathTextBox"
    Me.Size = New System.Drawing.Size(171, 20)
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Private WithEvents cmdPath As System.Windows.Forms.Button
  Friend WithEvents txtPath As QuateTor.JobList.SolrotiaTextBox

End Class
