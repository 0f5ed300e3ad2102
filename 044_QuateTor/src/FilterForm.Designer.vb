<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FilterForm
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
        components = New System.ComponentModel.Container()
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("*.sldprt")
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("*.sldasm")
        Dim ListViewItem3 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("*.slddrw")
        Dim ListViewItem4 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("*.txt")
        Dim ListViewItem5 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("*.csv")
        Dim ListViewItem6 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("*.doc")
        Dim ListViewItem7 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("*.docx")
        Dim ListViewItem8 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("*.xls")
        Dim ListViewItem9 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("*.xlsx")
        Dim ListViewItem10 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("*.pdf")
        Me.txtInput = New System.Windows.Forms.TextBox()
        Me.fraCommand = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.lblSelectionFilter = New System.Windows.Forms.Label()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.cmdDel = New System.Windows.Forms.Button()
        Me.lstSelection = New System.Windows.Forms.ListView()
        Me.colFilter = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lstFilter = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lblUsedFilter = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraCommand.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtInput
        '
        Me.txtInput.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtInput.Location = New System.Drawing.Point(12, 205)
        Me.txtInput.Name = "txtInput"
        Me.txtInput.Size = New System.Drawing.Size(143, 20)
        Me.txtInput.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.txtInput, "individueller Filter, z.B. *.xyz")
        '
        'fraCommand
        '
        Me.fraCommand.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraCommand.ColumnCount = 2
        Me.fraCommand.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.fraCommand.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.fraCommand.Controls.Add(Me.cmdOk, 0, 0)
        Me.fraCommand.Controls.Add(Me.cmdCancel, 1, 0)
        Me.fraCommand.Location = New System.Drawing.Point(223, 235)
        Me.fraCommand.Name = "fraCommand"
        Me.fraCommand.RowCount = 1
        Me.fraCommand.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.fraCommand.Size = New System.Drawing.Size(146, 29)
        Me.fraCommand.TabIndex = 5
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdOk.Location = New System.Drawing.Point(3, 3)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(67, 23)
        Me.cmdOk.TabIndex = 0
        Me.cmdOk.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(76, 3)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(67, 23)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Abbrechen"
        '
        'lblSelectionFilter
        '
        Me.lblSelectionFilter.AutoSize = True
        Me.lblSelectionFilter.Location = New System.Drawing.Point(12, 9)
        Me.lblSelectionFilter.Name = "lblSelectionFilter"
        Me.lblSelectionFilter.Size = New System.Drawing.Size(72, 13)
        Me.lblSelectionFilter.TabIndex = 27
        Me.lblSelectionFilter.Text = "Auswahl Filter"
        '
        'cmdAdd
        '
        Me.cmdAdd.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cmdAdd.BackColor = System.Drawing.Color.Transparent
        Me.cmdAdd.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdAdd.FlatAppearance.BorderSize = 0
        Me.cmdAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAdd.Image = My.Resources.Resources.arrow_right_32
        Me.cmdAdd.Location = New System.Drawing.Point(172, 61)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(40, 40)
        Me.cmdAdd.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.cmdAdd, "ausgewählte oder individueller Filter hinzufügen")
        Me.cmdAdd.UseVisualStyleBackColor = False
        '
        'cmdDel
        '
        Me.cmdDel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cmdDel.BackColor = System.Drawing.Color.Transparent
        Me.cmdDel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdDel.FlatAppearance.BorderSize = 0
        Me.cmdDel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdDel.Image = My.Resources.Resources.arrow_left_32
        Me.cmdDel.Location = New System.Drawing.Point(172, 138)
        Me.cmdDel.Name = "cmdDel"
        Me.cmdDel.Size = New System.Drawing.Size(40, 40)
        Me.cmdDel.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.cmdDel, "ausgewählte benutzte Filter entfernen")
        Me.cmdDel.UseVisualStyleBackColor = False
        '
        'lstSelection
        '
        Me.lstSelection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lstSelection.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colFilter})
        Me.lstSelection.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstSelection.HideSelection = False
        Me.lstSelection.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2, ListViewItem3, ListViewItem4, ListViewItem5, ListViewItem6, ListViewItem7, ListViewItem8, ListViewItem9, ListViewItem10})
        Me.lstSelection.Location = New System.Drawing.Point(12, 25)
        Me.lstSelection.Name = "lstSelection"
        Me.lstSelection.ShowGroups = False
        Me.lstSelection.Size = New System.Drawing.Size(143, 173)
        Me.lstSelection.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.lstSelection, "vorbelegte Filter zur Benutzung")
        Me.lstSelection.UseCompatibleStateImageBehavior = False
        Me.lstSelection.View = System.Windows.Forms.View.List
        '
        'lstFilter
        '
        Me.lstFilter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lstFilter.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lstFilter.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstFilter.HideSelection = False
        Me.lstFilter.Location = New System.Drawing.Point(226, 25)
        Me.lstFilter.Name = "lstFilter"
        Me.lstFilter.ShowGroups = False
        Me.lstFilter.Size = New System.Drawing.Size(143, 199)
        Me.lstFilter.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.lstFilter, "Liste mit Filtern, die angewendet werden sollen")
        Me.lstFilter.UseCompatibleStateImageBehavior = False
        Me.lstFilter.View = System.Windows.Forms.View.List
        '
        'lblUsedFilter
        '
        Me.lblUsedFilter.AutoSize = True
        Me.lblUsedFilter.Location = New System.Drawing.Point(223, 9)
        Me.lblUsedFilter.Name = "lblUsedFilter"
        Me.lblUsedFilter.Size = New System.Drawing.Size(73, 13)
        Me.lblUsedFilter.TabIndex = 32
        Me.lblUsedFilter.Text = "benutzte Filter"
        '
        'FilterForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(381, 276)
        Me.Controls.Add(Me.lblUsedFilter)
        Me.Controls.Add(Me.lstFilter)
        Me.Controls.Add(Me.lstSelection)
        Me.Controls.Add(Me.cmdDel)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.lblSelectionFilter)
        Me.Controls.Add(Me.fraCommand)
        Me.Controls.Add(Me.txtInput)
        Me.MaximumSize = New System.Drawing.Size(397, 99999)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(397, 314)
        Me.Name = "FilterForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Suchfilter"
        Me.fraCommand.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtInput As TextBox
    Private WithEvents fraCommand As TableLayoutPanel
    Private WithEvents cmdOk As Button
    Private WithEvents cmdCancel As Button
    Friend WithEvents lblSelectionFilter As Label
    Friend WithEvents cmdAdd As Button
    Friend WithEvents cmdDel As Button
    Friend WithEvents lstSelection As ListView
    Friend WithEvents colFilter As ColumnHeader
    Friend WithEvents lstFilter As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents lblUsedFilter As Label
    Friend WithEvents ToolTip1 As ToolTip
End Class
