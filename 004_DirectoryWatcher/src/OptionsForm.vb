''' <summary>
''' The admin tool's options: the language of its windows (empty: as Windows). OK stores the choice
''' in Options.Enviroment.General.Language.
''' </summary>
Public Class OptionsForm
    Inherits Form

    Private ReadOnly cboLanguage As New ComboBox With {.Left = 12, .Top = 12, .Width = 260, .DropDownStyle = ComboBoxStyle.DropDownList}

    Public Sub New()
        Text = "Optionen"
        FormBorderStyle = FormBorderStyle.FixedDialog
        ClientSize = New Size(284, 80)
        Dim ok As New Button With {.Text = "OK", .Left = 116, .Top = 45, .DialogResult = DialogResult.OK}
        Dim cancel As New Button With {.Text = "Abbrechen", .Left = 197, .Top = 45, .DialogResult = DialogResult.Cancel}
        Controls.AddRange({cboLanguage, ok, cancel})
        AcceptButton = ok
        CancelButton = cancel
        ' The empty entry is first, so it is what the list offers for no stored language.
        cboLanguage.Items.AddRange({"", "de-DE", "en-US"})
        ' Enter runs the same Click through AcceptButton, so it stores the choice too; Esc and
        ' Cancel store nothing. With nothing selected, CStr gives Nothing.
        AddHandler ok.Click, Sub() Options.Enviroment.General.Language = CStr(cboLanguage.SelectedItem)
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        ' A stored Nothing selects the empty entry.
        cboLanguage.SelectedItem = If(Options.Enviroment.General.Language, "")
    End Sub

End Class
