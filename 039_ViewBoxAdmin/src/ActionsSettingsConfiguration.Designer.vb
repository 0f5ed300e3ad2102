<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ActionsSettingsConfiguration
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
        Me.trbWidth = New System.Windows.Forms.TrackBar()
        Me.trbHeight = New System.Windows.Forms.TrackBar()
        Me.picPreview = New System.Windows.Forms.PictureBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblWidth = New System.Windows.Forms.Label()
        Me.lblHeight = New System.Windows.Forms.Label()
        Me.lblCaption = New System.Windows.Forms.Label()
        CType(Me.trbWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trbHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'trbWidth
        '
        Me.trbWidth.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.trbWidth.LargeChange = 8
        Me.trbWidth.Location = New System.Drawing.Point(32, 139)
        Me.trbWidth.Maximum = 64
        Me.trbWidth.Minimum = 8
        Me.trbWidth.Name = "trbWidth"
        Me.trbWidth.Size = New System.Drawing.Size(100, 45)
        Me.trbWidth.TabIndex = 0
        Me.trbWidth.Value = 20
        '
        'trbHeight
        '
        Me.trbHeight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.trbHeight.LargeChange = 8
        Me.trbHeight.Location = New System.Drawing.Point(0, 27)
        Me.trbHeight.Maximum = 64
        Me.trbHeight.Minimum = 8
        Me.trbHeight.Name = "trbHeight"
        Me.trbHeight.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.trbHeight.Size = New System.Drawing.Size(45, 100)
        Me.trbHeight.TabIndex = 1
        Me.trbHeight.Value = 20
        '
        'picPreview
        '
        Me.picPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picPreview.Image = My.Resources.Resources.Buttons_16x
        Me.picPreview.Location = New System.Drawing.Point(40, 36)
        Me.picPreview.Name = "picPreview"
        Me.picPreview.Size = New System.Drawing.Size(20, 20)
        Me.picPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picPreview.TabIndex = 2
        Me.picPreview.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.picPreview)
        Me.Panel1.Location = New System.Drawing.Point(32, 27)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(100, 100)
        Me.Panel1.TabIndex = 3
        '
        'lblWidth
        '
        Me.lblWidth.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblWidth.AutoSize = True
        Me.lblWidth.Location = New System.Drawing.Point(38, 171)
        Me.lblWidth.Name = "lblWidth"
        Me.lblWidth.Size = New System.Drawing.Size(19, 13)
        Me.lblWidth.TabIndex = 3
        Me.lblWidth.Text = "20"
        '
        'lblHeight
        '
        Me.lblHeight.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblHeight.AutoSize = True
        Me.lblHeight.Location = New System.Drawing.Point(3, 130)
        Me.lblHeight.Name = "lblHeight"
        Me.lblHeight.Size = New System.Drawing.Size(19, 13)
        Me.lblHeight.TabIndex = 4
        Me.lblHeight.Text = "20"
        '
        'lblCaption
        '
        Me.lblCaption.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCaption.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCaption.Location = New System.Drawing.Point(0, 0)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Size = New System.Drawing.Size(133, 24)
        Me.lblCaption.TabIndex = 5
        Me.lblCaption.Text = "Funktionen in Toolbar"
        Me.lblCaption.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ActionsSettingsConfiguration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblCaption)
        Me.Controls.Add(Me.lblHeight)
        Me.Controls.Add(Me.lblWidth)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.trbHeight)
        Me.Controls.Add(Me.trbWidth)
        Me.Name = "ActionsSettingsConfiguration"
        Me.Size = New System.Drawing.Size(133, 187)
        CType(Me.trbWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trbHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents trbWidth As System.Windows.Forms.TrackBar
    Private WithEvents trbHeight As System.Windows.Forms.TrackBar
    Private WithEvents picPreview As System.Windows.Forms.PictureBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Private WithEvents lblWidth As System.Windows.Forms.Label
    Private WithEvents lblHeight As System.Windows.Forms.Label
    Private WithEvents lblCaption As System.Windows.Forms.Label

End Class
