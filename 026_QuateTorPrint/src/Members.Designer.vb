<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Members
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
        Me.lblAllUsers = New System.Windows.Forms.Label
        Me.lstAllUsers = New System.Windows.Forms.ListView
        Me.colUser = New System.Windows.Forms.ColumnHeader
        Me.lstMembers = New System.Windows.Forms.ListView
        Me.colMember = New System.Windows.Forms.ColumnHeader
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.cmdDel = New System.Windows.Forms.Button
        Me.lblMembers = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblAllUsers
        '
        Me.lblAllUsers.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblAllUsers.AutoSize = True
        Me.lblAllUsers.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAllUsers.Location = New System.Drawing.Point(219, 1)
        Me.lblAllUsers.Name = "lblAllUsers"
        Me.lblAllUsers.Size = New System.Drawing.Size(88, 13)
        Me.lblAllUsers.TabIndex = 38
        Me.lblAllUsers.Text = "Alle Anwender"
        '
        'lstAllUsers
        '
        Me.lstAllUsers.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.lstAllUsers.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colUser})
        Me.lstAllUsers.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstAllUsers.HideSelection = False
        Me.lstAllUsers.Location = New System.Drawing.Point(217, 17)
        Me.lstAllUsers.Name = "lstAllUsers"
        Me.lstAllUsers.ShowGroups = False
        Me.lstAllUsers.Size = New System.Drawing.Size(142, 181)
        Me.lstAllUsers.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lstAllUsers.TabIndex = 36
        Me.lstAllUsers.UseCompatibleStateImageBehavior = False
        Me.lstAllUsers.View = System.Windows.Forms.View.Details
        '
        'colUser
        '
        Me.colUser.Text = "Anwender"
        Me.colUser.Width = 138
        '
        'lstMembers
        '
        Me.lstMembers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lstMembers.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colMember})
        Me.lstMembers.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstMembers.HideSelection = False
        Me.lstMembers.Location = New System.Drawing.Point(0, 17)
        Me.lstMembers.Name = "lstMembers"
        Me.lstMembers.ShowGroups = False
        Me.lstMembers.Size = New System.Drawing.Size(142, 181)
        Me.lstMembers.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lstMembers.TabIndex = 33
        Me.lstMembers.UseCompatibleStateImageBehavior = False
        Me.lstMembers.View = System.Windows.Forms.View.Details
        '
        'colMember
        '
        Me.colMember.Text = "Mitglied"
        Me.colMember.Width = 138
        '
        'cmdAdd
        '
        Me.cmdAdd.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdAdd.BackColor = System.Drawing.Color.Transparent
        Me.cmdAdd.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdAdd.FlatAppearance.BorderSize = 0
        Me.cmdAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAdd.Image = Global.QuateTor.Print.My.Resources.Resources.arrow_left_32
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
        Me.cmdDel.Image = Global.QuateTor.Print.My.Resources.Resources.arrow_right_32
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
        Me.lblMembers.Size = New System.Drawing.Size(62, 13)
        Me.lblMembers.TabIndex = 37
        Me.lblMembers.Text = "Mitglieder"
        '
        'Members
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblAllUsers)
        Me.Controls.Add(Me.lstAllUsers)
        Me.Controls.Add(Me.lstMembers)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.cmdDel)
        Me.Controls.Add(Me.lblMembers)
        Me.Name = "Members"
        Me.Size = New System.Drawing.Size(362, 198)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents lblMembers As System.Windows.Forms.Label
    Private WithEvents lblAllUsers As System.Windows.Forms.Label
    Private WithEvents cmdAdd As System.Windows.Forms.Button
    Private WithEvents cmdDel As System.Windows.Forms.Button
    Private WithEvents lstMembers As System.Windows.Forms.ListView
    Private WithEvents lstAllUsers As System.Windows.Forms.ListView
    Private WithEvents colMember As System.Windows.Forms.ColumnHeader
    Private WithEvents colUser As System.Windows.Forms.ColumnHeader
End Class
