Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar

Partial Class JobForm
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich. Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(JobForm))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer
        Me.TableLayoutPanelActions = New System.Windows.Forms.TableLayoutPanel
        Me.atActions = New QuateTor.SolrotiaTree
        Me.colActionsAction = New DevComponents.AdvTree.ColumnHeader
        Me.colActionsSubActions = New DevComponents.AdvTree.ColumnHeader
        Me.ElementStyle1 = New DevComponents.DotNetBar.ElementStyle
        Me.TableLayoutPanelSearch = New System.Windows.Forms.TableLayoutPanel
        Me.picSearch = New System.Windows.Forms.PictureBox
        Me.cmdClear = New System.Windows.Forms.Button
        Me.txtFilterActions = New System.Windows.Forms.TextBox
        Me.txtActionDescription = New System.Windows.Forms.RichTextBox
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer5 = New System.Windows.Forms.SplitContainer
        Me.atJob = New QuateTor.SolrotiaTree
        Me.colJobAction = New DevComponents.AdvTree.ColumnHeader
        Me.colJobHalt = New DevComponents.AdvTree.ColumnHeader
        Me.colJobRowNr = New DevComponents.AdvTree.ColumnHeader
        Me.colJobEnabled = New DevComponents.AdvTree.ColumnHeader
        Me.colJobIgnoreError = New DevComponents.AdvTree.ColumnHeader
        Me.colJobUseTimeout = New DevComponents.AdvTree.ColumnHeader
        Me.colJobDescription = New DevComponents.AdvTree.ColumnHeader
        Me.colJobSucceed = New DevComponents.AdvTree.ColumnHeader
        Me.colJobMessage = New DevComponents.AdvTree.ColumnHeader
        Me.colJobReadOnlyForUser = New DevComponents.AdvTree.ColumnHeader
        Me.cmsJob = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmsCut = New System.Windows.Forms.ToolStripMenuItem
        Me.cmsCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.cmsPaste = New System.Windows.Forms.ToolStripMenuItem
        Me.cmsDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.cmsPasteFromFile = New System.Windows.Forms.ToolStripMenuItem
        Me.cmsOpenJob = New System.Windows.Forms.ToolStripMenuItem
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ElementStyle2 = New DevComponents.DotNetBar.ElementStyle
        Me.CreateLogViewer()
        Me.splitActionPropertyAndVariables = New System.Windows.Forms.SplitContainer
        Me.splitActionPropertyAndDescription = New System.Windows.Forms.SplitContainer
        Me.cmdEditor = New System.Windows.Forms.Button
        Me.PropertyGrid1 = New QuateTor.SolrotiaPropertyGrid
        Me.ParameterTree1 = New QuateTor.ParameterTree
        Me.ToolTipText = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.TableLayoutPanelActions.SuspendLayout()
        CType(Me.atActions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanelSearch.SuspendLayout()
        CType(Me.picSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.SplitContainer5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer5.Panel1.SuspendLayout()
        Me.SplitContainer5.Panel2.SuspendLayout()
        Me.SplitContainer5.SuspendLayout()
        CType(Me.atJob, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsJob.SuspendLayout()
        CType(Me.splitActionPropertyAndVariables, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitActionPropertyAndVariables.Panel1.SuspendLayout()
        Me.splitActionPropertyAndVariables.Panel2.SuspendLayout()
        Me.splitActionPropertyAndVariables.SuspendLayout()
        CType(Me.splitActionPropertyAndDescription, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitActionPropertyAndDescription.Panel1.SuspendLayout()
        Me.splitActionPropertyAndDescription.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(12, 12)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer3)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(1192, 478)
        Me.SplitContainer1.SplitterDistance = 296
        Me.SplitContainer1.TabIndex = 8
        '
        'SplitContainer3
        '
        Me.SplitContainer3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.TableLayoutPanelActions)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.txtActionDescription)
        Me.SplitContainer3.Size = New System.Drawing.Size(296, 478)
        Me.SplitContainer3.SplitterDistance = 411
        Me.SplitContainer3.TabIndex = 7
        '
        'TableLayoutPanelActions
        '
        Me.TableLayoutPanelActions.ColumnCount = 1
        Me.TableLayoutPanelActions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelActions.Controls.Add(Me.atActions, 0, 1)
        Me.TableLayoutPanelActions.Controls.Add(Me.TableLayoutPanelSearch, 0, 0)
        Me.TableLayoutPanelActions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanelActions.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanelActions.Name = "TableLayoutPanelActions"
        Me.TableLayoutPanelActions.RowCount = 2
        Me.TableLayoutPanelActions.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.TableLayoutPanelActions.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanelActions.Size = New System.Drawing.Size(292, 407)
        Me.TableLayoutPanelActions.TabIndex = 9
        '
        'atActions
        '
        Me.atActions.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline
        Me.atActions.AllowDrop = True
        Me.atActions.BackColor = System.Drawing.SystemColors.Window
        Me.atActions.BackgroundStyle.Class = "TreeBorderKey"
        Me.atActions.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.atActions.CheckBoxImageChecked = My.Resources.Resources.Checkbox_checked
        Me.atActions.CheckBoxImageUnChecked = My.Resources.Resources.Checkbox_Unchecked
        Me.atActions.Columns.Add(Me.colActionsAction)
        Me.atActions.Columns.Add(Me.colActionsSubActions)
        Me.atActions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.atActions.DragDropNodeCopyEnabled = False
        Me.atActions.GridColumnLines = False
        Me.atActions.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.atActions.Location = New System.Drawing.Point(3, 30)
        Me.atActions.Name = "atActions"
        Me.atActions.NodeStyle = Me.ElementStyle1
        Me.atActions.PaintDragDropInsertMarker = False
        Me.atActions.ParentFieldNames = "ID, Parent"
        Me.atActions.PathSeparator = ";"
        Me.atActions.RefreshEnabled = True
        Me.atActions.Size = New System.Drawing.Size(286, 374)
        Me.atActions.Styles.Add(Me.ElementStyle1)
        Me.atActions.TabIndex = 5
        Me.atActions.Text = "AdvTree1"
        Me.ToolTipText.SetToolTip(Me.atActions, "Aktionen zur Auswahl für den Job")
        '
        'colActionsAction
        '
        Me.colActionsAction.ColumnName = "Action"
        Me.colActionsAction.DataFieldName = "Title"
        Me.colActionsAction.Editable = False
        Me.colActionsAction.MinimumWidth = 100
        Me.colActionsAction.Name = "colActionsAction"
        Me.colActionsAction.SortingEnabled = False
        Me.colActionsAction.StretchToFill = True
        Me.colActionsAction.Text = "Aktion"
        Me.colActionsAction.Width.Absolute = 200
        '
        'colActionsSubActions
        '
        Me.colActionsSubActions.ColumnName = "SubActions"
        Me.colActionsSubActions.Editable = False
        Me.colActionsSubActions.Name = "colActionsSubActions"
        Me.colActionsSubActions.SortingEnabled = False
        Me.colActionsSubActions.Text = "Unteraktionen"
        Me.colActionsSubActions.Width.Absolute = 80
        '
        'ElementStyle1
        '
        Me.ElementStyle1.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle1.Name = "ElementStyle1"
        Me.ElementStyle1.TextColor = System.Drawing.SystemColors.ControlText
        '
        'TableLayoutPanelSearch
        '
        Me.TableLayoutPanelSearch.ColumnCount = 3
        Me.TableLayoutPanelSearch.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanelSearch.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelSearch.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanelSearch.Controls.Add(Me.picSearch, 0, 0)
        Me.TableLayoutPanelSearch.Controls.Add(Me.cmdClear, 2, 0)
        Me.TableLayoutPanelSearch.Controls.Add(Me.txtFilterActions, 1, 0)
        Me.TableLayoutPanelSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanelSearch.Location = New System.Drawing.Point(0, 3)
        Me.TableLayoutPanelSearch.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.TableLayoutPanelSearch.Name = "TableLayoutPanelSearch"
        Me.TableLayoutPanelSearch.RowCount = 1
        Me.TableLayoutPanelSearch.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelSearch.Size = New System.Drawing.Size(292, 24)
        Me.TableLayoutPanelSearch.TabIndex = 6
        '
        'picSearch
        '
        Me.picSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picSearch.Image = CType(resources.GetObject("picSearch.Image"), System.Drawing.Image)
        Me.picSearch.Location = New System.Drawing.Point(3, 3)
        Me.picSearch.Name = "picSearch"
        Me.picSearch.Size = New System.Drawing.Size(18, 18)
        Me.picSearch.TabIndex = 8
        Me.picSearch.TabStop = False
        Me.ToolTipText.SetToolTip(Me.picSearch, "Filterung der Aktionen")
        '
        'cmdClear
        '
        Me.cmdClear.BackColor = System.Drawing.SystemColors.Window
        Me.cmdClear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdClear.FlatAppearance.BorderSize = 0
        Me.cmdClear.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClear.Location = New System.Drawing.Point(271, 1)
        Me.cmdClear.Margin = New System.Windows.Forms.Padding(3, 1, 3, 3)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(18, 20)
        Me.cmdClear.TabIndex = 7
        Me.cmdClear.Text = "X"
        Me.ToolTipText.SetToolTip(Me.cmdClear, "Filter leeren")
        Me.cmdClear.UseVisualStyleBackColor = False
        '
        'txtFilterActions
        '
        Me.txtFilterActions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtFilterActions.Location = New System.Drawing.Point(24, 1)
        Me.txtFilterActions.Margin = New System.Windows.Forms.Padding(0, 1, 0, 3)
        Me.txtFilterActions.Name = "txtFilterActions"
        Me.txtFilterActions.Size = New System.Drawing.Size(244, 20)
        Me.txtFilterActions.TabIndex = 6
        Me.ToolTipText.SetToolTip(Me.txtFilterActions, "Filterung der Aktionen")
        '
        'txtActionDescription
        '
        Me.txtActionDescription.BackColor = System.Drawing.SystemColors.Control
        Me.txtActionDescription.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtActionDescription.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtActionDescription.Location = New System.Drawing.Point(0, 0)
        Me.txtActionDescription.Name = "txtActionDescription"
        Me.txtActionDescription.ReadOnly = True
        Me.txtActionDescription.Size = New System.Drawing.Size(292, 59)
        Me.txtActionDescription.TabIndex = 0
        Me.txtActionDescription.Text = ""
        Me.ToolTipText.SetToolTip(Me.txtActionDescription, "Informationen zu einer Aktion")
        '
        'SplitContainer2
        '
        Me.SplitContainer2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.SplitContainer5)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.splitActionPropertyAndVariables)
        Me.SplitContainer2.Size = New System.Drawing.Size(892, 478)
        Me.SplitContainer2.SplitterDistance = 608
        Me.SplitContainer2.TabIndex = 0
        '
        'SplitContainer5
        '
        Me.SplitContainer5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer5.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer5.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer5.Name = "SplitContainer5"
        Me.SplitContainer5.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer5.Panel1
        '
        Me.SplitContainer5.Panel1.Controls.Add(Me.atJob)
        '
        'SplitContainer5.Panel2
        '
        Me.SplitContainer5.Panel2.Controls.Add(Me.ElementHostNlogViewer)
        Me.SplitContainer5.Size = New System.Drawing.Size(608, 478)
        Me.SplitContainer5.SplitterDistance = 355
        Me.SplitContainer5.TabIndex = 0
        '
        'atJob
        '
        Me.atJob.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline
        Me.atJob.AllowDrop = True
        Me.atJob.BackColor = System.Drawing.SystemColors.Window
        Me.atJob.BackgroundStyle.Class = "TreeBorderKey"
        Me.atJob.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.atJob.CellEdit = True
        Me.atJob.CheckBoxImageChecked = My.Resources.Resources.Checkbox_checked
        Me.atJob.CheckBoxImageUnChecked = My.Resources.Resources.Checkbox_Unchecked
        Me.atJob.Columns.Add(Me.colJobAction)
        Me.atJob.Columns.Add(Me.colJobHalt)
        Me.atJob.Columns.Add(Me.colJobRowNr)
        Me.atJob.Columns.Add(Me.colJobEnabled)
        Me.atJob.Columns.Add(Me.colJobIgnoreError)
        Me.atJob.Columns.Add(Me.colJobUseTimeout)
        Me.atJob.Columns.Add(Me.colJobDescription)
        Me.atJob.Columns.Add(Me.colJobSucceed)
        Me.atJob.Columns.Add(Me.colJobMessage)
        Me.atJob.Columns.Add(Me.colJobReadOnlyForUser)
        Me.atJob.ContextMenuStrip = Me.cmsJob
        Me.atJob.Dock = System.Windows.Forms.DockStyle.Fill
        Me.atJob.DragDropNodeCopyEnabled = False
        Me.atJob.GridColumnLines = False
        Me.atJob.ImageList = Me.ImageList1
        Me.atJob.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.atJob.Location = New System.Drawing.Point(0, 0)
        Me.atJob.MultiSelect = True
        Me.atJob.Name = "atJob"
        Me.atJob.NodeStyle = Me.ElementStyle2
        Me.atJob.ParentFieldNames = "ID, Parent"
        Me.atJob.PathSeparator = ";"
        Me.atJob.RefreshEnabled = True
        Me.atJob.Size = New System.Drawing.Size(604, 351)
        Me.atJob.Styles.Add(Me.ElementStyle2)
        Me.atJob.TabIndex = 6
        Me.atJob.Text = "AdvTree1"
        '
        'colJobAction
        '
        Me.colJobAction.ColumnName = "Action"
        Me.colJobAction.DataFieldName = "Title"
        Me.colJobAction.Name = "colJobAction"
        Me.colJobAction.SortingEnabled = False
        Me.colJobAction.Text = "Aktion"
        Me.colJobAction.Width.Absolute = 150
        '
        'colJobHalt
        '
        Me.colJobHalt.ColumnName = "Halt"
        Me.colJobHalt.DataFieldName = "Halt"
        Me.colJobHalt.Name = "colJobHalt"
        Me.colJobHalt.SortingEnabled = False
        Me.colJobHalt.Text = "H"
        Me.colJobHalt.Tooltip = "Haltepunkt"
        Me.colJobHalt.Width.Absolute = 20
        '
        'colJobRowNr
        '
        Me.colJobRowNr.ColumnName = "RowNr"
        Me.colJobRowNr.DataFieldName = "RowNr"
        Me.colJobRowNr.Editable = False
        Me.colJobRowNr.Name = "colJobRowNr"
        Me.colJobRowNr.SortingEnabled = False
        Me.colJobRowNr.Text = "#"
        Me.colJobRowNr.Tooltip = "Zeilennummer"
        Me.colJobRowNr.Width.Absolute = 28
        '
        'colJobEnabled
        '
        Me.colJobEnabled.ColumnName = "Enabled"
        Me.colJobEnabled.DataFieldName = "Enabled"
        Me.colJobEnabled.Name = "colJobEnabled"
        Me.colJobEnabled.SortingEnabled = False
        Me.colJobEnabled.Text = "Ausführen"
        Me.colJobEnabled.Width.Absolute = 60
        '
        'colJobIgnoreError
        '
        Me.colJobIgnoreError.ColumnName = "IgnoreError"
        Me.colJobIgnoreError.DataFieldName = "IgnoreError"
        Me.colJobIgnoreError.Name = "colJobIgnoreError"
        Me.colJobIgnoreError.SortingEnabled = False
        Me.colJobIgnoreError.Text = "ignoriere Fehler"
        Me.colJobIgnoreError.Width.Absolute = 85
        '
        'colJobUseTimeout
        '
        Me.colJobUseTimeout.ColumnName = "UseTimeout"
        Me.colJobUseTimeout.DataFieldName = "UseTimeout"
        Me.colJobUseTimeout.Name = "colJobUseTimeout"
        Me.colJobUseTimeout.SortingEnabled = False
        Me.colJobUseTimeout.Text = "benutze Timeout"
        Me.colJobUseTimeout.Width.Absolute = 87
        '
        'colJobDescription
        '
        Me.colJobDescription.ColumnName = "Description"
        Me.colJobDescription.DataFieldName = "Description"
        Me.colJobDescription.Name = "colJobDescription"
        Me.colJobDescription.SortingEnabled = False
        Me.colJobDescription.Text = "Information"
        Me.colJobDescription.Visible = False
        Me.colJobDescription.Width.Absolute = 150
        '
        'colJobSucceed
        '
        Me.colJobSucceed.ColumnName = "Succeed"
        Me.colJobSucceed.DataFieldName = "Succeed"
        Me.colJobSucceed.Editable = False
        Me.colJobSucceed.Name = "colJobSucceed"
        Me.colJobSucceed.SortingEnabled = False
        Me.colJobSucceed.Text = "Erfolgreich"
        Me.colJobSucceed.Width.Absolute = 60
        '
        'colJobMessage
        '
        Me.colJobMessage.ColumnName = "Message"
        Me.colJobMessage.DataFieldName = "Message"
        Me.colJobMessage.Editable = False
        Me.colJobMessage.Name = "colJobMessage"
        Me.colJobMessage.SortingEnabled = False
        Me.colJobMessage.Text = "Nachricht"
        Me.colJobMessage.Width.Absolute = 150
        '
        'colJobReadOnlyForUser
        '
        Me.colJobReadOnlyForUser.ColumnName = "ReadOnlyForUser"
        Me.colJobReadOnlyForUser.DataFieldName = "ReadOnlyForUser"
        Me.colJobReadOnlyForUser.Name = "colJobReadOnlyForUser"
        Me.colJobReadOnlyForUser.SortingEnabled = False
        Me.colJobReadOnlyForUser.Text = "Schreibgeschützt"
        Me.colJobReadOnlyForUser.Width.Absolute = 90
        '
        'cmsJob
        '
        Me.cmsJob.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.cmsJob.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmsCut, Me.cmsCopy, Me.cmsPaste, Me.cmsDelete, Me.ToolStripSeparator3, Me.cmsPasteFromFile, Me.cmsOpenJob})
        Me.cmsJob.Name = "cmsJob"
        Me.cmsJob.Size = New System.Drawing.Size(202, 190)
        '
        'cmsCut
        '
        Me.cmsCut.Image = My.Resources.Resources.Cut_16x
        Me.cmsCut.Name = "cmsCut"
        Me.cmsCut.Size = New System.Drawing.Size(201, 30)
        Me.cmsCut.Text = "Ausschneiden"
        '
        'cmsCopy
        '
        Me.cmsCopy.Image = My.Resources.Resources.Copy_16x
        Me.cmsCopy.Name = "cmsCopy"
        Me.cmsCopy.Size = New System.Drawing.Size(201, 30)
        Me.cmsCopy.Text = "Kopieren"
        '
        'cmsPaste
        '
        Me.cmsPaste.Image = My.Resources.Resources.Paste_16x
        Me.cmsPaste.Name = "cmsPaste"
        Me.cmsPaste.Size = New System.Drawing.Size(201, 30)
        Me.cmsPaste.Text = "Einfügen"
        '
        'cmsDelete
        '
        Me.cmsDelete.Image = My.Resources.Resources.Delete_16x
        Me.cmsDelete.Name = "cmsDelete"
        Me.cmsDelete.Size = New System.Drawing.Size(201, 30)
        Me.cmsDelete.Text = "Löschen"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(198, 6)
        '
        'cmsPasteFromFile
        '
        Me.cmsPasteFromFile.Name = "cmsPasteFromFile"
        Me.cmsPasteFromFile.Size = New System.Drawing.Size(201, 30)
        Me.cmsPasteFromFile.Text = "Job aus Datei einfügen"
        '
        'cmsOpenJob
        '
        Me.cmsOpenJob.Name = "cmsOpenJob"
        Me.cmsOpenJob.Size = New System.Drawing.Size(201, 30)
        Me.cmsOpenJob.Text = "Job öffnen"
        Me.cmsOpenJob.Visible = False
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Actions.Common.Folder")
        Me.ImageList1.Images.SetKeyName(1, "Breakpoint_16x.png")
        '
        'ElementStyle2
        '
        Me.ElementStyle2.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle2.Name = "ElementStyle2"
        Me.ElementStyle2.PaddingBottom = 1
        Me.ElementStyle2.PaddingLeft = 1
        Me.ElementStyle2.PaddingRight = 1
        Me.ElementStyle2.PaddingTop = 1
        Me.ElementStyle2.TextColor = System.Drawing.SystemColors.ControlText
        '
        'ElementHostNlogViewer
        '
        Me.ElementHostNlogViewer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ElementHostNlogViewer.Location = New System.Drawing.Point(0, 0)
        Me.ElementHostNlogViewer.Name = "ElementHostNlogViewer"
        Me.ElementHostNlogViewer.Size = New System.Drawing.Size(604, 115)
        Me.ElementHostNlogViewer.TabIndex = 1
        Me.ElementHostNlogViewer.Text = "ElementHost1"
        '
        'splitActionPropertyAndVariables
        '
        Me.splitActionPropertyAndVariables.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.splitActionPropertyAndVariables.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitActionPropertyAndVariables.Location = New System.Drawing.Point(0, 0)
        Me.splitActionPropertyAndVariables.Name = "splitActionPropertyAndVariables"
        Me.splitActionPropertyAndVariables.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitActionPropertyAndVariables.Panel1
        '
        Me.splitActionPropertyAndVariables.Panel1.Controls.Add(Me.splitActionPropertyAndDescription)
        '
        'splitActionPropertyAndVariables.Panel2
        '
        Me.splitActionPropertyAndVariables.Panel2.Controls.Add(Me.ParameterTree1)
        Me.splitActionPropertyAndVariables.Size = New System.Drawing.Size(280, 478)
        Me.splitActionPropertyAndVariables.SplitterDistance = 350
        Me.splitActionPropertyAndVariables.TabIndex = 0
        '
        'splitActionPropertyAndDescription
        '
        Me.splitActionPropertyAndDescription.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitActionPropertyAndDescription.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.splitActionPropertyAndDescription.Location = New System.Drawing.Point(0, 0)
        Me.splitActionPropertyAndDescription.Name = "splitActionPropertyAndDescription"
        Me.splitActionPropertyAndDescription.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitActionPropertyAndDescription.Panel1
        '
        Me.splitActionPropertyAndDescription.Panel1.Controls.Add(Me.cmdEditor)
        Me.splitActionPropertyAndDescription.Panel1.Controls.Add(Me.PropertyGrid1)
        Me.splitActionPropertyAndDescription.Panel2Collapsed = True
        Me.splitActionPropertyAndDescription.Size = New System.Drawing.Size(276, 346)
        Me.splitActionPropertyAndDescription.SplitterDistance = 265
        Me.splitActionPropertyAndDescription.TabIndex = 8
        '
        'cmdEditor
        '
        Me.cmdEditor.BackColor = System.Drawing.Color.Transparent
        Me.cmdEditor.Enabled = False
        Me.cmdEditor.FlatAppearance.BorderSize = 0
        Me.cmdEditor.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.cmdEditor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdEditor.Image = My.Resources.Resources.SyntaxEditor_16x
        Me.cmdEditor.Location = New System.Drawing.Point(98, 1)
        Me.cmdEditor.Name = "cmdEditor"
        Me.cmdEditor.Size = New System.Drawing.Size(23, 21)
        Me.cmdEditor.TabIndex = 8
        Me.ToolTipText.SetToolTip(Me.cmdEditor, "Syntax Editor (STRG-E)")
        Me.cmdEditor.UseVisualStyleBackColor = False
        '
        'PropertyGrid1
        '
        Me.PropertyGrid1.CategoryForeColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.PropertyGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropertyGrid1.Location = New System.Drawing.Point(0, 0)
        Me.PropertyGrid1.Name = "PropertyGrid1"
        Me.PropertyGrid1.Size = New System.Drawing.Size(276, 346)
        Me.PropertyGrid1.TabIndex = 7
        Me.ToolTipText.SetToolTip(Me.PropertyGrid1, "Einstellungen zu einzelnen Aktionen des Jobs")
        '
        'ParameterTree1
        '
        Me.ParameterTree1.DataSource = Nothing
        Me.ParameterTree1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ParameterTree1.Location = New System.Drawing.Point(0, 0)
        Me.ParameterTree1.Name = "ParameterTree1"
        Me.ParameterTree1.ParameterStyle = QuateTor.ParameterTree.ParameterStyleEnum.VariableList
        Me.ParameterTree1.Size = New System.Drawing.Size(276, 120)
        Me.ParameterTree1.TabIndex = 7
        '
        'JobForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1216, 502)
        Me.ControlBox = False
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "JobForm"
        Me.ShowInTaskbar = False
        Me.Text = "Job"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        Me.TableLayoutPanelActions.ResumeLayout(False)
        CType(Me.atActions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanelSearch.ResumeLayout(False)
        Me.TableLayoutPanelSearch.PerformLayout()
        CType(Me.picSearch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer5.Panel1.ResumeLayout(False)
        Me.SplitContainer5.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer5.ResumeLayout(False)
        CType(Me.atJob, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsJob.ResumeLayout(False)
        Me.splitActionPropertyAndVariables.Panel1.ResumeLayout(False)
        Me.splitActionPropertyAndVariables.Panel2.ResumeLayout(False)
        CType(Me.splitActionPropertyAndVariables, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitActionPropertyAndVariables.ResumeLayout(False)
        Me.splitActionPropertyAndDescription.Panel1.ResumeLayout(False)
        CType(Me.splitActionPropertyAndDescription, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitActionPropertyAndDescription.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
