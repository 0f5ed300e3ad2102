<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectionStrukturedColumn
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPageClass = New System.Windows.Forms.TabPage()
        Me.atSelectionClassColumns = New ViewBox.Admin.SolrotiaTree()
        Me.colIcon = New DevComponents.AdvTree.ColumnHeader()
        Me.colName = New DevComponents.AdvTree.ColumnHeader()
        Me.colAlias = New DevComponents.AdvTree.ColumnHeader()
        Me.ElementStyle1 = New DevComponents.DotNetBar.ElementStyle()
        Me.TabPageConnections = New System.Windows.Forms.TabPage()
        Me.atSelectionConnectionsAlias = New ViewBox.Admin.SolrotiaTree()
        Me.ColConnectionsIcon = New DevComponents.AdvTree.ColumnHeader()
        Me.ColConnectionsAlias = New DevComponents.AdvTree.ColumnHeader()
        Me.ElementStyle2 = New DevComponents.DotNetBar.ElementStyle()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPageClass.SuspendLayout()
        CType(Me.atSelectionClassColumns, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageConnections.SuspendLayout()
        CType(Me.atSelectionConnectionsAlias, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(331, 456)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 13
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
        'lblMessage
        '
        Me.lblMessage.BackColor = System.Drawing.Color.Transparent
        Me.lblMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMessage.Location = New System.Drawing.Point(13, 462)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(79, 26)
        Me.lblMessage.TabIndex = 11
        Me.lblMessage.Text = "(no data)"
        Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblMessage.Visible = False
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPageClass)
        Me.TabControl1.Controls.Add(Me.TabPageConnections)
        Me.TabControl1.ItemSize = New System.Drawing.Size(50, 27)
        Me.TabControl1.Location = New System.Drawing.Point(2, 3)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(483, 444)
        Me.TabControl1.TabIndex = 14
        '
        'TabPageClass
        '
        Me.TabPageClass.Controls.Add(Me.atSelectionClassColumns)
        Me.TabPageClass.Location = New System.Drawing.Point(4, 31)
        Me.TabPageClass.Name = "TabPageClass"
        Me.TabPageClass.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageClass.Size = New System.Drawing.Size(475, 409)
        Me.TabPageClass.TabIndex = 0
        Me.TabPageClass.Text = "Klasse"
        Me.TabPageClass.UseVisualStyleBackColor = True
        '
        'atSelectionClassColumns
        '
        Me.atSelectionClassColumns.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline
        Me.atSelectionClassColumns.AllowDrop = True
        Me.atSelectionClassColumns.BackColor = System.Drawing.SystemColors.Window
        '
        '
        '
        Me.atSelectionClassColumns.BackgroundStyle.Class = "TreeBorderKey"
        Me.atSelectionClassColumns.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.atSelectionClassColumns.CheckBoxImageChecked = My.Resources.Resources.Checkbox_checked
        Me.atSelectionClassColumns.CheckBoxImageUnChecked = My.Resources.Resources.Checkbox_Unchecked
        Me.atSelectionClassColumns.Columns.Add(Me.colIcon)
        Me.atSelectionClassColumns.Columns.Add(Me.colName)
        Me.atSelectionClassColumns.Columns.Add(Me.colAlias)
        Me.atSelectionClassColumns.Dock = System.Windows.Forms.DockStyle.Fill
        Me.atSelectionClassColumns.DragDropEnabled = False
        Me.atSelectionClassColumns.GridColumnLines = False
        Me.atSelectionClassColumns.GridLinesColor = System.Drawing.Color.Silver
        Me.atSelectionClassColumns.LicenseKey = "YOUR-LICENSE-KEY"
        Me.atSelectionClassColumns.Location = New System.Drawing.Point(3, 3)
        Me.atSelectionClassColumns.MultiSelectRule = DevComponents.AdvTree.eMultiSelectRule.AnyNode
        Me.atSelectionClassColumns.Name = "atSelectionClassColumns"
        Me.atSelectionClassColumns.NodeSpacing = 7
        Me.atSelectionClassColumns.NodeStyle = Me.ElementStyle1
        Me.atSelectionClassColumns.PaintDragDropInsertMarker = False
        Me.atSelectionClassColumns.PathSeparator = ";"
        Me.atSelectionClassColumns.Size = New System.Drawing.Size(469, 403)
        Me.atSelectionClassColumns.Styles.Add(Me.ElementStyle1)
        Me.atSelectionClassColumns.TabIndex = 12
        Me.atSelectionClassColumns.Text = "Selection"
        '
        'colIcon
        '
        Me.colIcon.ColumnName = "Icon"
        Me.colIcon.DataFieldName = "Icon"
        Me.colIcon.Name = "colIcon"
        Me.colIcon.Width.Absolute = 50
        '
        'colName
        '
        Me.colName.ColumnName = "Caption"
        Me.colName.DataFieldName = "Caption"
        Me.colName.Name = "colName"
        Me.colName.Text = "Spalte"
        Me.colName.Width.Absolute = 200
        '
        'colAlias
        '
        Me.colAlias.ColumnName = "AliasName"
        Me.colAlias.DataFieldName = "AliasName"
        Me.colAlias.Name = "colAlias"
        Me.colAlias.StretchToFill = True
        Me.colAlias.Text = "Alias"
        Me.colAlias.Width.Absolute = 150
        '
        'ElementStyle1
        '
        Me.ElementStyle1.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle1.Name = "ElementStyle1"
        Me.ElementStyle1.TextColor = System.Drawing.SystemColors.ControlText
        '
        'TabPageConnections
        '
        Me.TabPageConnections.Controls.Add(Me.atSelectionConnectionsAlias)
        Me.TabPageConnections.Location = New System.Drawing.Point(4, 31)
        Me.TabPageConnections.Name = "TabPageConnections"
        Me.TabPageConnections.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageConnections.Size = New System.Drawing.Size(475, 409)
        Me.TabPageConnections.TabIndex = 1
        Me.TabPageConnections.Text = "Verknüpungsfeld"
        Me.TabPageConnections.UseVisualStyleBackColor = True
        '
        'atSelectionConnectionsAlias
        '
        Me.atSelectionConnectionsAlias.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline
        Me.atSelectionConnectionsAlias.AllowDrop = True
        Me.atSelectionConnectionsAlias.BackColor = System.Drawing.SystemColors.Window
        '
        '
        '
        Me.atSelectionConnectionsAlias.BackgroundStyle.Class = "TreeBorderKey"
        Me.atSelectionConnectionsAlias.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.atSelectionConnectionsAlias.CheckBoxImageChecked = My.Resources.Resources.Checkbox_checked
        Me.atSelectionConnectionsAlias.CheckBoxImageUnChecked = My.Resources.Resources.Checkbox_Unchecked
        Me.atSelectionConnectionsAlias.Columns.Add(Me.ColConnectionsIcon)
        Me.atSelectionConnectionsAlias.Columns.Add(Me.ColConnectionsAlias)
        Me.atSelectionConnectionsAlias.Dock = System.Windows.Forms.DockStyle.Fill
        Me.atSelectionConnectionsAlias.DragDropEnabled = False
        Me.atSelectionConnectionsAlias.GridColumnLines = False
        Me.atSelectionConnectionsAlias.GridLinesColor = System.Drawing.Color.Silver
        Me.atSelectionConnectionsAlias.LicenseKey = "YOUR-LICENSE-KEY"
        Me.atSelectionConnectionsAlias.Location = New System.Drawing.Point(3, 3)
        Me.atSelectionConnectionsAlias.MultiSelectRule = DevComponents.AdvTree.eMultiSelectRule.AnyNode
        Me.atSelectionConnectionsAlias.Name = "atSelectionConnectionsAlias"
        Me.atSelectionConnectionsAlias.NodeSpacing = 7
        Me.atSelectionConnectionsAlias.NodeStyle = Me.ElementStyle2
        Me.atSelectionConnectionsAlias.PaintDragDropInsertMarker = False
        Me.atSelectionConnectionsAlias.PathSeparator = ";"
        Me.atSelectionConnectionsAlias.Size = New System.Drawing.Size(469, 403)
        Me.atSelectionConnectionsAlias.Styles.Add(Me.ElementStyle2)
        Me.atSelectionConnectionsAlias.TabIndex = 13
        Me.atSelectionConnectionsAlias.Text = "Selection"
        '
        'ColConnectionsIcon
        '
        Me.ColConnectionsIcon.Name = "ColConnectionsIcon"
        Me.ColConnectionsIcon.Width.Absolute = 50
        '
        'ColConnectionsAlias
        '
        Me.ColConnectionsAlias.ColumnName = "Alias"
        Me.ColConnectionsAlias.DataFieldName = "Alias"
        Me.ColConnectionsAlias.Name = "ColConnectionsAlias"
        Me.ColConnectionsAlias.StretchToFill = True
        Me.ColConnectionsAlias.Text = "Alias"
        Me.ColConnectionsAlias.Width.Absolute = 150
        '
        'ElementStyle2
        '
        Me.ElementStyle2.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle2.Name = "ElementStyle2"
        Me.ElementStyle2.TextColor = System.Drawing.SystemColors.ControlText
        '
        'SelectionStrukturedColumn
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(488, 494)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.lblMessage)
        Me.Name = "SelectionStrukturedColumn"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SelectionStrukturedColumn"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPageClass.ResumeLayout(False)
        CType(Me.atSelectionClassColumns, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageConnections.ResumeLayout(False)
        CType(Me.atSelectionConnectionsAlias, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents TableLayoutPanel1 As TableLayoutPanel
    Private WithEvents OK_Button As Button
    Private WithEvents Cancel_Button As Button
    Friend WithEvents lblMessage As Label
    Private WithEvents atSelectionClassColumns As SolrotiaTree
    Private WithEvents colAlias As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents ElementStyle1 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPageClass As TabPage
    Friend WithEvents TabPageConnections As TabPage
    Private WithEvents atSelectionConnectionsAlias As SolrotiaTree
    Private WithEvents ColConnectionsAlias As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents ElementStyle2 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents colName As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents colIcon As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents ColConnectionsIcon As DevComponents.AdvTree.ColumnHeader
End Class
