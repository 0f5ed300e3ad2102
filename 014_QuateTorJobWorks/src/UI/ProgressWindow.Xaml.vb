' Progress window whose chrome is trimmed once its native window exists.
Imports System.Windows
Imports System.Windows.Controls

Namespace UI

    Public Class ProgressWindow
        Public Sub New()
            InitializeComponent()
        End Sub

        ''' <summary>
        ''' SourceInitialized fires after the window handle is created, which the button and icon
        ''' changes need.
        ''' </summary>
        Private Sub Settings_SourceInitialized(sender As Object, e As EventArgs) Handles Me.SourceInitialized
            Me.HideMinimizeAndMaximizeButtons()
            Me.HideIcon()
        End Sub

    End Class

End Namespace
