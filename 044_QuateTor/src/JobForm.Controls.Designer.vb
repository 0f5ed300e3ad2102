Partial Class JobForm
    Inherits System.Windows.Forms.Form

    Private WithEvents PropertyGrid1 As QuateTor.SolrotiaPropertyGrid
    Private WithEvents atActions As QuateTor.SolrotiaTree
    Private WithEvents colActionsAction As DevComponents.AdvTree.ColumnHeader
    Private WithEvents colActionsSubActions As DevComponents.AdvTree.ColumnHeader
    Private WithEvents atJob As QuateTor.SolrotiaTree
    Private WithEvents colJobAction As DevComponents.AdvTree.ColumnHeader
    Private WithEvents colJobEnabled As DevComponents.AdvTree.ColumnHeader
    Private WithEvents colJobSucceed As DevComponents.AdvTree.ColumnHeader
    Private WithEvents colJobMessage As DevComponents.AdvTree.ColumnHeader
    Private WithEvents colJobReadOnlyForUser As DevComponents.AdvTree.ColumnHeader
    Private WithEvents colJobIgnoreError As DevComponents.AdvTree.ColumnHeader
    Private WithEvents colJobUseTimeout As DevComponents.AdvTree.ColumnHeader
    Private WithEvents txtActionDescription As System.Windows.Forms.RichTextBox
    Private WithEvents cmdClear As System.Windows.Forms.Button
    Private WithEvents ImageList1 As System.Windows.Forms.ImageList
    Private WithEvents cmsOpenJob As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents cmsPasteFromFile As System.Windows.Forms.ToolStripMenuItem
	Private WithEvents colJobHalt As DevComponents.AdvTree.ColumnHeader
	Private WithEvents ParameterTree1 As QuateTor.ParameterTree
	Private WithEvents colJobDescription As DevComponents.AdvTree.ColumnHeader
	Private WithEvents splitActionPropertyAndDescription As System.Windows.Forms.SplitContainer
	Private WithEvents splitActionPropertyAndVariables As System.Windows.Forms.SplitContainer
	Private WithEvents ElementHostNlogViewer As System.Windows.Forms.Control
	Private WithEvents TableLayoutPanelSearch As System.Windows.Forms.TableLayoutPanel
	Private WithEvents txtFilterActions As System.Windows.Forms.TextBox
	Private WithEvents colJobRowNr As DevComponents.AdvTree.ColumnHeader
	Private WithEvents SyntaxEditorTimer As System.Windows.Forms.Timer
	Private LogView As Object
End Class
