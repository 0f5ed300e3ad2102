<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserConfiguration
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
        Me.SolrotiaPropertyGrid1 = New QuateTor.Print.SolrotiaPropertyGrid
        Me.SuspendLayout()
        '
        'SolrotiaPropertyGrid1
        '
        Me.SolrotiaPropertyGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SolrotiaPropertyGrid1.Location = New System.Drawing.Point(0, 0)
        Me.SolrotiaPropertyGrid1.Name = "SolrotiaPropertyGrid1"
        Me.SolrotiaPropertyGrid1.Size = New System.Drawing.Size(269, 393)
        Me.SolrotiaPropertyGrid1.TabIndex = 0
        '
        'UserConfiguration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SolrotiaPropertyGrid1)
        Me.Name = "UserConfiguration"
        Me.Size = New System.Drawing.Size(269, 393)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents SolrotiaPropertyGrid1 As QuateTor.Print.SolrotiaPropertyGrid
End Class
