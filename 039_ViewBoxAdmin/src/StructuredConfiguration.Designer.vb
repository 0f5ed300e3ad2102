<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StructuredConfiguration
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
        Me.components = New System.ComponentModel.Container()
        Me.lblCaption = New System.Windows.Forms.Label()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tsbAddClass = New System.Windows.Forms.ToolStripButton()
        Me.tsbDeleteClass = New System.Windows.Forms.ToolStripButton()
        Me.DgvClasses1 = New System.Windows.Forms.DataGridView()
        Me.ContextMenuStripStructure = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmsSelectField = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsDeleteField = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmsDeleteColumn = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmsAddClass = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsDeleteClass = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.DgvClasses1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStripStructure.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblCaption
        '
        Me.lblCaption.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCaption.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCaption.Location = New System.Drawing.Point(0, 0)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Size = New System.Drawing.Size(269, 24)
        Me.lblCaption.TabIndex = 8
        Me.lblCaption.Text = "Spalten konfigurieren"
        Me.lblCaption.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ToolStrip1.BackColor = System.Drawing.Color.Transparent
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbAddClass, Me.tsbDeleteClass})
        Me.ToolStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ToolStrip1.Location = New System.Drawing.Point(240, 27)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(24, 57)
        Me.ToolStrip1.TabIndex = 7
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tsbAddClass
        '
        Me.tsbAddClass.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbAddClass.Image = My.Resources.Resources.add_16x
        Me.tsbAddClass.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAddClass.Name = "tsbAddClass"
        Me.tsbAddClass.Size = New System.Drawing.Size(22, 20)
        Me.tsbAddClass.Text = "Neue Klasse"
        '
        'tsbDeleteClass
        '
        Me.tsbDeleteClass.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbDeleteClass.Image = My.Resources.Resources.Delete_16x
        Me.tsbDeleteClass.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbDeleteClass.Name = "tsbDeleteClass"
        Me.tsbDeleteClass.Size = New System.Drawing.Size(22, 20)
        Me.tsbDeleteClass.Text = "Klasse Löschen"
        '
        'DgvClasses1
        '
        Me.DgvClasses1.AllowDrop = True
        Me.DgvClasses1.AllowUserToOrderColumns = True
        Me.DgvClasses1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DgvClasses1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DgvClasses1.Location = New System.Drawing.Point(0, 27)
        Me.DgvClasses1.MultiSelect = False
        Me.DgvClasses1.Name = "DgvClasses1"
        Me.DgvClasses1.Size = New System.Drawing.Size(234, 366)
        Me.DgvClasses1.TabIndex = 6
        Me.DgvClasses1.VirtualMode = True
        '
        'ContextMenuStripStructure
        '
        Me.ContextMenuStripStructure.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmsSelectField, Me.cmsDeleteField, Me.ToolStripSeparator2, Me.cmsDeleteColumn, Me.ToolStripSeparator1, Me.cmsAddClass, Me.cmsDeleteClass})
        Me.ContextMenuStripStructure.Name = "ContextMenuStripActions"
        Me.ContextMenuStripStructure.Size = New System.Drawing.Size(181, 148)
        '
        'cmsSelectField
        '
        Me.cmsSelectField.Image = My.Resources.Resources.Columns_16x
        Me.cmsSelectField.Name = "cmsSelectField"
        Me.cmsSelectField.Size = New System.Drawing.Size(180, 22)
        Me.cmsSelectField.Text = "Feld auswählen"
        '
        'cmsDeleteField
        '
        Me.cmsDeleteField.Image = My.Resources.Resources.Delete_16x
        Me.cmsDeleteField.Name = "cmsDeleteField"
        Me.cmsDeleteField.Size = New System.Drawing.Size(180, 22)
        Me.cmsDeleteField.Text = "Lösche Feld"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(177, 6)
        '
        'cmsDeleteColumn
        '
        Me.cmsDeleteColumn.Image = My.Resources.Resources.Delete_16x
        Me.cmsDeleteColumn.Name = "cmsDeleteColumn"
        Me.cmsDeleteColumn.Size = New System.Drawing.Size(180, 22)
        Me.cmsDeleteColumn.Text = "Lösche Spalte"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(177, 6)
        '
        'cmsAddClass
        '
        Me.cmsAddClass.Image = My.Resources.Resources.add_16x
        Me.cmsAddClass.Name = "cmsAddClass"
        Me.cmsAddClass.Size = New System.Drawing.Size(180, 22)
        Me.cmsAddClass.Text = "Klasse hinzufügen"
        '
        'cmsDeleteClass
        '
        Me.cmsDeleteClass.Image = My.Resources.Resources.Delete_16x
        Me.cmsDeleteClass.Name = "cmsDeleteClass"
        Me.cmsDeleteClass.Size = New System.Drawing.Size(180, 22)
        Me.cmsDeleteClass.Text = "Lösche Klasse"
        '
        'StructuredConfiguration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblCaption)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.DgvClasses1)
        Me.Name = "StructuredConfiguration"
        Me.Size = New System.Drawing.Size(269, 393)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.DgvClasses1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStripStructure.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DgvClasses1 As System.Windows.Forms.DataGridView
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbAddClass As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbDeleteClass As System.Windows.Forms.ToolStripButton
    Private WithEvents cmsDeleteColumn As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents lblCaption As System.Windows.Forms.Label
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents cmsDeleteClass As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents cmsAddClass As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ContextMenuStripStructure As System.Windows.Forms.ContextMenuStrip
    Private WithEvents cmsSelectField As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmsDeleteField As System.Windows.Forms.ToolStripMenuItem

End Class
