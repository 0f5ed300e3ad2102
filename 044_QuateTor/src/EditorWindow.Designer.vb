<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditorWindow
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Me.syntaxEditor = New Telerik.WinControls.UI.RadSyntaxEditor()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.miFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.miExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.miOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.miSaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.miEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.miFindReplace = New System.Windows.Forms.ToolStripMenuItem()
        Me.miInsertVariable = New System.Windows.Forms.ToolStripMenuItem()
        Me.TableLayoutPanelButtons = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        CType(Me.syntaxEditor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.TableLayoutPanelButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'syntaxEditor
        '
        Me.syntaxEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.syntaxEditor.Location = New System.Drawing.Point(3, 27)
        Me.syntaxEditor.Name = "syntaxEditor"
        Me.syntaxEditor.Size = New System.Drawing.Size(778, 481)
        Me.syntaxEditor.TabIndex = 0
        Me.syntaxEditor.ThemeName = "Fluent"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.MenuStrip1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.syntaxEditor, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanelButtons, 0, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(784, 561)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miFile, Me.miEdit})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(784, 24)
        Me.MenuStrip1.TabIndex = 3
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'miFile
        '
        Me.miFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miExit, Me.miOpen, Me.miSaveAs})
        Me.miFile.Name = "miFile"
        Me.miFile.Size = New System.Drawing.Size(46, 20)
        Me.miFile.Text = "Datei"
        '
        'miExit
        '
        Me.miExit.Image = My.Resources.Resources.Exit_16x
        Me.miExit.Name = "miExit"
        Me.miExit.Size = New System.Drawing.Size(166, 22)
        Me.miExit.Text = "Beenden"
        '
        'miOpen
        '
        Me.miOpen.Image = My.Resources.Resources.Open_16x
        Me.miOpen.Name = "miOpen"
        Me.miOpen.Size = New System.Drawing.Size(166, 22)
        Me.miOpen.Text = "Öffnen"
        '
        'miSaveAs
        '
        Me.miSaveAs.Image = My.Resources.Resources.SaveAs_16x
        Me.miSaveAs.Name = "miSaveAs"
        Me.miSaveAs.Size = New System.Drawing.Size(166, 22)
        Me.miSaveAs.Text = "Speichern unter..."
        '
        'miEdit
        '
        Me.miEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miFindReplace, Me.miInsertVariable})
        Me.miEdit.Name = "miEdit"
        Me.miEdit.Size = New System.Drawing.Size(75, 20)
        Me.miEdit.Text = "Bearbeiten"
        '
        'miFindReplace
        '
        Me.miFindReplace.Image = My.Resources.Resources.Search_16x
        Me.miFindReplace.Name = "miFindReplace"
        Me.miFindReplace.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.miFindReplace.Size = New System.Drawing.Size(232, 22)
        Me.miFindReplace.Text = "Suchen und Ersetzen"
        '
        'miInsertVariable
        '
        Me.miInsertVariable.Image = My.Resources.Resources.Variable_16x
        Me.miInsertVariable.Name = "miInsertVariable"
        Me.miInsertVariable.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Space), System.Windows.Forms.Keys)
        Me.miInsertVariable.Size = New System.Drawing.Size(232, 22)
        Me.miInsertVariable.Text = "Variable einfügen"
        '
        'TableLayoutPanelButtons
        '
        Me.TableLayoutPanelButtons.ColumnCount = 3
        Me.TableLayoutPanelButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanelButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanelButtons.Controls.Add(Me.cmdCancel, 2, 0)
        Me.TableLayoutPanelButtons.Controls.Add(Me.cmdOk, 1, 0)
        Me.TableLayoutPanelButtons.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanelButtons.Location = New System.Drawing.Point(3, 514)
        Me.TableLayoutPanelButtons.Name = "TableLayoutPanelButtons"
        Me.TableLayoutPanelButtons.RowCount = 1
        Me.TableLayoutPanelButtons.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelButtons.Size = New System.Drawing.Size(778, 44)
        Me.TableLayoutPanelButtons.TabIndex = 1
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(668, 10)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(10)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 0
        Me.cmdCancel.Text = "Abbruch"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(548, 10)
        Me.cmdOk.Margin = New System.Windows.Forms.Padding(10)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(100, 24)
        Me.cmdOk.TabIndex = 1
        Me.cmdOk.Text = "OK"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'EditorWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.MinimumSize = New System.Drawing.Size(400, 200)
        Me.Name = "EditorWindow"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "EditorForm"
        CType(Me.syntaxEditor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.TableLayoutPanelButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents syntaxEditor As Telerik.WinControls.UI.RadSyntaxEditor
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents TableLayoutPanelButtons As TableLayoutPanel
    Friend WithEvents cmdCancel As Button
    Friend WithEvents cmdOk As Button
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents miFile As ToolStripMenuItem
    Friend WithEvents miExit As ToolStripMenuItem
    Friend WithEvents miEdit As ToolStripMenuItem
    Friend WithEvents miFindReplace As ToolStripMenuItem
    Private WithEvents miInsertVariable As ToolStripMenuItem
    Friend WithEvents miOpen As ToolStripMenuItem
    Friend WithEvents miSaveAs As ToolStripMenuItem
End Class
