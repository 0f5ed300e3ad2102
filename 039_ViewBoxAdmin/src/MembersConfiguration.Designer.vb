<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MembersConfiguration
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
        Me.SolrotiaPropertyGrid1 = New ViewBox.Admin.SolrotiaPropertyGrid()
        Me.Members1 = New ViewBox.Admin.Members()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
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
        Me.SplitContainer1.Panel2.Controls.Add(Me.Members1)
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
        'Members1
        '
        Me.Members1.AllItems = Nothing
        Me.Members1.AllListName = "Zugehörig"
        Me.Members1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Members1.Location = New System.Drawing.Point(0, 0)
        Me.Members1.Name = "Members1"
        Me.Members1.SelectedItems = Nothing
        Me.Members1.SelectedListName = "Zugehörig"
        Me.Members1.Size = New System.Drawing.Size(269, 220)
        Me.Members1.TabIndex = 0
        '
        'MembersConfiguration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "MembersConfiguration"
        Me.Size = New System.Drawing.Size(269, 393)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Private WithEvents Members1 As Members
    Friend WithEvents SolrotiaPropertyGrid1 As SolrotiaPropertyGrid
End Class
