<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OutputFormatConfiguration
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
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SolrotiaPropertyGrid1 = New QuateTor.Print.SolrotiaPropertyGrid()
        Me.Picture1 = New System.Windows.Forms.PictureBox()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.SplitContainer1.Panel2.Controls.Add(Me.Picture1)
        Me.SplitContainer1.Panel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SplitContainer1.Size = New System.Drawing.Size(269, 393)
        Me.SplitContainer1.SplitterDistance = 270
        Me.SplitContainer1.SplitterWidth = 8
        Me.SplitContainer1.TabIndex = 2
        '
        'SolrotiaPropertyGrid1
        '
        Me.SolrotiaPropertyGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SolrotiaPropertyGrid1.Location = New System.Drawing.Point(0, 0)
        Me.SolrotiaPropertyGrid1.Name = "SolrotiaPropertyGrid1"
        Me.SolrotiaPropertyGrid1.Size = New System.Drawing.Size(269, 270)
        Me.SolrotiaPropertyGrid1.TabIndex = 0
        '
        'Picture1
        '
        Me.Picture1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Picture1.Location = New System.Drawing.Point(0, 0)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.Size = New System.Drawing.Size(269, 115)
        Me.Picture1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Picture1.TabIndex = 2
        Me.Picture1.TabStop = False
        '
        'OutputFormatConfiguration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "OutputFormatConfiguration"
        Me.Size = New System.Drawing.Size(269, 393)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents SolrotiaPropertyGrid1 As QuateTor.Print.SolrotiaPropertyGrid
    Private WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Private WithEvents Picture1 As System.Windows.Forms.PictureBox

End Class
