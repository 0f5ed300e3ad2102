Imports System.ComponentModel
Imports System.Windows.Forms
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SelectionTreeForm
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.atSelection = New ViewBox.Admin.SolrotiaTree()
        Me.colName = New DevComponents.AdvTree.ColumnHeader()
        Me.colDescription = New DevComponents.AdvTree.ColumnHeader()
        Me.ElementStyle1 = New DevComponents.DotNetBar.ElementStyle()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.atSelection, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.BackColor = System.Drawing.Color.Transparent
        Me.lblMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMessage.Location = New System.Drawing.Point(12, 459)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(79, 26)
        Me.lblMessage.TabIndex = 8
        Me.lblMessage.Text = "(no data)"
        Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblMessage.Visible = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(330, 453)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 10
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
        'atSelection
        '
        Me.atSelection.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline
        Me.atSelection.AllowDrop = True
        Me.atSelection.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.atSelection.BackColor = System.Drawing.SystemColors.Window
        '
        '
        '
        Me.atSelection.BackgroundStyle.Class = "TreeBorderKey"
        Me.atSelection.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.atSelection.CheckBoxImageChecked = My.Resources.Resources.Checkbox_checked
        Me.atSelection.CheckBoxImageUnChecked = My.Resources.Resources.Checkbox_Unchecked
        Me.atSelection.Columns.Add(Me.colName)
        Me.atSelection.Columns.Add(Me.colDescription)
        Me.atSelection.DragDropEnabled = False
        Me.atSelection.GridColumnLines = False
        Me.atSelection.GridLinesColor = System.Drawing.Color.Silver
        Me.atSelection.LicenseKey = "YOUR-LICENSE-KEY"
        Me.atSelection.Location = New System.Drawing.Point(2, 3)
        Me.atSelection.MultiSelectRule = DevComponents.AdvTree.eMultiSelectRule.AnyNode
        Me.atSelection.Name = "atSelection"
        Me.atSelection.NodeSpacing = 7
        Me.atSelection.NodeStyle = Me.ElementStyle1
        Me.atSelection.PaintDragDropInsertMarker = False
        Me.atSelection.PathSeparator = ";"
        Me.atSelection.Size = New System.Drawing.Size(483, 444)
        Me.atSelection.Styles.Add(Me.ElementStyle1)
        Me.atSelection.TabIndex = 9
        Me.atSelection.Text = "Selection"
        '
        'colName
        '
        Me.colName.ColumnName = "Name"
        Me.colName.DataFieldName = "Name"
        Me.colName.Name = "colName"
        Me.colName.Text = "Name"
        Me.colName.Width.Absolute = 150
        '
        'colDescription
        '
        Me.colDescription.ColumnName = "Description"
        Me.colDescription.DataFieldName = "Description"
        Me.colDescription.Name = "colDescription"
        Me.colDescription.StretchToFill = True
        Me.colDescription.Text = "Beschreibung"
        Me.colDescription.Width.Absolute = 150
        '
        'ElementStyle1
        '
        Me.ElementStyle1.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle1.Name = "ElementStyle1"
        Me.ElementStyle1.TextColor = System.Drawing.SystemColors.ControlText
        '
        'SelectionTreeForm
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(488, 494)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.atSelection)
        Me.Name = "SelectionTreeForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SelectionTreeForm"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.atSelection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblMessage As Label
    Private WithEvents atSelection As SolrotiaTree
    Friend WithEvents colName As DevComponents.AdvTree.ColumnHeader
    Private WithEvents colDescription As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents ElementStyle1 As ElementStyle
    Private WithEvents TableLayoutPanel1 As TableLayoutPanel
    Private WithEvents OK_Button As Button
    Private WithEvents Cancel_Button As Button
End Class
