' Code-behind for a progress window whose bar is switched to indeterminate mode each time the
' window is activated.
Imports System.Windows

Public Class ProgressWindow

  Private Sub ProgressWindow_Activated(sender As Object, e As EventArgs) Handles Me.Activated
    progressBar.IsIndeterminate = True
  End Sub
End Class
