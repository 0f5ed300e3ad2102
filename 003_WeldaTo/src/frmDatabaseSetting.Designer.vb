<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDatabaseSetting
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
        Me.txtSQLServer = New System.Windows.Forms.TextBox()
        Me.lblSQLServer = New System.Windows.Forms.Label()
        Me.txtLoginname = New System.Windows.Forms.TextBox()
        Me.lblSQLLoginname = New System.Windows.Forms.Label()
        Me.txtSQLPassword = New System.Windows.Forms.TextBox()
        Me.lblSQLPassword = New System.Windows.Forms.Label()
        Me.cboDatabase = New System.Windows.Forms.ComboBox()
        Me.lblSQLDatabase = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdTest = New System.Windows.Forms.Button()
        Me.txtDBSettingName = New System.Windows.Forms.TextBox()
        Me.lblName = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtSQLServer
        '
        Me.txtSQLServer.Location = New System.Drawing.Point(155, 39)
        Me.txtSQLServer.Name = "txtSQLServer"
        Me.txtSQLServer.Size = New System.Drawing.Size(242, 20)
        Me.txtSQLServer.TabIndex = 1
        '
        'lblSQLServer
        '
        Me.lblSQLServer.AutoSize = True
        Me.lblSQLServer.Location = New System.Drawing.Point(12, 42)
        Me.lblSQLServer.Name = "lblSQLServer"
        Me.lblSQLServer.Size = New System.Drawing.Size(70, 13)
        Me.lblSQLServer.TabIndex = 1
        Me.lblSQLServer.Text = "[Servername]"
        '
        'txtLoginname
        '
        Me.txtLoginname.Location = New System.Drawing.Point(155, 65)
        Me.txtLoginname.Name = "txtLoginname"
        Me.txtLoginname.Size = New System.Drawing.Size(242, 20)
        Me.txtLoginname.TabIndex = 2
        '
        'lblSQLLoginname
        '
        Me.lblSQLLoginname.AutoSize = True
        Me.lblSQLLoginname.Location = New System.Drawing.Point(12, 68)
        Me.lblSQLLoginname.Name = "lblSQLLoginname"
        Me.lblSQLLoginname.Size = New System.Drawing.Size(65, 13)
        Me.lblSQLLoginname.TabIndex = 3
        Me.lblSQLLoginname.Text = "[Loginname]"
        '
        'txtSQLPassword
        '
        Me.txtSQLPassword.Location = New System.Drawing.Point(155, 91)
        Me.txtSQLPassword.Name = "txtSQLPassword"
        Me.txtSQLPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtSQLPassword.Size = New System.Drawing.Size(242, 20)
        Me.txtSQLPassword.TabIndex = 3
        '
        'lblSQLPassword
        '
        Me.lblSQLPassword.AutoSize = True
        Me.lblSQLPassword.Location = New System.Drawing.Point(12, 94)
        Me.lblSQLPassword.Name = "lblSQLPassword"
        Me.lblSQLPassword.Size = New System.Drawing.Size(59, 13)
        Me.lblSQLPassword.TabIndex = 5
        Me.lblSQLPassword.Text = "[Password]"
        '
        'cboDatabase
        '
        Me.cboDatabase.FormattingEnabled = True
        Me.cboDatabase.Location = New System.Drawing.Point(155, 117)
        Me.cboDatabase.Name = "cboDatabase"
        Me.cboDatabase.Size = New System.Drawing.Size(242, 21)
        Me.cboDatabase.TabIndex = 4
        '
        'lblSQLDatabase
        '
        Me.lblSQLDatabase.AutoSize = True
        Me.lblSQLDatabase.Location = New System.Drawing.Point(12, 120)
        Me.lblSQLDatabase.Name = "lblSQLDatabase"
        Me.lblSQLDatabase.Size = New System.Drawing.Size(59, 13)
        Me.lblSQLDatabase.TabIndex = 7
        Me.lblSQLDatabase.Text = "[Database]"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(248, 182)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(149, 28)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "[Abbrechen]"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(15, 182)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(145, 28)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "[Ok]"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdTest
        '
        Me.cmdTest.Location = New System.Drawing.Point(248, 148)
        Me.cmdTest.Name = "cmdTest"
        Me.cmdTest.Size = New System.Drawing.Size(149, 28)
        Me.cmdTest.TabIndex = 5
        Me.cmdTest.Text = "[Test]"
        Me.cmdTest.UseVisualStyleBackColor = True
        '
        'txtDBSettingName
        '
        Me.txtDBSettingName.Location = New System.Drawing.Point(155, 12)
        Me.txtDBSettingName.Name = "txtDBSettingName"
        Me.txtDBSettingName.Size = New System.Drawing.Size(242, 20)
        Me.txtDBSettingName.TabIndex = 0
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(12, 15)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(41, 13)
        Me.lblName.TabIndex = 12
        Me.lblName.Text = "[Name]"
        '
        'frmDatabaseSetting
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(411, 220)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.txtDBSettingName)
        Me.Controls.Add(Me.cmdTest)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.lblSQLDatabase)
        Me.Controls.Add(Me.cboDatabase)
        Me.Controls.Add(Me.lblSQLPassword)
        Me.Controls.Add(Me.txtSQLPassword)
        Me.Controls.Add(Me.lblSQLLoginname)
        Me.Controls.Add(Me.txtLoginname)
        Me.Controls.Add(Me.lblSQLServer)
        Me.Controls.Add(Me.txtSQLServer)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximumSize = New System.Drawing.Size(427, 259)
        Me.MinimumSize = New System.Drawing.Size(427, 259)
        Me.Name = "frmDatabaseSetting"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmDatabaseSetting"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtSQLServer As System.Windows.Forms.TextBox
    Friend WithEvents lblSQLServer As System.Windows.Forms.Label
    Friend WithEvents txtLoginname As System.Windows.Forms.TextBox
    Friend WithEvents lblSQLLoginname As System.Windows.Forms.Label
    Friend WithEvents txtSQLPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblSQLPassword As System.Windows.Forms.Label
    Friend WithEvents cboDatabase As System.Windows.Forms.ComboBox
    Friend WithEvents lblSQLDatabase As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdTest As System.Windows.Forms.Button
    Friend WithEvents txtDBSettingName As System.Windows.Forms.TextBox
    Friend WithEvents lblName As System.Windows.Forms.Label
End Class
