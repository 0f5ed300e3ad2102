<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OrdnerForm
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
        Me.lblSearchFilter = New System.Windows.Forms.Label()
        Me.lblFolder = New System.Windows.Forms.Label()
        Me.fraCommand = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdRun = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdCancelSearch = New System.Windows.Forms.Button()
        Me.cmdFolderselect = New System.Windows.Forms.Button()
        Me.txtPath = New System.Windows.Forms.TextBox()
        Me.txtSearchPattern = New System.Windows.Forms.TextBox()
        Me.chkSubfolder = New System.Windows.Forms.CheckBox()
        Me.cmdFilterselect = New System.Windows.Forms.Button()
        Me.fraOrdner = New System.Windows.Forms.Panel()
        Me.fraCommand.SuspendLayout()
        Me.fraOrdner.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblSearchFilter
        '
        Me.lblSearchFilter.AutoSize = True
        Me.lblSearchFilter.Location = New System.Drawing.Point(12, 74)
        Me.lblSearchFilter.Name = "lblSearchFilter"
        Me.lblSearchFilter.Size = New System.Drawing.Size(51, 13)
        Me.lblSearchFilter.TabIndex = 20
        Me.lblSearchFilter.Text = "Suchfilter"
        '
        'lblFolder
        '
        Me.lblFolder.AutoSize = True
        Me.lblFolder.Location = New System.Drawing.Point(12, 9)
        Me.lblFolder.Name = "lblFolder"
        Me.lblFolder.Size = New System.Drawing.Size(39, 13)
        Me.lblFolder.TabIndex = 23
        Me.lblFolder.Text = "Ordner"
        '
        'fraCommand
        '
        Me.fraCommand.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraCommand.ColumnCount = 2
        Me.fraCommand.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.fraCommand.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.fraCommand.Controls.Add(Me.cmdRun, 0, 0)
        Me.fraCommand.Controls.Add(Me.cmdCancel, 1, 0)
        Me.fraCommand.Location = New System.Drawing.Point(280, 121)
        Me.fraCommand.Name = "fraCommand"
        Me.fraCommand.RowCount = 1
        Me.fraCommand.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.fraCommand.Size = New System.Drawing.Size(146, 29)
        Me.fraCommand.TabIndex = 6
        '
        'cmdRun
        '
        Me.cmdRun.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdRun.Location = New System.Drawing.Point(3, 3)
        Me.cmdRun.Name = "cmdRun"
        Me.cmdRun.Size = New System.Drawing.Size(67, 23)
        Me.cmdRun.TabIndex = 0
        Me.cmdRun.Text = "Ausführen"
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
        'cmdCancelSearch
        '
        Me.cmdCancelSearch.Location = New System.Drawing.Point(69, 124)
        Me.cmdCancelSearch.Name = "cmdCancelSearch"
        Me.cmdCancelSearch.Size = New System.Drawing.Size(139, 23)
        Me.cmdCancelSearch.TabIndex = 5
        Me.cmdCancelSearch.Text = "Dateisuche abbrechen"
        Me.cmdCancelSearch.UseVisualStyleBackColor = True
        Me.cmdCancelSearch.Visible = False
        '
        'cmdFolderselect
        '
        Me.cmdFolderselect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFolderselect.Location = New System.Drawing.Point(385, 8)
        Me.cmdFolderselect.Name = "cmdFolderselect"
        Me.cmdFolderselect.Size = New System.Drawing.Size(31, 20)
        Me.cmdFolderselect.TabIndex = 1
        Me.cmdFolderselect.Text = "..."
        Me.cmdFolderselect.UseVisualStyleBackColor = True
        '
        'txtPath
        '
        Me.txtPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPath.Location = New System.Drawing.Point(83, 9)
        Me.txtPath.Name = "txtPath"
        Me.txtPath.Size = New System.Drawing.Size(296, 20)
        Me.txtPath.TabIndex = 0
        '
        'txtSearchPattern
        '
        Me.txtSearchPattern.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearchPattern.Location = New System.Drawing.Point(83, 74)
        Me.txtSearchPattern.Name = "txtSearchPattern"
        Me.txtSearchPattern.Size = New System.Drawing.Size(296, 20)
        Me.txtSearchPattern.TabIndex = 3
        '
        'chkSubfolder
        '
        Me.chkSubfolder.AutoSize = True
        Me.chkSubfolder.Location = New System.Drawing.Point(83, 35)
        Me.chkSubfolder.Name = "chkSubfolder"
        Me.chkSubfolder.Size = New System.Drawing.Size(158, 17)
        Me.chkSubfolder.TabIndex = 2
        Me.chkSubfolder.Text = "Unterordner mit einbeziehen"
        Me.chkSubfolder.UseVisualStyleBackColor = True
        '
        'cmdFilterselect
        '
        Me.cmdFilterselect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFilterselect.Location = New System.Drawing.Point(385, 74)
        Me.cmdFilterselect.Name = "cmdFilterselect"
        Me.cmdFilterselect.Size = New System.Drawing.Size(31, 20)
        Me.cmdFilterselect.TabIndex = 4
        Me.cmdFilterselect.Text = "..."
        Me.cmdFilterselect.UseVisualStyleBackColor = True
        '
        'fraOrdner
        '
        Me.fraOrdner.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraOrdner.Controls.Add(Me.cmdFilterselect)
        Me.fraOrdner.Controls.Add(Me.lblFolder)
        Me.fraOrdner.Controls.Add(Me.chkSubfolder)
        Me.fraOrdner.Controls.Add(Me.txtSearchPattern)
        Me.fraOrdner.Controls.Add(Me.lblSearchFilter)
        Me.fraOrdner.Controls.Add(Me.txtPath)
        Me.fraOrdner.Controls.Add(Me.cmdFolderselect)
        Me.fraOrdner.Location = New System.Drawing.Point(0, 0)
        Me.fraOrdner.Name = "fraOrdner"
        Me.fraOrdner.Size = New System.Drawing.Size(426, 117)
        Me.fraOrdner.TabIndex = 27
        '
        'OrdnerForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(428, 161)
        Me.ControlBox = False
        Me.Controls.Add(Me.fraOrdner)
        Me.Controls.Add(Me.cmdCancelSearch)
        Me.Controls.Add(Me.fraCommand)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(99998, 199)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(444, 199)
        Me.Name = "OrdnerForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Dateien eines Ordners "
        Me.fraCommand.ResumeLayout(False)
        Me.fraOrdner.ResumeLayout(False)
        Me.fraOrdner.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblSearchFilter As System.Windows.Forms.Label
    Friend WithEvents lblFolder As System.Windows.Forms.Label
    Private WithEvents fraCommand As System.Windows.Forms.TableLayoutPanel
    Private WithEvents cmdRun As System.Windows.Forms.Button
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdFolderselect As System.Windows.Forms.Button
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents txtSearchPattern As System.Windows.Forms.TextBox
    Friend WithEvents chkSubfolder As System.Windows.Forms.CheckBox
    Friend WithEvents cmdFilterselect As System.Windows.Forms.Button
    Private WithEvents fraOrdner As System.Windows.Forms.Panel
    Private WithEvents cmdCancelSearch As System.Windows.Forms.Button
End Class
