''' <summary>
''' The administrator's options: the language, and the global configuration's database (server,
''' login, database; a new database is created with the job list's tables).
''' </summary>
Public Class OptionsForm
    Inherits Form

    Private ReadOnly _language As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Private ReadOnly _pathToConfig As New TextBox With {.ReadOnly = True}
    Private ReadOnly _server As New TextBox
    Private ReadOnly _windowsAuthentication As New CheckBox
    Private ReadOnly _user As New TextBox
    Private ReadOnly _password As New TextBox With {.UseSystemPasswordChar = True}
    ''' <summary>
    ''' WithEvents so DropDown and SelectionChangeCommitted can reload and extend the list of
    ''' databases.
    ''' </summary>
    Private WithEvents _database As New ComboBox
    Private WithEvents _checkDatabase As New Button With {.Text = My.Resources.Language.OptionsForm_cmdCheckDatabase, .Width = 130}

    ''' <summary>True when OK changed the server, login or database.</summary>
    Public Property DatasourceChanged As Boolean

    Public Sub New()
        Text = My.Resources.Language.OptionsForm_Title
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False : MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(440, 330)
        ' Each GroupBox is placed by fixed bounds; AddRow puts its rows 28 pixels apart from y =
        ' 24 on.
        Dim environment As New GroupBox With {.Text = My.Resources.Language.OptionsForm_nodeEnvironment & " - " & My.Resources.Language.OptionsForm_nodeEnvironmentGerneral, .Bounds = New Rectangle(8, 8, 424, 56)}
        AddRow(environment, 24, My.Resources.Language.OptionsForm_lblLanguage, _language)
        Dim database As New GroupBox With {.Text = My.Resources.Language.OptionsForm_nodeGlobal & " - " & My.Resources.Language.OptionsForm_nodeGlobalSettings, .Bounds = New Rectangle(8, 72, 424, 216)}
        ' The caption is the file name itself, not a resource text; the box only shows
        ' JobListSettings.PathToConfig and cannot be edited.
        AddRow(database, 24, "JobListGlobal.config", _pathToConfig)
        AddRow(database, 52, My.Resources.Language.OptionsForm_lblDbServer, _server)
        AddRow(database, 80, My.Resources.Language.OptionsForm_lblDbWindowsAuthentication, _windowsAuthentication)
        AddRow(database, 108, My.Resources.Language.OptionsForm_lblDbUser, _user)
        AddRow(database, 136, My.Resources.Language.OptionsForm_lblDbPassword, _password)
        AddRow(database, 164, My.Resources.Language.OptionsForm_lblDbDatabase, _database)
        _checkDatabase.Location = New Point(286, 190)
        database.Controls.Add(_checkDatabase)
        Call New ToolTip().SetToolTip(_pathToConfig, My.Resources.Language.OptionsForm_txtPathToConfigT)
        ' OK and Cancel close the form by their DialogResult alone; the saving is done in
        ' FormClosed.
        Dim ok As New Button With {.Text = My.Resources.Language.Global_OK, .DialogResult = DialogResult.OK, .Bounds = New Rectangle(268, 296, 78, 26)}
        Dim cancel As New Button With {.Text = My.Resources.Language.Global_Cancel, .DialogResult = DialogResult.Cancel, .Bounds = New Rectangle(354, 296, 78, 26)}
        Controls.AddRange({environment, database, ok, cancel})
        AcceptButton = ok : CancelButton = cancel
    End Sub

    ''' <summary>
    ''' The label sits 3 pixels lower than its control so the texts line up. Example: y = 52 puts
    ''' the label at (8, 55) and the control at (160, 52), 256 wide.
    ''' </summary>
    Private Shared Sub AddRow(box As GroupBox, y As Integer, caption As String, control As Control)
        box.Controls.Add(New Label With {.Text = caption, .Bounds = New Rectangle(8, y + 3, 150, 20)})
        control.Bounds = New Rectangle(160, y, 256, 20)
        box.Controls.Add(control)
    End Sub

    ''' <summary>The options of a new database configuration: its database before anything else is read.</summary>
    Public Function ShowDataSourceDialog() As DialogResult
        ' The same dialog as the plain options, so Load fills it and FormClosed saves it in the
        ' same way.
        Return ShowDialog()
    End Function

    Private Sub OptionsForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Reset on every showing, so the flag tells only about the last OK.
        DatasourceChanged = False
        _language.Items.Clear()
        _language.Items.AddRange({My.Resources.Language.LanguageItems_SameAsMicrosoftWindows, "de-DE", "en-US"})
        ' Index 0 means as Windows. IndexOf gives -1 for an empty or unknown language and Math.Max
        ' turns it into 0; "en-US" gives 2.
        _language.SelectedIndex = Math.Max(0, _language.Items.IndexOf(JobListUserSettings.Language))
        Dim ds = JobListSettings.Datasource
        _pathToConfig.Text = JobListSettings.PathToConfig
        _server.Text = ds.Server
        _windowsAuthentication.Checked = ds.WindowsAuthentication
        _user.Text = ds.User
        _password.Text = ds.Password
        _database.Items.Clear()
        ' The new-database entry must stay at index 0, because SelectionChangeCommitted tests for
        ' that index.
        _database.Items.Add(My.Resources.Language.OptionsForm_cboDbDatabase_NewDatabase)
        ' Set after the items, so the stored name shows as text even if it is not in the list.
        _database.Text = ds.Database
    End Sub

    ''' <summary>The data source with the values of the form.</summary>
    Private Function Datasource() As DataSourceJobList
        ' Puts the form's current values into JobListSettings.Datasource and returns it, so every
        ' query, check and save uses what is typed right now.
        Dim ds = JobListSettings.Datasource
        ds.Server = _server.Text
        ds.WindowsAuthentication = _windowsAuthentication.Checked
        ds.User = _user.Text
        ds.Password = _password.Text
        ds.Database = _database.Text
        Return ds
    End Function

    Private Sub _database_DropDown(sender As Object, e As EventArgs) Handles _database.DropDown
        Dim name As String = _database.Text
        _database.Items.Clear()
        _database.Items.Add(My.Resources.Language.OptionsForm_cboDbDatabase_NewDatabase)
        ' The server is asked each time the list opens, with the values typed at that moment; the
        ' new-database entry stays first.
        _database.Items.AddRange(Datasource.GetDatabases.ToArray)
        ' Clearing the items can clear the text, so the name typed before is put back.
        _database.Text = name
    End Sub

    Private Sub _database_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles _database.SelectionChangeCommitted
        If _database.SelectedIndex <> 0 Then Return
        ' InputBox returns an empty string on Cancel, which ends the handler below.
        Dim name As String = InputBox(My.Resources.Language.OptionsForm_Msg_NameOfTheNewDatabase, My.Resources.Language.Global_Title)
        ' Queued because the combo box writes the chosen entry's text itself once this handler
        ' returns; the queued call then clears it.
        BeginInvoke(Sub() _database.Text = "")
        If String.IsNullOrEmpty(name) Then Return
        If Datasource.GetDatabases.Contains(name, StringComparer.OrdinalIgnoreCase) Then
            MsgBox(String.Format(My.Resources.Language.OptionsForm_Msg_DatabaseAlreadyExists, name), MsgBoxStyle.Exclamation, My.Resources.Language.Global_Title)
            Return
        End If
        ' Set at once so Datasource() below creates this name, and queued again after the clear
        ' above; queued calls run in order, so the box ends up showing the name.
        _database.Text = name
        BeginInvoke(Sub() _database.Text = name)
        Datasource.DbCheckOrCreate(DataSourceJobList.DbCheck.CreateDb)
    End Sub

    ''' <summary>Checks the database and creates what is missing of it.</summary>
    Private Sub _checkDatabase_Click(sender As Object, e As EventArgs) Handles _checkDatabase.Click
        ' A message is shown only on True; CheckAndCreateWithMessage is passed for a False result.
        If Datasource.DbCheckOrCreate(DataSourceJobList.DbCheck.CheckAndCreateWithMessage) Then
            MsgBox(My.Resources.Language.OptionsForm_Msg_ConnectionOk, MsgBoxStyle.Information, My.Resources.Language.Global_Title)
        End If
    End Sub

    Private Sub OptionsForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Cancel, Esc and the window's close box all leave the settings as they were.
        If DialogResult <> DialogResult.OK Then Return
        ' Index 0, or nothing selected, is stored as an empty string; the user settings are saved
        ' only when the language changed.
        Dim language As String = If(_language.SelectedIndex <= 0, "", CStr(_language.SelectedItem))
        If language <> JobListUserSettings.Language Then
            JobListUserSettings.Language = language
            JobListUserSettings.Save()
        End If
        Dim g = JobListSettings.GlobalSettings
        Dim ds = Datasource()
        ' Compared with GlobalSettings before Save, so the caller can read after ShowDialog
        ' whether to reconnect. Example: only a new password gives True.
        DatasourceChanged = ds.Server <> g.Server OrElse ds.Database <> g.Database OrElse ds.WindowsAuthentication <> g.WindowsAuthentication OrElse ds.User <> g.User OrElse ds.Password <> g.Password
        ' Saved on every OK, whether anything changed or not.
        ds.Save()
    End Sub

End Class
