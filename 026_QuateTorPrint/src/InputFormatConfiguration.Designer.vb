<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InputFormatConfiguration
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
        Me.SolrotiaPropertyGrid1 = New QuateTor.Print.SolrotiaPropertyGrid
        Me.SuspendLayout()
        '
        'SolrotiaPropertyGrid1
        '
        Me.SolrotiaPropertyGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SolrotiaPropertyGrid1.Location = New System.Drawing.Point(0, 0)
        Me.SolrotiaPropertyGrid1.Name = "SolrotiaPropertyGrid1"
        Me.SolrotiaPropertyGrid1.Size = New System.Drawing.Size(269, 393)
        Me.SolrotiaPropertyGrid1.TabIndex = 1
        '
        'InputFormatConfiguration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SolrotiaPropertyGrid1)
        Me.Name = "InputFormatConfiguration"
        Me.Size = New System.Drawing.Size(269, 393)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents SolrotiaPropertyGrid1 As SolrotiaPropertyGrid
End Class
