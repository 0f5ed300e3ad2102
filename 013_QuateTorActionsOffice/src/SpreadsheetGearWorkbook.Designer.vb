<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SpreadsheetGearWorkbook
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SpreadsheetGearWorkbook))
        Me.TableLayoutPanelDialog = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanelButtons = New System.Windows.Forms.TableLayoutPanel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.activeWorkbook = New SpreadsheetGear.Windows.Forms.WorkbookView()
        Me.cmsExcel = New System.Windows.Forms.ContextMenuStrip(Me.components)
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
        Me.cmsExcel.SuspendLayout()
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
        Me.TableLayoutPanelDialog.RowCount = 2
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
        Me.TableLayoutPanelButtons.Location = New System.Drawing.Point(515, 444)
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
        Me.Button2.Location = New System.Drawing.Point(76, 5)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(67, 23)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "Button 2"
        '
        'activeWorkbook
        '
        Me.activeWorkbook.AllowChartExplorer = False
        Me.activeWorkbook.Dock = System.Windows.Forms.DockStyle.Fill
        Me.activeWorkbook.FormulaBar = Nothing
        Me.activeWorkbook.Location = New System.Drawing.Point(3, 3)
        Me.activeWorkbook.Name = "activeWorkbook"
        Me.activeWorkbook.Size = New System.Drawing.Size(658, 435)
        Me.activeWorkbook.TabIndex = 0
        Me.activeWorkbook.WorkbookSetState = resources.GetString("activeWorkbook.WorkbookSetState")
        '
        'cmsExcel
        '
        Me.cmsExcel.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.cmsExcel.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiCut, Me.tsmiCopy, Me.tsmiPaste, Me.tsmiPasteSpecial, Me.ToolStripSeparator1, Me.tsmiInsertCells, Me.tsmiDeleteCells, Me.tsmiClearContens, Me.ToolStripSeparator2, Me.tsmiGoTo, Me.tsmiFindAndReplace})
        Me.cmsExcel.Name = "cmsAliasSet"
        Me.cmsExcel.Size = New System.Drawing.Size(201, 286)
        '
        'tsmiCut
        '
        Me.tsmiCut.Image = CType(resources.GetObject("tsmiCut.Image"), System.Drawing.Image)
        Me.tsmiCut.Name = "tsmiCut"
        Me.tsmiCut.Size = New System.Drawing.Size(200, 30)
        Me.tsmiCut.Text = "Ausschneiden"
        '
        'tsmiCopy
        '
        Me.tsmiCopy.Image = CType(resources.GetObject("tsmiCopy.Image"), System.Drawing.Image)
        Me.tsmiCopy.Name = "tsmiCopy"
        Me.tsmiCopy.Size = New System.Drawing.Size(200, 30)
        Me.tsmiCopy.Text = "Kopieren"
        '
        'tsmiPaste
        '
        Me.tsmiPaste.Image = CType(resources.GetObject("tsmiPaste.Image"), System.Drawing.Image)
        Me.tsmiPaste.Name = "tsmiPaste"
        Me.tsmiPaste.Size = New System.Drawing.Size(200, 30)
        Me.tsmiPaste.Text = "Einfügen"
        '
        'tsmiPasteSpecial
        '
        Me.tsmiPasteSpecial.Name = "tsmiPasteSpecial"
        Me.tsmiPasteSpecial.Size = New System.Drawing.Size(200, 30)
        Me.tsmiPasteSpecial.Text = "Einfügen speziell"
        Me.tsmiPasteSpecial.Visible = False
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(197, 6)
        '
        'tsmiInsertCells
        '
        Me.tsmiInsertCells.Name = "tsmiInsertCells"
        Me.tsmiInsertCells.Size = New System.Drawing.Size(200, 30)
        Me.tsmiInsertCells.Text = "Zellen einfügen..."
        '
        'tsmiDeleteCells
        '
        Me.tsmiDeleteCells.Name = "tsmiDeleteCells"
        Me.tsmiDeleteCells.Size = New System.Drawing.Size(200, 30)
        Me.tsmiDeleteCells.Text = "Zellen löschen..."
        '
        'tsmiClearContens
        '
        Me.tsmiClearContens.Name = "tsmiClearContens"
        Me.tsmiClearContens.Size = New System.Drawing.Size(200, 30)
        Me.tsmiClearContens.Text = "Inhalte leeren"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(197, 6)
        Me.ToolStripSeparator2.Visible = False
        '
        'tsmiGoTo
        '
        Me.tsmiGoTo.Name = "tsmiGoTo"
        Me.tsmiGoTo.Size = New System.Drawing.Size(200, 30)
        Me.tsmiGoTo.Text = "Gehe zu..."
        Me.tsmiGoTo.Visible = False
        '
        'tsmiFindAndReplace
        '
        Me.tsmiFindAndReplace.Name = "tsmiFindAndReplace"
        Me.tsmiFindAndReplace.Size = New System.Drawing.Size(200, 30)
        Me.tsmiFindAndReplace.Text = "Suchen und Ersetzen..."
        Me.tsmiFindAndReplace.Visible = False
        '
        'SpreadsheetGearWorkbook
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(664, 481)
        Me.Controls.Add(Me.TableLayoutPanelDialog)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "SpreadsheetGearWorkbook"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Excel"
        Me.TableLayoutPanelDialog.ResumeLayout(False)
        Me.TableLayoutPanelButtons.ResumeLayout(False)
        Me.cmsExcel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents TableLayoutPanelDialog As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanelButtons As System.Windows.Forms.TableLayoutPanel
    Private WithEvents activeWorkbook As SpreadsheetGear.Windows.Forms.WorkbookView
    Private WithEvents Button2 As System.Windows.Forms.Button
    Private WithEvents Button1 As System.Windows.Forms.Button
    Private WithEvents cmsExcel As ContextMenuStrip
    Private WithEvents tsmiCut As ToolStripMenuItem
    Private WithEvents tsmiCopy As ToolStripMenuItem
    Private WithEvents tsmiPaste As ToolStripMenuItem
    Private WithEvents tsmiPasteSpecial As ToolStripMenuItem
    Private WithEvents ToolStripSeparator1 As ToolStripSeparator
    Private WithEvents tsmiInsertCells As ToolStripMenuItem
    Private WithEvents tsmiDeleteCells As ToolStripMenuItem
    Private WithEvents tsmiClearContens As ToolStripMenuItem
    Private WithEvents ToolStripSeparator2 As ToolStripSeparator
    Private WithEvents tsmiGoTo As ToolStripMenuItem
    Private WithEvents tsmiFindAndReplace As ToolStripMenuItem
End Class
