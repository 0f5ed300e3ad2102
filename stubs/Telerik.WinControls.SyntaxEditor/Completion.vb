' Stand-in for the completion list of the Telerik syntax editor (Telerik.WinControls.SyntaxEditor):
' a list of entries shown at the caret; the chosen entry's text is inserted.
Namespace Telerik.WinForms.Controls.SyntaxEditor.UI.IntelliPrompt.Completion

    Public Class CompletionInfo
        Public Sub New(displayText As String, description As String, insertText As String, image As Image)
            Me.DisplayText = displayText
            Me.Description = description
            Me.InsertText = insertText
            Me.Image = image
        End Sub
        Public ReadOnly Property DisplayText As String
        Public ReadOnly Property Description As String
        Public ReadOnly Property InsertText As String
        Public ReadOnly Property Image As Image
        Public Overrides Function ToString() As String
            Return DisplayText
        End Function
    End Class

    Public Class CompletionInfoCollection
        Inherits System.Collections.ObjectModel.Collection(Of CompletionInfo)
    End Class

    Public Class CompletionListPresenter
        Public Property CompletionListItems As New CompletionInfoCollection()
    End Class

    Public Class CompletionListWindow
        Private ReadOnly _box As TextBox

        Friend Sub New(box As TextBox)
            _box = box
        End Sub

        Public ReadOnly Property Presenter As New CompletionListPresenter()

        ''' <summary>Shows the entries below the caret; Enter or a double click inserts one.</summary>
        Public Sub Show()
            If Presenter.CompletionListItems.Count = 0 OrElse _box.ReadOnly Then Return
            Dim list As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False}
            list.Items.AddRange(Presenter.CompletionListItems.ToArray())
            list.SelectedIndex = 0
            Dim caret = _box.GetPositionFromCharIndex(Math.Max(0, Math.Min(_box.SelectionStart, _box.TextLength - 1)))
            Dim popup As New Form With {.FormBorderStyle = FormBorderStyle.SizableToolWindow, .ShowInTaskbar = False, .StartPosition = FormStartPosition.Manual,
                                        .Size = New Size(220, 180), .Location = _box.PointToScreen(New Point(caret.X, caret.Y + _box.Font.Height + 2))}
            popup.Controls.Add(list)
            Dim insert = Sub()
                             Dim item = TryCast(list.SelectedItem, CompletionInfo)
                             If item IsNot Nothing Then _box.SelectedText = item.InsertText
                             popup.Close()
                         End Sub
            AddHandler list.DoubleClick, Sub() insert()
            AddHandler list.KeyDown, Sub(s, e)
                                         If e.KeyCode = Keys.Enter Then insert()
                                         If e.KeyCode = Keys.Escape Then popup.Close()
                                     End Sub
            popup.Show(_box.FindForm())
            list.Focus()
        End Sub
    End Class

End Namespace
