<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AliasSetsEditor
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AliasSetsEditor))
        Me.TableLayoutPanelDialog = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanelButtons = New System.Windows.Forms.TableLayoutPanel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.activeWorkbook = New SpreadsheetGear.Windows.Forms.WorkbookView()
        Me.cmsAliasSet = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmiCut = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiPasteSpecial = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmiInsertCells = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiDeleteCells = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiClearContens = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmiGoTo = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiFindAndReplace = New System.Windows.Forms.ToolStripMenuItem()
        Me.TableLayoutPanelDialog.SuspendLayout()
        Me.TableLayoutPanelButtons.SuspendLayout()
        Me.cmsAliasSet.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanelDialog
        '
        Me.TableLayoutPanelDialog.ColumnCount = 1
        Me.TableLayoutPanelDialog.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelDialog.Controls.Add(Me.TableLayoutPanelButtons, 0, 1)
        Me.TableLayoutPanelDialog.Controls.Add(Me.activeWorkbook, 0, 0)
        Me.TableLayoutPanelDialog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanelDialog.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanelDialog.Name = "TableLayoutPanelDialog"
        Me.TableLayoutPanelDialog.RowCount = 3
        Me.TableLayoutPanelDialog.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelDialog.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanelDialog.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanelDialog.Size = New System.Drawing.Size(664, 481)
        Me.TableLayoutPanelDialog.TabIndex = 1
        '
        'TableLayoutPanelButtons
        '
        Me.TableLayoutPanelButtons.ColumnCount = 2
        Me.TableLayoutPanelButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanelButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanelButtons.Controls.Add(Me.Button1, 0, 0)
        Me.TableLayoutPanelButtons.Controls.Add(Me.Button2, 1, 0)
        Me.TableLayoutPanelButtons.Dock = System.Windows.Forms.DockStyle.Right
        Me.TableLayoutPanelButtons.Location = New System.Drawing.Point(515, 424)
        Me.TableLayoutPanelButtons.Name = "TableLayoutPanelButtons"
        Me.TableLayoutPanelButtons.RowCount = 1
        Me.TableLayoutPanelButtons.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanelButtons.Size = New System.Drawing.Size(146, 34)
        Me.TableLayoutPanelButtons.TabIndex = 1
        '
        'Button1
        '
        Me.Button1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Button1.Location = New System.Drawing.Point(3, 5)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(67, 23)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Button 1"
        '
        'Button2
        '
        Me.Button2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button2.Location = New System.Drawing.Point(76, 5)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(67, 23)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "Button 2"
        '
        'activeWorkbook
        '
        Me.activeWorkbook.AllowChartExplorer = False
        Me.activeWorkbook.Dock = System.Windows.Forms.DockStyle.Fill
        Me.activeWorkbook.FormulaBar = Nothing
        Me.activeWorkbook.Location = New System.Drawing.Point(3, 3)
        Me.activeWorkbook.Name = "activeWorkbook"
        Me.activeWorkbook.Size = New System.Drawing.Size(658, 415)
        Me.activeWorkbook.TabIndex = 0
        Me.activeWorkbook.WorkbookSetState = resources.GetString("activeWorkbook.WorkbookSetState")
        '
        'cmsAliasSet
        '
        Me.cmsAliasSet.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiCut, Me.tsmiCopy, Me.tsmiPaste, Me.tsmiPasteSpecial, Me.ToolStripSeparator1, Me.tsmiInsertCells, Me.tsmiDeleteCells, Me.tsmiClearContens, Me.ToolStripSeparator2, Me.tsmiGoTo, Me.tsmiFindAndReplace})
        Me.cmsAliasSet.Name = "cmsAliasSet"
        Me.cmsAliasSet.Size = New System.Drawing.Size(193, 214)
        '
        'tsmiCut
        '
        Me.tsmiCut.Image = CType(resources.GetObject("tsmiCut.Image"), System.Drawing.Image)
        Me.tsmiCut.Name = "tsmiCut"
        Me.tsmiCut.Size = New System.Drawing.Size(192, 22)
        Me.tsmiCut.Text = "Ausschneiden"
        '
        'tsmiCopy
        '
        Me.tsmiCopy.Image = CType(resources.GetObject("tsmiCopy.Image"), System.Drawing.Image)
        Me.tsmiCopy.Name = "tsmiCopy"
        Me.tsmiCopy.Size = New System.Drawing.Size(192, 22)
        Me.tsmiCopy.Text = "Kopieren"
        '
        'tsmiPaste
        '
        Me.tsmiPaste.Image = CType(resources.GetObject("tsmiPaste.Image"), System.Drawing.Image)
        Me.tsmiPaste.Name = "tsmiPaste"
        Me.tsmiPaste.Size = New System.Drawing.Size(192, 22)
        Me.tsmiPaste.Text = "Einfügen"
        '
        'tsmiPasteSpecial
        '
        Me.tsmiPasteSpecial.Name = "tsmiPasteSpecial"
        Me.tsmiPasteSpecial.Size = New System.Drawing.Size(192, 22)
        Me.tsmiPasteSpecial.Text = "Einfügen speziell"
        Me.tsmiPasteSpecial.Visible = False
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(189, 6)
        '
        'tsmiInsertCells
        '
        Me.tsmiInsertCells.Name = "tsmiInsertCells"
        Me.tsmiInsertCells.Size = New System.Drawing.Size(192, 22)
        Me.tsmiInsertCells.Text = "Zellen einfügen..."
        Me.tsmiInsertCells.Visible = False
        '
        'tsmiDeleteCells
        '
        Me.tsmiDeleteCells.Name = "tsmiDeleteCells"
        Me.tsmiDeleteCells.Size = New System.Drawing.Size(192, 22)
        Me.tsmiDeleteCells.Text = "Zellen löschen..."
        Me.tsmiDeleteCells.Visible = False
        '
        'tsmiClearContens
        '
        Me.tsmiClearContens.Name = "tsmiClearContens"
        Me.tsmiClearContens.Size = New System.Drawing.Size(192, 22)
        Me.tsmiClearContens.Text = "Inhalte leeren"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(189, 6)
        Me.ToolStripSeparator2.Visible = False
        '
        'tsmiGoTo
        '
        Me.tsmiGoTo.Name = "tsmiGoTo"
        Me.tsmiGoTo.Size = New System.Drawing.Size(192, 22)
        Me.tsmiGoTo.Text = "Gehe zu..."
        Me.tsmiGoTo.Visible = False
        '
        'tsmiFindAndReplace
        '
        Me.tsmiFindAndReplace.Name = "tsmiFindAndReplace"
        Me.tsmiFindAndReplace.Size = New System.Drawing.Size(192, 22)
        Me.tsmiFindAndReplace.Text = "Suchen und Ersetzen..."
        Me.tsmiFindAndReplace.Visible = False
        '
        'AliasSetsEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(664, 481)
        Me.Controls.Add(Me.TableLayoutPanelDialog)
        Me.MinimizeBox = False
        Me.Name = "AliasSetsEditor"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Aliasnamen Sets"
        Me.TableLayoutPanelDialog.ResumeLayout(False)
        Me.TableLayoutPanelButtons.ResumeLayout(False)
        Me.cmsAliasSet.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents TableLayoutPanelDialog As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanelButtons As System.Windows.Forms.TableLayoutPanel
    Private WithEvents activeWorkbook As SpreadsheetGear.Windows.Forms.WorkbookView
    Private WithEvents Button2 As System.Windows.Forms.Button
    Private WithEvents Button1 As System.Windows.Forms.Button
    Private WithEvents tsmiCut As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tsmiCopy As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tsmiPaste As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tsmiPasteSpecial As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tsmiInsertCells As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tsmiDeleteCells As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tsmiClearContens As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tsmiGoTo As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tsmiFindAndReplace As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents cmsAliasSet As System.Windows.Forms.ContextMenuStrip
    Private WithEvents ToolStripSeparator1 As ToolStripSeparator
    Private WithEvents ToolStripSeparator2 As ToolStripSeparator
End Class
