<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormLicense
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.dgvLicense = New System.Windows.Forms.DataGridView()
        Me.colAssembly = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colLicense = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRegisterOnline = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.dgvLicense, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(334, 270)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Abbrechen"
        '
        'dgvLicense
        '
        Me.dgvLicense.AllowUserToAddRows = False
        Me.dgvLicense.AllowUserToDeleteRows = False
        Me.dgvLicense.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvLicense.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvLicense.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvLicense.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colAssembly, Me.colLicense, Me.colRegisterOnline})
        Me.dgvLicense.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvLicense.Location = New System.Drawing.Point(12, 12)
        Me.dgvLicense.MultiSelect = False
        Me.dgvLicense.Name = "dgvLicense"
        Me.dgvLicense.Size = New System.Drawing.Size(468, 252)
        Me.dgvLicense.TabIndex = 0
        '
        'colAssembly
        '
        Me.colAssembly.DataPropertyName = "Assembly"
        Me.colAssembly.HeaderText = "FormLicense_colAssembly"
        Me.colAssembly.Name = "colAssembly"
        Me.colAssembly.ReadOnly = True
        Me.colAssembly.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colLicense
        '
        Me.colLicense.DataPropertyName = "License"
        Me.colLicense.HeaderText = "FormLicense_colLicense"
        Me.colLicense.Name = "colLicense"
        Me.colLicense.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colRegisterOnline
        '
        Me.colRegisterOnline.HeaderText = "FormLicense_colRegisterOnline"
        Me.colRegisterOnline.Name = "colRegisterOnline"
        Me.colRegisterOnline.ReadOnly = True
        Me.colRegisterOnline.Text = "FormLicense_colRegisterOnline_btn"
        Me.colRegisterOnline.UseColumnTextForButtonValue = True
        '
        'FormLicense
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(492, 311)
        Me.Controls.Add(Me.dgvLicense)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormLicense"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "FormLicense_Title"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.dgvLicense, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents TableLayoutPanel1 As TableLayoutPanel
    Private WithEvents OK_Button As Button
    Private WithEvents Cancel_Button As Button
    Private WithEvents dgvLicense As DataGridView
    Friend WithEvents colAssembly As DataGridViewTextBoxColumn
    Friend WithEvents colLicense As DataGridViewTextBoxColumn
    Friend WithEvents colRegisterOnline As DataGridViewButtonColumn
End Class
