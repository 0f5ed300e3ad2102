<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FilterGrid
    Inherits System.Windows.Forms.UserControl

    'UserControl 琿憾 Dispose 琺窖滂聼前倩º詢態投閲肇覇音删僚證嫉會窖滂聼倖郷音存課會會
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

    'Windows 耽会図成閲肇覇音剣税 Windows 郷託聼前聴危繁校邦
    Private components As System.ComponentModel.IContainer

    '痕省: 肇軟圭坪繁会図成閲峽構。
    '窟危: Windows 会図成閲圭坪聞喘掲優簡肇軟峽構さ可⇧痕略蛍窟危
    'Windows 会図成閲繁匯缶黍⇧繁会図成閲 
    '窟匆徨峽構肇軟圭坪隈聞喘繁矧佩神戦會僚證. 
    '聞喘肇軟圭坪隈聞喘さ窟匆徨佃算音譜鷹延會坪♂, 
    '薩販議扮及方曳聞喘峽構靖議委来葎会企; 徨蚊, 
    '弼喇音扮寂紗輝. 
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dgvFilter = New System.Windows.Forms.DataGridView()
        Me.dgvData = New System.Windows.Forms.DataGridView()
        CType(Me.dgvFilter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvFilter
        '
        Me.dgvFilter.AllowUserToAddRows = False
        Me.dgvFilter.AllowUserToDeleteRows = False
        Me.dgvFilter.AllowUserToResizeRows = False
        Me.dgvFilter.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvFilter.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvFilter.Location = New System.Drawing.Point(0, 0)
        Me.dgvFilter.MultiSelect = False
        Me.dgvFilter.Name = "dgvFilter"
        Me.dgvFilter.RowHeadersVisible = False
        Me.dgvFilter.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.dgvFilter.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.dgvFilter.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.dgvFilter.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.dgvFilter.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvFilter.Size = New System.Drawing.Size(617, 47)
        Me.dgvFilter.TabIndex = 0
        '
        'dgvData
        '
        Me.dgvData.AllowUserToAddRows = False
        Me.dgvData.AllowUserToDeleteRows = False
        Me.dgvData.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvData.ColumnHeadersVisible = False
        Me.dgvData.Location = New System.Drawing.Point(0, 45)
        Me.dgvData.Name = "dgvData"
        Me.dgvData.ReadOnly = True
        Me.dgvData.RowHeadersVisible = False
        Me.dgvData.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvData.Size = New System.Drawing.Size(617, 102)
        Me.dgvData.TabIndex = 1
        '
        'FilterGrid
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.dgvData)
        Me.Controls.Add(Me.dgvFilter)
        Me.Name = "FilterGrid"
        Me.Size = New System.Drawing.Size(617, 150)
        CType(Me.dgvFilter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents dgvData As DataGridView
    Private WithEvents dgvFilter As DataGridView
End Class
