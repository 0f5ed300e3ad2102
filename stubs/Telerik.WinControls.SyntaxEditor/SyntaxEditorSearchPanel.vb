' Stand-in for the search panel of the Telerik syntax editor (Telerik.WinControls.SyntaxEditor):
' find next / previous, replace and replace all in the editor's text.
Imports Telerik.WinControls.Localization
Imports Telerik.WinControls.UI.Localization

Namespace Telerik.WinForms.Controls.SyntaxEditor.UI

    Public Class SyntaxEditorSearchPanel
        Inherits FlowLayoutPanel

        Private ReadOnly _box As TextBox

        Public ReadOnly Property FindTextBox As New TextBox With {.Width = 160}
        Public ReadOnly Property ReplaceTextBox As New TextBox With {.Width = 160}
        Public ReadOnly Property FindPreviousButton As New Button With {.Text = "<", .Width = 30}
        Public ReadOnly Property FindNextButton As New Button With {.Text = ">", .Width = 30}
        Public ReadOnly Property FindAllButton As New Button With {.AutoSize = True}
        Public ReadOnly Property ReplaceButton As New Button With {.AutoSize = True}
        Public ReadOnly Property ReplaceAllButton As New Button With {.AutoSize = True}
        Public ReadOnly Property CloseButton As New Button With {.Text = "X", .Width = 26}

        Friend Sub New(box As TextBox)
            _box = box
            Dock = DockStyle.Top
            AutoSize = True
            Visible = False
            Controls.AddRange(New Control() {FindTextBox, FindPreviousButton, FindNextButton, FindAllButton, ReplaceTextBox, ReplaceButton, ReplaceAllButton, CloseButton})
            AddHandler FindNextButton.Click, Sub() Find(True)
            AddHandler FindPreviousButton.Click, Sub() Find(False)
            AddHandler FindAllButton.Click, Sub() FindAll()
            AddHandler ReplaceButton.Click, Sub() Replace()
            AddHandler ReplaceAllButton.Click, Sub() ReplaceAll()
            AddHandler CloseButton.Click, Sub() Visible = False
            AddHandler FindTextBox.KeyDown, Sub(s, e)
                                                If e.KeyCode = Keys.Enter Then Find(Not e.Shift) : e.SuppressKeyPress = True
                                            End Sub
        End Sub

        Friend Sub Open(searchText As String)
            Dim p = LocalizationProvider(Of RadSyntaxEditorLocalizationProvider).CurrentProvider
            FindAllButton.Text = p.GetLocalizedString("FindAll")
            ReplaceButton.Text = p.GetLocalizedString("Replace")
            ReplaceAllButton.Text = p.GetLocalizedString("ReplaceAll")
            Dim tip As New ToolTip()
            tip.SetToolTip(FindTextBox, p.GetLocalizedString("FindTextBox"))
            tip.SetToolTip(ReplaceTextBox, p.GetLocalizedString("ReplaceTextBox"))
            tip.SetToolTip(FindNextButton, p.GetLocalizedString("FindNext"))
            tip.SetToolTip(FindPreviousButton, p.GetLocalizedString("FindPrevious"))
            If Not String.IsNullOrEmpty(searchText) Then FindTextBox.Text = searchText
            Visible = True
            FindTextBox.Focus()
        End Sub

        ''' <summary>Selects the next (or previous) occurrence, ignoring case, wrapping at the end.</summary>
        Public Function Find(forward As Boolean) As Boolean
            Dim what = FindTextBox.Text
            If what.Length = 0 Then Return False
            Dim text = _box.Text
            Dim i As Integer
            If forward Then
                i = text.IndexOf(what, Math.Min(text.Length, _box.SelectionStart + _box.SelectionLength), StringComparison.CurrentCultureIgnoreCase)
                If i < 0 Then i = text.IndexOf(what, StringComparison.CurrentCultureIgnoreCase)
            Else
                i = If(_box.SelectionStart > 0, text.LastIndexOf(what, _box.SelectionStart - 1, StringComparison.CurrentCultureIgnoreCase), -1)
                If i < 0 Then i = text.LastIndexOf(what, StringComparison.CurrentCultureIgnoreCase)
            End If
            If i < 0 Then Return False
            _box.Select(i, what.Length)
            _box.ScrollToCaret()
            Return True
        End Function

        ''' <summary>Selects from the first to the last occurrence.</summary>
        Public Sub FindAll()
            Dim what = FindTextBox.Text
            If what.Length = 0 Then Return
            Dim first = _box.Text.IndexOf(what, StringComparison.CurrentCultureIgnoreCase)
            If first < 0 Then Return
            Dim last = _box.Text.LastIndexOf(what, StringComparison.CurrentCultureIgnoreCase)
            _box.Select(first, last + what.Length - first)
        End Sub

        Public Sub Replace()
            If _box.ReadOnly OrElse Not ReplaceButton.Enabled Then Return
            If String.Equals(_box.SelectedText, FindTextBox.Text, StringComparison.CurrentCultureIgnoreCase) AndAlso _box.SelectionLength > 0 Then
                _box.SelectedText = ReplaceTextBox.Text
            End If
            Find(True)
        End Sub

        Public Sub ReplaceAll()
            If _box.ReadOnly OrElse Not ReplaceAllButton.Enabled OrElse FindTextBox.Text.Length = 0 Then Return
            _box.Text = Strings.Replace(_box.Text, FindTextBox.Text, ReplaceTextBox.Text, 1, -1, CompareMethod.Text)
        End Sub

    End Class

    Public Class IntelliPrompts
        Friend Sub New(box As TextBox)
            CompletionListWindow = New IntelliPrompt.Completion.CompletionListWindow(box)
        End Sub
        Public ReadOnly Property CompletionListWindow As IntelliPrompt.Completion.CompletionListWindow
    End Class

End Namespace
