''' <summary>
''' Options of the admin: the ViewBox database (server, login, database - checked or created on the
''' server) and the environment (language, admin password). ShowDataSourceDialog shows the database part
''' alone, as long as the database cannot be reached. DatasourceChanged tells whether OK changed the
''' connection.
''' </summary>
Public Class OptionsForm
    Inherits Form

    Private ReadOnly txtDbServer As New TextBox, txtDbUser As New TextBox, txtDbPassword As New TextBox With {.UseSystemPasswordChar = True}
    Private ReadOnly chkDbWindowsAuthentication As New CheckBox With {.AutoSize = True}
    Private ReadOnly cboDbDatabase As New ComboBox
    Private ReadOnly cmdCheckDatabase As New Button With {.AutoSize = True}
    Private ReadOnly cboLanguage As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Private ReadOnly chkAdminProtection As New CheckBox With {.AutoSize = True}
    Private ReadOnly txtAdminPwd1 As New TextBox With {.UseSystemPasswordChar = True}, txtAdminPwd2 As New TextBox With {.UseSystemPasswordChar = True}
    Private ReadOnly fraEnvironment As New GroupBox With {.Dock = DockStyle.Fill}
    ''' <summary>
    ''' Culture names stored as ViewBoxUserSettings.Language. cboLanguage's items are built from
    ''' this array in the same order, so a list index is an index into it. The first entry is shown
    ''' as the same-as-Windows item.
    ''' </summary>
    Private ReadOnly _languages As String() = {"", "de-DE", "en-US"}
    ''' <summary>
    ''' Created anew on each load from the stored settings. It collects the edited connection for
    ''' GetDatabases, the database check and the final Save.
    ''' </summary>
    Private _datasource As DataSourceViewBox

    ''' <summary>
    ''' Reset on load. OK sets it when server, database, Windows authentication, user or password
    ''' differ from ViewBoxSettings.
    ''' </summary>
    Public Property DatasourceChanged As Boolean

    Public Sub New()
        Text = My.Resources.Language.OptionsForm_Title
        FormBorderStyle = FormBorderStyle.FixedDialog : MaximizeBox = False : MinimizeBox = False : ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(460, 420)
        ' The database group takes a fixed height at the top, and the environment group fills what
        ' is left above the buttons.
        Dim fraDatabase As New GroupBox With {.Text = My.Resources.Language.OptionsForm_nodeDatabase & " / " & My.Resources.Language.OptionsForm_nodeDatabaseLogin, .Dock = DockStyle.Top, .Height = 200}
        fraDatabase.Controls.Add(Grid({My.Resources.Language.OptionsForm_lblDbServer, txtDbServer}, {My.Resources.Language.OptionsForm_lblDbWindowsAuthentication, chkDbWindowsAuthentication},
                                      {My.Resources.Language.OptionsForm_lblDbUser, txtDbUser}, {My.Resources.Language.OptionsForm_lblDbPassword, txtDbPassword},
                                      {My.Resources.Language.OptionsForm_lblDbDatabase, cboDbDatabase}, {"", cmdCheckDatabase}))
        fraEnvironment.Text = My.Resources.Language.OptionsForm_nodeEnviroment & " / " & My.Resources.Language.OptionsForm_nodeEnviromentGerneral
        chkAdminProtection.Text = My.Resources.Language.OptionsForm_fraAdminProtection
        fraEnvironment.Controls.Add(Grid({My.Resources.Language.OptionsForm_lblLanguage, cboLanguage}, {My.Resources.Language.OptionsForm_lblAdminProtection, chkAdminProtection},
                                         {My.Resources.Language.OptionsForm_lblAdminPwd1, txtAdminPwd1}, {My.Resources.Language.OptionsForm_lblAdminPwd2, txtAdminPwd2}))
        cmdCheckDatabase.Text = My.Resources.Language.OptionsForm_cmdCheckDatabase
        cboLanguage.Items.AddRange(_languages.Select(Function(l) If(l = "", My.Resources.Language.LanguageItems_SameAsMicrosoftWindows, New Globalization.CultureInfo(l).NativeName)).ToArray())
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft}
        Dim cmdCancel As New Button With {.Text = "Abbrechen", .DialogResult = DialogResult.Cancel}
        Dim cmdOk As New Button With {.Text = "OK"}
        buttons.Controls.AddRange({cmdCancel, cmdOk})
        ' The control added last is docked first. So the buttons take the bottom, the database
        ' group the top, and fraEnvironment fills the space between.
        Controls.AddRange({fraEnvironment, fraDatabase, buttons})
        AcceptButton = cmdOk : CancelButton = cmdCancel
        AddHandler cmdOk.Click, AddressOf cmdOk_Click
        AddHandler cmdCheckDatabase.Click, AddressOf cmdCheckDatabase_Click
        AddHandler cboDbDatabase.DropDown, AddressOf cboDbDatabase_DropDown
        AddHandler cboDbDatabase.SelectionChangeCommitted, AddressOf cboDbDatabase_SelectionChangeCommitted
        ' With Windows authentication the login boxes are disabled. Their text is still copied
        ' into the data source.
        AddHandler chkDbWindowsAuthentication.CheckedChanged, Sub()
                                                                   txtDbUser.Enabled = Not chkDbWindowsAuthentication.Checked
                                                                   txtDbPassword.Enabled = txtDbUser.Enabled
                                                               End Sub
    End Sub

    ''' <summary>
    ''' Each pair of label text and control is added left to right, so the two-column table wraps
    ''' them into one row per pair. Text boxes and combo boxes stretch over the space after the
    ''' 170-pixel label column.
    ''' </summary>
    Private Shared Function Grid(ParamArray rows As Object()()) As TableLayoutPanel
        Dim t As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .Padding = New Padding(6)}
        t.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 170))
        t.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
        For Each r In rows
            t.Controls.Add(New Label With {.Text = CStr(r(0)), .AutoSize = True, .Anchor = AnchorStyles.Left})
            Dim c = CType(r(1), Control)
            If TypeOf c Is TextBox OrElse TypeOf c Is ComboBox Then c.Dock = DockStyle.Fill
            t.Controls.Add(c)
        Next
        Return t
    End Function

    ''' <summary>The database part alone: shown until the database can be reached.</summary>
    Public Function ShowDataSourceDialog() As DialogResult
        ' OnLoad keeps the group's Enabled state, so disabling it before ShowDialog hides the
        ' environment part. Finally enables it again for the next, full showing.
        fraEnvironment.Enabled = False
        Try
            Return ShowDialog()
        Finally
            fraEnvironment.Enabled = True
        End Try
    End Function

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        DatasourceChanged = False
        _datasource = New DataSourceViewBox()
        txtDbServer.Text = _datasource.Server
        chkDbWindowsAuthentication.Checked = _datasource.WindowsAuthentication
        txtDbUser.Text = _datasource.User
        txtDbPassword.Text = _datasource.Password
        cboDbDatabase.Text = _datasource.Database
        ' A stored language not in the list gives -1. Math.Max turns that into 0, the
        ' same-as-Windows entry.
        cboLanguage.SelectedIndex = Math.Max(0, Array.IndexOf(_languages, ViewBoxUserSettings.Language))
        ' The admin password lives in the database: only while it is reachable.
        fraEnvironment.Enabled = fraEnvironment.Enabled AndAlso ViewBoxSettings.Initialized
        ' AnglicAndAlso only reads AdminProtection.Protection while the group is enabled, so
        ' nothing is read from an unreachable database.
        chkAdminProtection.Checked = fraEnvironment.Enabled AndAlso AdminProtection.Protection
        ' The password boxes start empty on each load. OK sets a new password only when the first
        ' box holds text.
        txtAdminPwd1.Text = "" : txtAdminPwd2.Text = ""
    End Sub

    ''' <summary>
    ''' Copies the boxes into _datasource. Listing, checking and saving call it first, so they use
    ''' the current input.
    ''' </summary>
    Private Sub ToDatasource()
        _datasource.Server = txtDbServer.Text
        _datasource.WindowsAuthentication = chkDbWindowsAuthentication.Checked
        _datasource.User = txtDbUser.Text
        _datasource.Password = txtDbPassword.Text
        _datasource.Database = cboDbDatabase.Text
    End Sub

    ''' <summary>
    ''' The list is rebuilt from the server on each opening, with the new-database entry at index 0.
    ''' The typed text is restored after the items are replaced.
    ''' </summary>
    Private Sub cboDbDatabase_DropDown(sender As Object, e As EventArgs)
        ToDatasource()
        Dim text = cboDbDatabase.Text
        cboDbDatabase.Items.Clear()
        cboDbDatabase.Items.Add(My.Resources.Language.OptionsForm_cboDbDatabase_NewDatabase)
        cboDbDatabase.Items.AddRange(_datasource.GetDatabases().ToArray())
        cboDbDatabase.Text = text
    End Sub

    Private Sub cboDbDatabase_SelectionChangeCommitted(sender As Object, e As EventArgs)
        ' Only choosing the new-database entry, at index 0, asks for a name.
        If cboDbDatabase.SelectedIndex <> 0 Then Return
        ' InputBox returns an empty string on Cancel, so Cancel and a blank name both end up in
        ' the fallback below.
        Dim name = InputBox(My.Resources.Language.OptionsForm_Msg_NameOfTheNewDatabase, My.Resources.Language.Global_Title).Trim
        ' The text change is deferred until the current selection event has finished.
        BeginInvoke(Sub()
                        ' A name that matches a listed database, ignoring case and skipping the
                        ' new-database entry, brings a warning. It is still put into the box.
                        If name.Length > 0 AndAlso cboDbDatabase.Items.Cast(Of Object).Skip(1).Any(Function(i) String.Equals(CStr(i), name, StringComparison.OrdinalIgnoreCase)) Then
                            MsgBox(My.Resources.Language.OptionsForm_Msg_DatabaseAlreadyExists, MsgBoxStyle.Exclamation, My.Resources.Language.Global_Title)
                        End If
                        cboDbDatabase.SelectedIndex = -1
                        ' The fallback is _datasource.Database, which DropDown set to the box's
                        ' text when the list was opened.
                        cboDbDatabase.Text = If(name.Length > 0, name, _datasource.Database)
                    End Sub)
    End Sub

    ''' <summary>Checks the database and creates it with its tables where missing.</summary>
    Private Sub cmdCheckDatabase_Click(sender As Object, e As EventArgs)
        ToDatasource()
        ' The success message appears only when DbCheckOrCreate returns True.
        If _datasource.DbCheckOrCreate(DataSourceViewBox.DbCheck.CheckAndCreateWithMessage) Then
            MsgBox(My.Resources.Language.OptionsForm_Msg_ConnectionOk, MsgBoxStyle.Information, My.Resources.Language.Global_Title)
        End If
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs)
        ' With mismatched passwords the dialog stays open and nothing is saved. The check is
        ' skipped while the environment part is disabled.
        If fraEnvironment.Enabled AndAlso txtAdminPwd1.Text <> txtAdminPwd2.Text Then
            MsgBox(My.Resources.Language.OptionsForm_Msg_PasswordsNotEqual, MsgBoxStyle.Exclamation, My.Resources.Language.Global_Title)
            Return
        End If
        ToDatasource()
        ' This is compared before Save, against the stored ViewBoxSettings, so it tells whether
        ' the connection now differs from the one in use.
        DatasourceChanged = _datasource.Server <> ViewBoxSettings.Server OrElse _datasource.Database <> ViewBoxSettings.Database OrElse
            _datasource.WindowsAuthentication <> ViewBoxSettings.WindowsAuthentication OrElse _datasource.User <> ViewBoxSettings.User OrElse
            _datasource.Password <> ViewBoxSettings.Password
        _datasource.Save()
        ' If no language is selected (-1), Math.Max turns it into index 0, the same-as-Windows
        ' entry.
        ViewBoxUserSettings.Language = _languages(Math.Max(0, cboLanguage.SelectedIndex))
        ViewBoxUserSettings.Save()
        ' Admin protection is written only when the connection stayed the same. After a change,
        ' the form's protection values came from the previous settings.
        If fraEnvironment.Enabled AndAlso Not DatasourceChanged Then
            AdminProtection.Protection = chkAdminProtection.Checked
            If txtAdminPwd1.Text.Length > 0 Then AdminProtection.SetPassword(txtAdminPwd1.Text)
            AdminProtection.Write()
        End If
        ' The OK button has no DialogResult of its own, so the result is set here, only after the
        ' checks have passed.
        DialogResult = DialogResult.OK
        Close()
    End Sub

End Class
