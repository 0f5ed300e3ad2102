Imports System.ComponentModel

''' <summary>
''' The options dialog of Tools > Options: environment (general settings of Options.Environment,
''' the job database of QuateTorSettings) and runtime (the variables of QuateTorSettings). The
''' caller writes Options to My.Settings when the dialog returns OK.
''' </summary>
Public Class FormOptionen
    Inherits Form

    ''' <summary>
    ''' The left tree picks the page: each leaf node's Tag holds the panel it shows.
    ''' </summary>
    Private ReadOnly tvOptions As New NativeTreeView With {.Dock = DockStyle.Left, .Width = 170, .HideSelection = False}
    Private ReadOnly pnlPages As New Panel With {.Dock = DockStyle.Fill, .Padding = New Padding(8)}
    ''' <summary>
    ''' Right to left, so Cancel, added first, sits at the right edge and OK to its left.
    ''' </summary>
    Private ReadOnly pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 36, .Padding = New Padding(4)}
    ''' <summary>
    ''' Only Cancel closes by its DialogResult. OK has none and closes in CmdOK_Click, after
    ''' everything is written.
    ''' </summary>
    Private ReadOnly cmdCancel As New Button With {.DialogResult = DialogResult.Cancel}
    Private ReadOnly cmdOK As New Button

    ' Environment / General
    Private ReadOnly pageGeneral As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .AutoSize = True}
    Private ReadOnly chkTopMost As New CheckBox With {.AutoSize = True}
    Private ReadOnly chkJobRunTracking As New CheckBox With {.AutoSize = True}
    Private ReadOnly lblGlobalTimeout As New Label With {.AutoSize = True, .Anchor = AnchorStyles.Left}
    ''' <summary>
    ''' Minimum stays at its default of 0, which is why ReadOptions raises negative timeouts to 0.
    ''' </summary>
    Private ReadOnly numGlobalTimeout As New NumericUpDown With {.Maximum = 999999, .Width = 90}
    Private ReadOnly lblLanguage As New Label With {.AutoSize = True, .Anchor = AnchorStyles.Left}
    Private ReadOnly cboLanguage As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 120}

    ' Environment / Database
    Private ReadOnly pageDatabase As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .AutoSize = True}
    Private ReadOnly lblDbInfo As New Label With {.AutoSize = True, .Font = New Font(DefaultFont, FontStyle.Bold)}
    Private ReadOnly lblDbServer As New Label With {.AutoSize = True, .Anchor = AnchorStyles.Left}
    Private ReadOnly txtDbServer As New TextBox With {.Width = 220}
    Private ReadOnly lblIntegratedSecurity As New Label With {.AutoSize = True, .Anchor = AnchorStyles.Left}
    Private ReadOnly chkIntegratedSecurity As New CheckBox With {.AutoSize = True}
    Private ReadOnly lblDbUser As New Label With {.AutoSize = True, .Anchor = AnchorStyles.Left}
    Private ReadOnly txtDbUser As New TextBox With {.Width = 220}
    Private ReadOnly lblDbPassword As New Label With {.AutoSize = True, .Anchor = AnchorStyles.Left}
    Private ReadOnly txtDbPassword As New TextBox With {.Width = 220, .UseSystemPasswordChar = True}
    Private ReadOnly lblDbDatabase As New Label With {.AutoSize = True, .Anchor = AnchorStyles.Left}
    Private ReadOnly cboDbDatabase As New ComboBox With {.Width = 220}
    Private ReadOnly chkDbCheckOnStart As New CheckBox With {.AutoSize = True}
    Private ReadOnly cmdDbCheck As New Button With {.AutoSize = True}

    ' Runtime / Local
    Private ReadOnly pageVariables As New Panel With {.Dock = DockStyle.Fill}
    Private ReadOnly lblVariables As New Label With {.Dock = DockStyle.Top, .Height = 20}
    Private ReadOnly dgvVariables As New DataGridView With {.Dock = DockStyle.Fill, .AutoGenerateColumns = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
    Private ReadOnly colKey As New DataGridViewTextBoxColumn With {.DataPropertyName = "Key"}
    Private ReadOnly colValue As New DataGridViewTextBoxColumn With {.DataPropertyName = "Value"}
    ''' <summary>
    ''' With Fill sizing the weights are 100, 100 and 30, so Static gets 30/230, about 13 percent of
    ''' the width.
    ''' </summary>
    Private ReadOnly colStatic As New DataGridViewCheckBoxColumn With {.DataPropertyName = "Static", .FillWeight = 30}
    ''' <summary>
    ''' Filled once by ReadOptions in the constructor and edited through the grid; OK turns the rows
    ''' back into QuateTorSettings variables.
    ''' </summary>
    Private ReadOnly _variables As New BindingList(Of VarData)

    ''' <summary>One row of the variables grid.</summary>
    Private Class VarData
        ''' <summary>
        ''' Key and Value start empty so a new row never holds Nothing.
        ''' </summary>
        Public Property Key As String = ""
        Public Property Value As String = ""
        Public Property [Static] As Boolean
    End Class

    Public Sub New()
        Text = My.Resources.Language.FormOptionen_Title
        ClientSize = New Size(620, 400)
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        MaximizeBox = False
        ShowInTaskbar = False
        cmdOK.Text = My.Resources.Language.Cmd_OK
        cmdCancel.Text = My.Resources.Language.Cmd_Cancel
        AcceptButton = cmdOK
        CancelButton = cmdCancel
        pnlButtons.Controls.AddRange({cmdCancel, cmdOK})

        ' Group nodes have no Tag; TvOptions_AfterSelect shows their first child's page instead.
        Dim nodeEnvironment = tvOptions.Nodes.Add("nodeEnvironment", My.Resources.Language.FormOptionen_nodeEnvironment)
        nodeEnvironment.Nodes.Add("nodeEnvironmentGeneral", My.Resources.Language.FormOptionen_nodeEnvironmentGerneral).Tag = pageGeneral
        nodeEnvironment.Nodes.Add("nodeEnvironmentDatabase", My.Resources.Language.FormOptionen_nodeEnvironmentDatabase).Tag = pageDatabase
        Dim nodeRuntime = tvOptions.Nodes.Add("nodeRuntime", My.Resources.Language.FormOptionen_nodeRuntime)
        nodeRuntime.Nodes.Add("nodeRuntimeLocal", My.Resources.Language.FormOptionen_nodeRuntimeLocal).Tag = pageVariables
        tvOptions.ExpandAll()

        chkTopMost.Text = My.Resources.Language.FormOptionen_chkTopMost
        chkJobRunTracking.Text = My.Resources.Language.FormOptionen_chkJobRunTracking
        lblGlobalTimeout.Text = My.Resources.Language.FormOptionen_lblGlobalTimeout
        lblLanguage.Text = My.Resources.Language.FormOptionen_lblLanguage
        ' The empty entry stands for no chosen language; ReadOptions adds a stored language that
        ' is not in this list.
        cboLanguage.Items.AddRange({"", "de-DE", "en-US"})
        AddRow(pageGeneral, chkTopMost, Nothing)
        AddRow(pageGeneral, chkJobRunTracking, Nothing)
        AddRow(pageGeneral, lblGlobalTimeout, numGlobalTimeout)
        AddRow(pageGeneral, lblLanguage, cboLanguage)

        lblDbInfo.Text = My.Resources.Language.FormOptionen_lblDbInfo
        lblDbServer.Text = My.Resources.Language.FormOptionen_lblDbServer
        lblIntegratedSecurity.Text = My.Resources.Language.FormOptionen_lblIntegratedSecurity
        lblDbUser.Text = My.Resources.Language.FormOptionen_lblDbUser
        lblDbPassword.Text = My.Resources.Language.FormOptionen_lblDbPassword
        lblDbDatabase.Text = My.Resources.Language.FormOptionen_lblDbDatabase
        chkDbCheckOnStart.Text = My.Resources.Language.FormOptionen_chkDbCheckOnStart
        cmdDbCheck.Text = My.Resources.Language.FormOptionen_cmdDbCheck
        AddRow(pageDatabase, lblDbInfo, Nothing)
        AddRow(pageDatabase, lblDbServer, txtDbServer)
        AddRow(pageDatabase, lblIntegratedSecurity, chkIntegratedSecurity)
        AddRow(pageDatabase, lblDbUser, txtDbUser)
        AddRow(pageDatabase, lblDbPassword, txtDbPassword)
        AddRow(pageDatabase, lblDbDatabase, cboDbDatabase)
        AddRow(pageDatabase, chkDbCheckOnStart, Nothing)
        AddRow(pageDatabase, cmdDbCheck, Nothing)

        lblVariables.Text = My.Resources.Language.FormOptionen_lblVariables
        colKey.HeaderText = My.Resources.Language.FormOptionen_colKey
        colValue.HeaderText = My.Resources.Language.FormOptionen_colValue
        colStatic.HeaderText = My.Resources.Language.FormOptionen_colStatic
        colStatic.ToolTipText = My.Resources.Language.FormOptionen_colStaticT
        dgvVariables.Columns.AddRange({colKey, colValue, colStatic})
        pageVariables.Controls.Add(dgvVariables)
        ' The label is added after the grid, so it docks at the top first and the grid fills the
        ' space below.
        pageVariables.Controls.Add(lblVariables)

        ' All three pages lie in the same place and all are visible until the tree selects a node
        ' and hides all but one.
        pnlPages.Controls.AddRange({pageGeneral, pageDatabase, pageVariables})
        Controls.Add(pnlPages)
        Controls.Add(tvOptions)
        ' Added last, so the button panel docks first and spans the whole bottom; the tree then
        ' takes the left and the pages fill the rest.
        Controls.Add(pnlButtons)
        AddHandler tvOptions.AfterSelect, AddressOf TvOptions_AfterSelect
        AddHandler cmdOK.Click, AddressOf CmdOK_Click
        AddHandler cmdDbCheck.Click, AddressOf CmdDbCheck_Click
        ' Windows authentication needs no user or password, so both boxes are disabled while it is
        ' checked.
        AddHandler chkIntegratedSecurity.CheckedChanged, Sub()
                                                             txtDbUser.Enabled = Not chkIntegratedSecurity.Checked
                                                             txtDbPassword.Enabled = Not chkIntegratedSecurity.Checked
                                                         End Sub
        AddHandler cboDbDatabase.DropDown, AddressOf CboDbDatabase_DropDown
        AddHandler cboDbDatabase.SelectionChangeCommitted, AddressOf CboDbDatabase_SelectionChangeCommitted

        ' The controls are filled while the dialog is built, so each new instance shows the
        ' settings as they are then.
        ReadOptions()
        ' Selecting a node raises AfterSelect, which leaves only the general page visible.
        tvOptions.SelectedNode = nodeEnvironment.Nodes(0)
    End Sub

    Private Shared Sub AddRow(page As TableLayoutPanel, first As Control, second As Control)
        ' Each call adds one row to the table. A control with no partner spans both columns, e.g.
        ' a check box or a bold caption.
        Dim row = page.RowCount
        page.RowCount += 1
        page.Controls.Add(first, 0, row)
        If second Is Nothing Then
            page.SetColumnSpan(first, 2)
        Else
            page.Controls.Add(second, 1, row)
        End If
    End Sub

    Private Sub ReadOptions()
        With Options.Environment.General
            chkTopMost.Checked = .TopMost
            chkJobRunTracking.Checked = .JobRunTracking
            ' Negative timeouts become 0, because a value below the control's Minimum would throw.
            numGlobalTimeout.Value = Math.Max(0, .GlobalTimeout)
            ' A stored language that is not in the list, e.g. "fr-FR", is added as an entry, so
            ' the line below can select it and OK keeps it.
            If Not cboLanguage.Items.Contains(If(.Language, "")) Then cboLanguage.Items.Add(.Language)
            cboLanguage.SelectedItem = If(.Language, "")
        End With
        txtDbServer.Text = QuateTorSettings.DbServer
        cboDbDatabase.Text = QuateTorSettings.DbDatabase
        chkIntegratedSecurity.Checked = QuateTorSettings.DbIntegratedSecurity
        txtDbUser.Text = QuateTorSettings.DbUser
        txtDbPassword.Text = QuateTorSettings.DbPassword
        chkDbCheckOnStart.Checked = QuateTorSettings.DbCheckOnStart
        For Each v In QuateTorSettings.VariableGetList()
            _variables.Add(New VarData With {.Key = v.Key, .Value = v.Value, .Static = v.Static})
        Next
        ' Bound after filling, so the grid shows the loaded rows and writes edits straight into
        ' the VarData items.
        dgvVariables.DataSource = _variables
    End Sub

    Private Sub TvOptions_AfterSelect(sender As Object, e As TreeViewEventArgs)
        ' A group node shows the page of its first child.
        Dim page = TryCast(If(e.Node.Tag, e.Node.Nodes(0).Tag), Control)
        ' Exactly the chosen page is shown. A node whose Tag is no Control hides every page.
        For Each c As Control In pnlPages.Controls
            c.Visible = c Is page
        Next
    End Sub

    Private Sub CmdDbCheck_Click(sender As Object, e As EventArgs)
        ' False checks the database; the new-database path passes True. The message is shown only
        ' on success.
        If Options.DbCheckOrCreate(False, txtDbServer.Text, cboDbDatabase.Text, chkIntegratedSecurity.Checked, txtDbUser.Text, txtDbPassword.Text) Then
            MsgBox(My.Resources.Language.FormOptionen_Msg_ConnectionOk, MsgBoxStyle.Information, My.Resources.Language.Global_Title)
        End If
    End Sub

    ''' <summary>The databases of the server, and last the entry that creates a new one.</summary>
    Private Sub CboDbDatabase_DropDown(sender As Object, e As EventArgs)
        Dim current = cboDbDatabase.Text
        Dim ex As Exception = Nothing
        ' Errors come back through ex and are not shown here; the list holds whatever names were
        ' returned.
        Dim names = SOLROTIA.FrameWork.Common.SOLROTIATools.Database.GetList(txtDbServer.Text, chkIntegratedSecurity.Checked, txtDbUser.Text, txtDbPassword.Text, ex)
        cboDbDatabase.Items.Clear()
        cboDbDatabase.Items.AddRange(names.ToArray())
        cboDbDatabase.Items.Add(My.Resources.Language.FormOptionen_cboDbDatabase_NewDatabase)
        ' Clearing the items can clear the text, so the name typed before is put back.
        cboDbDatabase.Text = current
    End Sub

    Private Sub CboDbDatabase_SelectionChangeCommitted(sender As Object, e As EventArgs)
        ' Only the new-database entry goes further; picking an existing name just keeps it.
        If Not My.Resources.Language.FormOptionen_cboDbDatabase_NewDatabase.Equals(cboDbDatabase.SelectedItem) Then Return
        ' InputBox returns an empty string on Cancel; Trim turns a name of only spaces into empty
        ' too.
        Dim name = InputBox(My.Resources.Language.FormOptionen_Msg_NameOfTheNewDatabase, My.Resources.Language.Global_Title).Trim()
        ' Queued so it runs after the combo box has written the chosen entry's text, replacing it
        ' with the typed name, or with nothing after Cancel.
        BeginInvoke(Sub() cboDbDatabase.Text = name)
        If name.Length = 0 Then Return
        ' Checked, ignoring case, against the names loaded by the last drop-down, so "Jobs" is
        ' refused when "JOBS" is listed.
        If cboDbDatabase.Items.Cast(Of Object).Any(Function(i) String.Equals(CStr(i), name, StringComparison.OrdinalIgnoreCase)) Then
            MsgBox(My.Resources.Language.FormOptionen_Msg_DatabaseAlreadyExists, MsgBoxStyle.Exclamation, My.Resources.Language.Global_Title)
            Return
        End If
        ' Creates the database by the name typed, not by the combo's text, which is set only by
        ' the queued call.
        Options.DbCheckOrCreate(True, txtDbServer.Text, name, chkIntegratedSecurity.Checked, txtDbUser.Text, txtDbPassword.Text)
    End Sub

    ''' <summary>Writes the dialog into Options and QuateTorSettings and closes with OK.</summary>
    Private Sub CmdOK_Click(sender As Object, e As EventArgs)
        ' Commits a cell still being edited, so the last typed value reaches _variables before it
        ' is read.
        dgvVariables.EndEdit()
        ' Read before the new values are written, to compare them afterwards.
        Dim oldLanguage = Options.Environment.General.Language
        With Options.Environment.General
            .TopMost = chkTopMost.Checked
            .JobRunTracking = chkJobRunTracking.Checked
            .GlobalTimeout = CInt(numGlobalTimeout.Value)
            .Language = CStr(cboLanguage.SelectedItem)
        End With
        QuateTorSettings.DbServer = txtDbServer.Text
        QuateTorSettings.DbDatabase = cboDbDatabase.Text
        QuateTorSettings.DbIntegratedSecurity = chkIntegratedSecurity.Checked
        QuateTorSettings.DbUser = txtDbUser.Text
        QuateTorSettings.DbPassword = txtDbPassword.Text
        QuateTorSettings.DbCheckOnStart = chkDbCheckOnStart.Checked
        ' The stored variables are replaced as a whole: rows with a blank key are dropped, keys
        ' are trimmed and a Value of Nothing is stored as an empty string.
        QuateTorSettings.VariableClear()
        For Each v In _variables.Where(Function(x) Not String.IsNullOrWhiteSpace(x.Key))
            QuateTorSettings.Variable(v.Key.Trim()) = If(v.Value, "")
            QuateTorSettings.VariableStatic(v.Key.Trim()) = v.Static
        Next
        ' Saved here; the caller writes Options when the dialog returns OK.
        QuateTorSettings.Save()
        ' Nothing and "" count as the same language, so going from no stored language to the empty
        ' entry does not ask for a restart.
        If Not String.Equals(If(oldLanguage, ""), If(Options.Environment.General.Language, "")) Then
            MsgBox(My.Resources.Language.Options_Restart, MsgBoxStyle.Information, My.Resources.Language.Global_Title)
        End If
        ' Setting DialogResult closes the modal dialog. An exception above leaves it open.
        DialogResult = DialogResult.OK
    End Sub

End Class
