<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ParameterTree
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ParameterTree))
        Me.cmsParameter = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmNewValue = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmNewList = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.atParameter = New DevComponents.AdvTree.AdvTree()
        Me.colNodes = New DevComponents.AdvTree.ColumnHeader()
        Me.colVariable = New DevComponents.AdvTree.ColumnHeader()
        Me.colValue = New DevComponents.AdvTree.ColumnHeader()
        Me.colType = New DevComponents.AdvTree.ColumnHeader()
        Me.NodeConnector1 = New DevComponents.AdvTree.NodeConnector()
        Me.ElementStyle2 = New DevComponents.DotNetBar.ElementStyle()
        Me.cmsParameter.SuspendLayout()
        CType(Me.atParameter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmsParameter
        '
        Me.cmsParameter.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmNewValue, Me.tsmNewList, Me.tsmDelete})
        Me.cmsParameter.Name = "cmsParameter"
        Me.cmsParameter.Size = New System.Drawing.Size(135, 70)
        '
        'tsmNewValue
        '
        Me.tsmNewValue.Name = "tsmNewValue"
        Me.tsmNewValue.Size = New System.Drawing.Size(134, 22)
        Me.tsmNewValue.Text = "Neuer Wert"
        '
        'tsmNewList
        '
        Me.tsmNewList.Name = "tsmNewList"
        Me.tsmNewList.Size = New System.Drawing.Size(134, 22)
        Me.tsmNewList.Text = "Neue Liste"
        '
        'tsmDelete
        '
        Me.tsmDelete.Name = "tsmDelete"
        Me.tsmDelete.Size = New System.Drawing.Size(134, 22)
        Me.tsmDelete.Text = "Löschen"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "List")
        '
        'atParameter
        '
        Me.atParameter.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline
        Me.atParameter.AllowDrop = True
        Me.atParameter.BackColor = System.Drawing.SystemColors.Window
        '
        '
        '
        Me.atParameter.BackgroundStyle.Class = "TreeBorderKey"
        Me.atParameter.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.atParameter.CellEdit = True
        Me.atParameter.CheckBoxImageChecked = My.Resources.Resources.Checkbox_checked
        Me.atParameter.CheckBoxImageUnChecked = My.Resources.Resources.Checkbox_Unchecked
        Me.atParameter.Columns.Add(Me.colNodes)
        Me.atParameter.Columns.Add(Me.colVariable)
        Me.atParameter.Columns.Add(Me.colValue)
        Me.atParameter.Columns.Add(Me.colType)
        Me.atParameter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.atParameter.DragDropEnabled = False
        Me.atParameter.DragDropNodeCopyEnabled = False
        Me.atParameter.FullRowSelect = False
        Me.atParameter.GridLinesColor = System.Drawing.Color.Silver
        Me.atParameter.GridRowLines = True
        Me.atParameter.ImageList = Me.ImageList1
        Me.atParameter.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.atParameter.Location = New System.Drawing.Point(0, 0)
        Me.atParameter.Name = "atParameter"
        Me.atParameter.NodesConnector = Me.NodeConnector1
        Me.atParameter.NodeStyle = Me.ElementStyle2
        Me.atParameter.PathSeparator = ";"
        Me.atParameter.SelectionBoxStyle = DevComponents.AdvTree.eSelectionStyle.HighlightCells
        Me.atParameter.SelectionPerCell = True
        Me.atParameter.Size = New System.Drawing.Size(284, 387)
        Me.atParameter.Styles.Add(Me.ElementStyle2)
        Me.atParameter.TabIndex = 7
        Me.atParameter.Text = "AdvTree1"
        '
        'colNodes
        '
        Me.colNodes.ColumnName = "Nodes"
        Me.colNodes.Name = "colNodes"
        Me.colNodes.SortingEnabled = False
        Me.colNodes.Width.Absolute = 100
        '
        'colVariable
        '
        Me.colVariable.ColumnName = "Variable"
        Me.colVariable.DataFieldName = "Variable"
        Me.colVariable.Editable = False
        Me.colVariable.Name = "colVariable"
        Me.colVariable.SortingEnabled = False
        Me.colVariable.Text = "Variable"
        Me.colVariable.Width.Absolute = 150
        Me.colVariable.Width.AutoSize = True
        Me.colVariable.Width.AutoSizeMinHeader = True
        '
        'colValue
        '
        Me.colValue.ColumnName = "Value"
        Me.colValue.DataFieldName = "Value"
        Me.colValue.Name = "colValue"
        Me.colValue.SortingEnabled = False
        Me.colValue.Text = "Value"
        Me.colValue.Width.Absolute = 150
        Me.colValue.Width.AutoSize = True
        Me.colValue.Width.AutoSizeMinHeader = True
        '
        'colType
        '
        Me.colType.ColumnName = "Type"
        Me.colType.DataFieldName = "Type"
        Me.colType.Name = "colType"
        Me.colType.SortingEnabled = False
        Me.colType.Text = "Type"
        Me.colType.Width.Absolute = 70
        '
        'ElementStyle2
        '
        Me.ElementStyle2.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle2.Name = "ElementStyle2"
        Me.ElementStyle2.TextColor = System.Drawing.SystemColors.ControlText
        '
        'ParameterTree
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.atParameter)
        Me.Name = "ParameterTree"
        Me.Size = New System.Drawing.Size(284, 387)
        Me.cmsParameter.ResumeLayout(False)
        CType(Me.atParameter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents atParameter As DevComponents.AdvTree.AdvTree
    Private WithEvents colNodes As DevComponents.AdvTree.ColumnHeader
    Private WithEvents colVariable As DevComponents.AdvTree.ColumnHeader
    Private WithEvents colValue As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents ElementStyle2 As DevComponents.DotNetBar.ElementStyle
    Private WithEvents NodeConnector1 As DevComponents.AdvTree.NodeConnector
    Private WithEvents colType As DevComponents.AdvTree.ColumnHeader
    Private WithEvents tsmNewValue As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tsmNewList As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tsmDelete As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents cmsParameter As System.Windows.Forms.ContextMenuStrip
    Private WithEvents ImageList1 As System.Windows.Forms.ImageList
End Class
