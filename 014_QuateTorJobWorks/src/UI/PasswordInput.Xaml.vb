' Password dialog that closes with DialogResult True only when the typed text exactly matches the
' password given to the constructor; a mismatch just shows the error text.
Imports System.Windows
Imports System.Windows.Controls

Namespace UI

    Public Class PasswordInput

        Private ReadOnly _pwd As String

        Public Sub New(pwd As String)
            InitializeComponent()
            _pwd = pwd
        End Sub

        Private Sub BtnOK_OnClick(sender As Object, e As RoutedEventArgs)
            Dim pwd = pwdPassword.Password

            ' An empty box counts as the empty string, so an empty expected password is accepted.
            If pwd Is Nothing Then pwd = String.Empty

            If Not pwd.Equals(_pwd) Then
                txtError.Visibility = Visibility.Visible
                Return
            End If

            DialogResult = True
            Close()
        End Sub

        Private Sub BtnCancel_OnClick(sender As Object, e As RoutedEventArgs)
            DialogResult = False
            Close()
        End Sub

    End Class

End Namespace
