''' <summary>
''' The client's options: the language of the program and, to read only, the global configuration
''' and the database it names (the administrator sets them).
''' </summary>
Public Class OptionsForm
    Inherits Form

    ''' <summary>
    ''' A DropDownList lets the user pick only from the listed items, so the selected index alone
    ''' decides which value is stored.
    ''' </summary>
    Private ReadOnly _language As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 260}

    ''' <summary>
    ''' The layout is built in code: a group with the language choice, a group of read-only boxes
    ''' for the global configuration folder, server and database, and OK and Cancel buttons. The
    ''' buttons' DialogResult closes the dialog and sets the result that FormClosed checks.
    ''' </summary>
    Public Sub New()
        Text = My.Resources.Language.OptionsForm_Title
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False : MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(420, 250)
        Dim environment As New GroupBox With {.Text = My.Resources.Language.OptionsForm_nodeEnvironment & " - " & My.Resources.Language.OptionsForm_nodeEnvironmentGerneral, .Bounds = New Rectangle(8, 8, 404, 56)}
        environment.Controls.Add(New Label With {.Text = My.Resources.Language.OptionsForm_lblLanguage, .Bounds = New Rectangle(8, 24, 120, 20)})
        _language.Location = New Point(136, 21)
        environment.Controls.Add(_language)
        Dim database As New GroupBox With {.Text = My.Resources.Language.OptionsForm_nodeDatabase & " - " & My.Resources.Language.OptionsForm_nodeDatabaseLogin, .Bounds = New Rectangle(8, 72, 404, 130)}
        Dim y As Integer = 24
        ' Each tuple pairs a caption with its value. The rows start at y = 24 and step 32 pixels,
        ' so the third box spans 88 to 108, inside the group's height of 130. Reading
        ' GlobalSettings here builds it from PathToConfig when it is not yet read or the path has
        ' changed.
        For Each item In {Tuple.Create(My.Resources.Language.FormOptionen_lblGlobalConfig, JobListSettings.PathToConfig),
                          Tuple.Create(My.Resources.Language.FormOptionen_lblDbServer, JobListSettings.GlobalSettings.Server),
                          Tuple.Create(My.Resources.Language.FormOptionen_lblDbDatabase, JobListSettings.GlobalSettings.Database)}
            database.Controls.Add(New Label With {.Text = item.Item1, .Bounds = New Rectangle(8, y + 3, 120, 20)})
            database.Controls.Add(New TextBox With {.Text = item.Item2, .ReadOnly = True, .Bounds = New Rectangle(136, y, 260, 20)})
            y += 32
        Next
        Dim ok As New Button With {.Text = My.Resources.Language.Global_OK, .DialogResult = DialogResult.OK, .Bounds = New Rectangle(248, 214, 78, 26)}
        Dim cancel As New Button With {.Text = My.Resources.Language.Global_Cancel, .DialogResult = DialogResult.Cancel, .Bounds = New Rectangle(334, 214, 78, 26)}
        Controls.AddRange({environment, database, ok, cancel})
        ' With these set, Enter closes the dialog as OK and Escape closes it as Cancel.
        AcceptButton = ok : CancelButton = cancel
    End Sub

    Private Sub OptionsForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        _language.Items.Clear()
        ' Item 0 stands for the system's language and is stored as an empty string. The other
        ' items are culture names that are stored as they are.
        _language.Items.AddRange({My.Resources.Language.LanguageItems_SameAsMicrosoftWindows, "de-DE", "en-US"})
        ' IndexOf returns -1 for an empty or unlisted stored value, and Math.Max turns that into
        ' 0, the system entry. For example, a stored "fr-FR" is shown as the system's language.
        _language.SelectedIndex = Math.Max(0, _language.Items.IndexOf(JobListUserSettings.Language))
    End Sub

    Private Sub OptionsForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Only OK stores the choice. Any other result leaves JobList.config untouched.
        If DialogResult <> DialogResult.OK Then Return
        ' Index 0, or no selection at all, maps back to the empty string that means the system's
        ' language.
        Dim language As String = If(_language.SelectedIndex <= 0, "", CStr(_language.SelectedItem))
        ' The file is written and the message shown only when the choice differs from the stored
        ' value. Confirming an unchanged choice does neither.
        If language <> JobListUserSettings.Language Then
            JobListUserSettings.Language = language
            JobListUserSettings.Save()
            MsgBox(My.Resources.Language.OptionsForm_Restart, MsgBoxStyle.Information, My.Resources.Language.Global_Title)
        End If
    End Sub

End Class
