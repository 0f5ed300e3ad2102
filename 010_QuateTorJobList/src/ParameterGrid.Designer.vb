<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ParameterGrid
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblJob = New System.Windows.Forms.Label()
        Me.cboJob = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Panel1.AutoScroll = True
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Location = New System.Drawing.Point(0, 36)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(491, 336)
        Me.Panel1.TabIndex = 0
        '
        'lblJob
        '
        Me.lblJob.Location = New System.Drawing.Point(3, 11)
        Me.lblJob.Name = "lblJob"
        Me.lblJob.Size = New System.Drawing.Size(53, 23)
        Me.lblJob.TabIndex = 1
        Me.lblJob.Text = "Job"
        '
        'cboJob
        '
        Me.cboJob.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboJob.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboJob.FormattingEnabled = True
        Me.cboJob.Location = New System.Drawing.Point(62, 8)
        Me.cboJob.Name = "cboJob"
        Me.cboJob.Size = New System.Drawing.Size(426, 21)
        Me.cboJob.TabIndex = 2
        '
        'ParameterGrid
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cboJob)
        Me.Controls.Add(Me.lblJob)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "ParameterGrid"
        Me.Size = New System.Drawing.Size(491, 375)
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents Panel1 As System.Windows.Forms.Panel
    Private WithEvents lblJob As System.Windows.Forms.Label
    Private WithEvents cboJob As System.Windows.Forms.ComboBox

End Class
