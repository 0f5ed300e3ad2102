<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Members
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
        Me.lblAll = New System.Windows.Forms.Label()
        Me.lstAll = New System.Windows.Forms.ListView()
        Me.colUser = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lstSelected = New System.Windows.Forms.ListView()
        Me.colMember = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.cmdDel = New System.Windows.Forms.Button()
        Me.lblMembers = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblAll
        '
        Me.lblAll.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblAll.AutoSize = True
        Me.lblAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAll.Location = New System.Drawing.Point(219, 1)
        Me.lblAll.Name = "lblAll"
        Me.lblAll.Size = New System.Drawing.Size(28, 13)
        Me.lblAll.TabIndex = 38
        Me.lblAll.Text = "Alle"
        '
        'lstAll
        '
        Me.lstAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.lstAll.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colUser})
        Me.lstAll.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstAll.HideSelection = False
        Me.lstAll.Location = New System.Drawing.Point(217, 17)
        Me.lstAll.Name = "lstAll"
        Me.lstAll.ShowGroups = False
        Me.lstAll.Size = New System.Drawing.Size(142, 181)
        Me.lstAll.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lstAll.TabIndex = 36
        Me.lstAll.UseCompatibleStateImageBehavior = False
        Me.lstAll.View = System.Windows.Forms.View.Details
        '
        'colUser
        '
        Me.colUser.Text = "Anwender"
        Me.colUser.Width = 138
        '
        'lstSelected
        '
        Me.lstSelected.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lstSelected.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colMember})
        Me.lstSelected.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstSelected.HideSelection = False
        Me.lstSelected.Location = New System.Drawing.Point(0, 17)
        Me.lstSelected.Name = "lstSelected"
        Me.lstSelected.ShowGroups = False
        Me.lstSelected.Size = New System.Drawing.Size(142, 181)
        Me.lstSelected.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lstSelected.TabIndex = 33
        Me.lstSelected.UseCompatibleStateImageBehavior = False
        Me.lstSelected.View = System.Windows.Forms.View.Details
        '
        'cmdAdd
        '
        Me.cmdAdd.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdAdd.BackColor = System.Drawing.Color.Transparent
        Me.cmdAdd.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdAdd.FlatAppearance.BorderSize = 0
        Me.cmdAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAdd.Image = My.Resources.Resources.arrow_left_32
        Me.cmdAdd.Location = New System.Drawing.Point(162, 110)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(40, 40)
        Me.cmdAdd.TabIndex = 35
        Me.cmdAdd.UseVisualStyleBackColor = False
        '
        'cmdDel
        '
        Me.cmdDel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdDel.BackColor = System.Drawing.Color.Transparent
        Me.cmdDel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdDel.FlatAppearance.BorderSize = 0
        Me.cmdDel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdDel.Image = My.Resources.Resources.arrow_right_32
        Me.cmdDel.Location = New System.Drawing.Point(162, 64)
        Me.cmdDel.Name = "cmdDel"
        Me.cmdDel.Size = New System.Drawing.Size(40, 40)
        Me.cmdDel.TabIndex = 34
        Me.cmdDel.UseVisualStyleBackColor = False
        '
        'lblMembers
        '
        Me.lblMembers.AutoSize = True
        Me.lblMembers.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMembers.Location = New System.Drawing.Point(0, 1)
        Me.lblMembers.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.lblMembers.Name = "lblMembers"
        Me.lblMembers.Size = New System.Drawing.Size(64, 13)
        Me.lblMembers.TabIndex = 37
        Me.lblMembers.Text = "Zugehörig"
        '
        'Members
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblAll)
        Me.Controls.Add(Me.lstAll)
        Me.Controls.Add(Me.lstSelected)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.cmdDel)
        Me.Controls.Add(Me.lblMembers)
        Me.Name = "Members"
        Me.Size = New System.Drawing.Size(362, 198)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents lblMembers As System.Windows.Forms.Label
    Private WithEvents lblAll As System.Windows.Forms.Label
    Private WithEvents cmdAdd As System.Windows.Forms.Button
    Private WithEvents cmdDel As System.Windows.Forms.Button
    Private WithEvents lstSelected As System.Windows.Forms.ListView
    Private WithEvents lstAll As System.Windows.Forms.ListView
    Private WithEvents colMember As System.Windows.Forms.ColumnHeader
    Private WithEvents colUser As System.Windows.Forms.ColumnHeader
End Class
