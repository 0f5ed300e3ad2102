''' <summary>
''' Options of the editor (Tools - Options): the program language, kept in
''' Options.Environment.General.Language. AdminForm saves the options when this returns OK.
''' </summary>
Public Class OptionsForm
    Inherits Form

    Private ReadOnly tvOptions As New TreeView With {.Dock = DockStyle.Left, .Width = 160, .HideSelection = False}
    Private ReadOnly lblLanguage As New Label With {.Left = 175, .Top = 15, .AutoSize = True}
    Private ReadOnly cboLanguage As New ComboBox With {.Left = 175, .Top = 35, .Width = 220, .DropDownStyle = ComboBoxStyle.DropDownList}
    ''' <summary>
    ''' WithEvents lets cmdOK_Click handle Click. Because the button sets DialogResult, the handler
    ''' runs and then the dialog closes with OK.
    ''' </summary>
    Private WithEvents cmdOK As New Button With {.Left = 240, .Top = 130, .DialogResult = DialogResult.OK}
    Private ReadOnly cmdCancel As New Button With {.Left = 320, .Top = 130, .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = My.Resources.Language.OptionsForm_Title
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        MaximizeBox = False
        ClientSize = New Size(410, 165)
        lblLanguage.Text = My.Resources.Language.OptionsForm_lblLanguage
        cmdOK.Text = My.Resources.Language.Global_OK
        cmdCancel.Text = My.Resources.Language.Global_Cancel
        Dim node = tvOptions.Nodes.Add("nodeEnvironment", My.Resources.Language.OptionsForm_nodeEnvironment)
        tvOptions.SelectedNode = node.Nodes.Add("nodeEnvironmentGeneral", My.Resources.Language.OptionsForm_nodeEnvironmentGerneral)
        tvOptions.ExpandAll()
        ' The empty language is first, so index 0 is the Windows setting.
        cboLanguage.Items.AddRange({New LanguageItems(""), New LanguageItems("de-DE"), New LanguageItems("en-US")})
        Controls.AddRange({lblLanguage, cboLanguage, cmdOK, cmdCancel, tvOptions})
        AcceptButton = cmdOK
        CancelButton = cmdCancel
    End Sub

    Private Sub OptionsForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Index 0 is kept when the stored language matches no item. For example, "fr-FR" shows the
        ' Windows item.
        cboLanguage.SelectedIndex = 0
        For Each l As LanguageItems In cboLanguage.Items
            ' In Visual Basic a Nothing string equals "", so a language that was never set also
            ' selects the Windows item.
            If l.Language = Options.Environment.General.Language Then cboLanguage.SelectedItem = l
        Next
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' The list is DropDownList and Load selects an item, so SelectedItem is set here.
        Dim language = DirectCast(cboLanguage.SelectedItem, LanguageItems).Language
        ' Only OK writes the option, and only when it changed, so picking the same language shows
        ' no restart message.
        If language <> Options.Environment.General.Language Then
            Options.Environment.General.Language = language
            MsgBox(My.Resources.Language.OptionsForm_Restart, MsgBoxStyle.Information, My.Resources.Language.Global_Title)
        End If
    End Sub

    ''' <summary>
    ''' An empty language follows the Windows setting; ToString is the text shown in the list.
    ''' </summary>
    Private Class LanguageItems
        Public ReadOnly Language As String
        Public Sub New(language As String)
            Me.Language = language
        End Sub
        Public Overrides Function ToString() As String
            If Language.Length = 0 Then Return My.Resources.Language.LanguageItems_SameAsMicrosoftWindows
            ' The list shows each culture in its own language, for example "de-DE" as its German
            ' native name.
            Return Globalization.CultureInfo.GetCultureInfo(Language).NativeName
        End Function
    End Class
End Class
