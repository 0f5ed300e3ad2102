<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ParameterForm
  Inherits System.Windows.Forms.Form

  'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ParameterForm))
    Me.fraCommand = New System.Windows.Forms.TableLayoutPanel()
    Me.cmdOk = New System.Windows.Forms.Button()
    Me.lblTrigger = New System.Windows.Forms.Label()
    Me.txtTrigger = New System.Windows.Forms.TextBox()
    Me.lblParameter = New System.Windows.Forms.Label()
    Me.ParameterTree1 = New QuateTor.Actions.Test.ParameterTree()
    Me.fraCommand.SuspendLayout()
    Me.SuspendLayout()
    '
    'fraCommand
    '
    Me.fraCommand.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.fraCommand.ColumnCount = 2
    Me.fraCommand.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.fraCommand.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.fraCommand.Controls.Add(Me.cmdOk, 1, 0)
    Me.fraCommand.Location = New System.Drawing.Point(529, 461)
    Me.fraCommand.Name = "fraCommand"
    Me.fraCommand.RowCount = 1
    Me.fraCommand.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.fraCommand.Size = New System.Drawing.Size(146, 29)
    Me.fraCommand.TabIndex = 26
    '
    'cmdOk
    '
    Me.cmdOk.Anchor = System.Windows.Forms.AnchorStyles.None
    Me.cmdOk.Location = New System.Drawing.Point(76, 3)
    Me.cmdOk.Name = "cmdOk"
    Me.cmdOk.Size = New System.Drawing.Size(67, 23)
    Me.cmdOk.TabIndex = 0
    Me.cmdOk.Text = "OK"
    '
    'lblTrigger
    '
    Me.lblTrigger.AutoSize = True
    Me.lblTrigger.Location = New System.Drawing.Point(12, 9)
    Me.lblTrigger.Name = "lblTrigger"
    Me.lblTrigger.Size = New System.Drawing.Size(40, 13)
    Me.lblTrigger.TabIndex = 28
    Me.lblTrigger.Text = "Trigger"
    '
    'txtTrigger
    '
    Me.txtTrigger.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtTrigger.Location = New System.Drawing.Point(73, 9)
    Me.txtTrigger.Name = "txtTrigger"
    Me.txtTrigger.Size = New System.Drawing.Size(602, 20)
    Me.txtTrigger.TabIndex = 27
    '
    'lblParameter
    '
    Me.lblParameter.AutoSize = True
    Me.lblParameter.Location = New System.Drawing.Point(12, 35)
    Me.lblParameter.Name = "lblParameter"
    Me.lblParameter.Size = New System.Drawing.Size(55, 13)
    Me.lblParameter.TabIndex = 30
    Me.lblParameter.Text = "Parameter"
    '
    'ParameterTree1
    '
    Me.ParameterTree1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.ParameterTree1.DataSource = Nothing
    Me.ParameterTree1.Editable = False
    Me.ParameterTree1.Location = New System.Drawing.Point(73, 35)
    Me.ParameterTree1.Name = "ParameterTree1"
    Me.ParameterTree1.ParameterStyle = QuateTor.Actions.Test.ParameterTree.ParameterStyleEnum.Parameter
    Me.ParameterTree1.Size = New System.Drawing.Size(602, 420)
    Me.ParameterTree1.TabIndex = 31
    '
    'ParameterForm
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(687, 502)
    Me.Controls.Add(Me.ParameterTree1)
    Me.Controls.Add(Me.lblParameter)
    Me.Controls.Add(Me.lblTrigger)
    Me.Controls.Add(Me.txtTrigger)
    Me.Controls.Add(Me.fraCommand)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MinimumSize = New System.Drawing.Size(300, 218)
    Me.Name = "ParameterForm"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
    Me.Text = "Parameterliste anzeigen"
    Me.fraCommand.ResumeLayout(False)
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Private WithEvents fraCommand As System.Windows.Forms.TableLayoutPanel
  Private WithEvents cmdOk As System.Windows.Forms.Button
  Private WithEvents lblTrigger As System.Windows.Forms.Label
  Private WithEvents txtTrigger As System.Windows.Forms.TextBox
  Private WithEvents lblParameter As System.Windows.Forms.Label
  Private WithEvents ParameterTree1 As QuateTor.Actions.Test.ParameterTree
End Class
