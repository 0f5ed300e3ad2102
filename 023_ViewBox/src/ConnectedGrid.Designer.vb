<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConnectedGrid
    Inherits System.Windows.Forms.UserControl

    'UserControl ersetzt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Me.components = New System.ComponentModel.Container()
        Me.TabConnector = New System.Windows.Forms.TabControl()
        Me.tabParent = New System.Windows.Forms.TabPage()
        Me.tabChild = New System.Windows.Forms.TabPage()
        Me.tabEqual = New System.Windows.Forms.TabPage()
        Me.dgvConnected = New ViewBox.ConnectedGrid.DpsGrid()
        Me.ToolStripConnected = New System.Windows.Forms.ToolStrip()
        Me.cms = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.miSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.miLoad = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.miDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.miStandard = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabConnector.SuspendLayout()
        CType(Me.dgvConnected, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cms.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabConnector
        '
        Me.TabConnector.AccessibleDescription = "TabConnector"
        Me.TabConnector.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me.TabConnector.Controls.Add(Me.tabParent)
        Me.TabConnector.Controls.Add(Me.tabChild)
        Me.TabConnector.Controls.Add(Me.tabEqual)
        Me.TabConnector.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TabConnector.HotTrack = True
        Me.TabConnector.Location = New System.Drawing.Point(0, 217)
        Me.TabConnector.Name = "TabConnector"
        Me.TabConnector.SelectedIndex = 0
        Me.TabConnector.Size = New System.Drawing.Size(372, 20)
        Me.TabConnector.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.TabConnector.TabIndex = 0
        '
        'tabParent
        '
        Me.tabParent.Location = New System.Drawing.Point(4, 4)
        Me.tabParent.Name = "tabParent"
        Me.tabParent.Padding = New System.Windows.Forms.Padding(3)
        Me.tabParent.Size = New System.Drawing.Size(364, 0)
        Me.tabParent.TabIndex = 0
        Me.tabParent.Text = "Eltern"
        Me.tabParent.UseVisualStyleBackColor = True
        '
        'tabChild
        '
        Me.tabChild.Location = New System.Drawing.Point(4, 4)
        Me.tabChild.Name = "tabChild"
        Me.tabChild.Padding = New System.Windows.Forms.Padding(3)
        Me.tabChild.Size = New System.Drawing.Size(364, 0)
        Me.tabChild.TabIndex = 1
        Me.tabChild.Text = "Kind"
        Me.tabChild.UseVisualStyleBackColor = True
        '
        'tabEqual
        '
        Me.tabEqual.Location = New System.Drawing.Point(4, 4)
        Me.tabEqual.Name = "tabEqual"
        Me.tabEqual.Size = New System.Drawing.Size(364, 0)
        Me.tabEqual.TabIndex = 2
        Me.tabEqual.Text = "Gleich"
        Me.tabEqual.UseVisualStyleBackColor = True
        '
        'dgvConnected
        '
        Me.dgvConnected.AllowUserToAddRows = False
        Me.dgvConnected.AllowUserToDeleteRows = False
        Me.dgvConnected.AllowUserToOrderColumns = True
        Me.dgvConnected.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvConnected.ContextMenuStrip = Me.cms
        Me.dgvConnected.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvConnected.Location = New System.Drawing.Point(0, 0)
        Me.dgvConnected.Name = "dgvConnected"
        Me.dgvConnected.RowHeadersVisible = False
        Me.dgvConnected.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvConnected.Size = New System.Drawing.Size(348, 217)
        Me.dgvConnected.TabIndex = 0
        '
        'ToolStripConnected
        '
        Me.ToolStripConnected.BackColor = System.Drawing.Color.Transparent
        Me.ToolStripConnected.Dock = System.Windows.Forms.DockStyle.Right
        Me.ToolStripConnected.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripConnected.Location = New System.Drawing.Point(346, 0)
        Me.ToolStripConnected.Name = "ToolStripConnected"
        Me.ToolStripConnected.Padding = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.ToolStripConnected.Size = New System.Drawing.Size(26, 217)
        Me.ToolStripConnected.TabIndex = 21
        Me.ToolStripConnected.Text = "ToolStripConnected"
        '
        'cms
        '
        Me.cms.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miSave, Me.miLoad, Me.ToolStripMenuItem1, Me.miDelete, Me.miStandard})
        Me.cms.Name = "cms"
        Me.cms.Size = New System.Drawing.Size(228, 98)
        '
        'miSave
        '
        Me.miSave.Image = My.Resources.Resources.Save_16x
        Me.miSave.Name = "miSave"
        Me.miSave.Size = New System.Drawing.Size(227, 22)
        Me.miSave.Text = "Spaltenreihenfolge speichern"
        '
        'miLoad
        '
        Me.miLoad.Image = My.Resources.Resources.Open_16x
        Me.miLoad.Name = "miLoad"
        Me.miLoad.Size = New System.Drawing.Size(227, 22)
        Me.miLoad.Text = "Spaltenreihenfolge laden"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(224, 6)
        '
        'miDelete
        '
        Me.miDelete.Image = My.Resources.Resources.Delete_16x
        Me.miDelete.Name = "miDelete"
        Me.miDelete.Size = New System.Drawing.Size(227, 22)
        Me.miDelete.Text = "Spaltenreihenfolge löschen"
        '
        'miStandard
        '
        Me.miStandard.Name = "miStandard"
        Me.miStandard.Size = New System.Drawing.Size(227, 22)
        Me.miStandard.Text = "Spaltenreihenfolge standard"
        '
        'ConnectedGrid
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ToolStripConnected)
        Me.Controls.Add(Me.dgvConnected)
        Me.Controls.Add(Me.TabConnector)
        Me.Name = "ConnectedGrid"
        Me.Size = New System.Drawing.Size(372, 237)
        Me.TabConnector.ResumeLayout(False)
        CType(Me.dgvConnected, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cms.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents TabConnector As TabControl
    Private WithEvents tabParent As TabPage
    Private WithEvents tabChild As TabPage
    Private WithEvents tabEqual As TabPage
    Private WithEvents dgvConnected As ConnectedGrid.DpsGrid
    Private WithEvents ToolStripConnected As ToolStrip
    Friend WithEvents cms As ContextMenuStrip
    Private WithEvents miSave As ToolStripMenuItem
    Private WithEvents miLoad As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Private WithEvents miDelete As ToolStripMenuItem
    Private WithEvents miStandard As ToolStripMenuItem
End Class
