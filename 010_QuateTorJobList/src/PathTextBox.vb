''' <summary>
''' Combines an inner path text box and a browse button into one control, passing Text and
''' MultipleValues straight through to the inner box and re-raising its change event as this
''' control's own; the button opens a folder picker that starts at the current text and, when
''' confirmed, writes the chosen folder back.
''' </summary>
Public Class PathTextBox

  Public Event TextChanged(ByVal sender As Object, ByVal e As EventArgs)



  Property Text() As String
    Get
      Return txtPath.Text
    End Get
    Set(ByVal value As String)
      txtPath.Text = value
    End Set
  End Property

  Property MultipleValues() As Boolean
    Get
      Return txtPath.MultipleValues
    End Get
    Set(ByVal value As Boolean)
      txtPath.MultipleValues = value
    End Set
  End Property

  Private Sub txtPath_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPath.TextChanged
    ' Re-raised with Me as sender, so listeners see this control rather than the inner text box.
    RaiseEvent TextChanged(Me, e)
  End Sub

  Private Sub cmdPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPath.Click
    Dim dialog As New FolderBrowserDialog()
    dialog.RootFolder = Environment.SpecialFolder.Desktop
    dialog.SelectedPath = txtPath.Text
    dialog.Description = My.Resources.Language.Msg_PathTextBox_SelectPathDialog
    ' Cancelling leaves the text unchanged and raises no event.
    If dialog.ShowDialog() = DialogResult.OK Then
      txtPath.Text = dialog.SelectedPath
      RaiseEvent TextChanged(Me, e)
    End If
    dialog.Dispose()
    dialog = Nothing
  End Sub
End Class
