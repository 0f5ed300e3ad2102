' Stand-in for the maker framework's about box (SOLROTIA.FrameWork.Common.About): a plain dialog
' with the program's title, description, version, copyright, product and trademark.
Imports System.Windows.Forms

Namespace SOLROTIA.FrameWork.Common

    Public Class About

        ''' <summary>
        ''' Shows the about box modal to owner (a window, or Nothing); license and culture are not
        ''' shown by this stand-in.
        ''' </summary>
        Public Shared Sub Show(title As String, description As String, version As String, copyright As String,
                               product As String, trademark As String, text As String, license As Object,
                               culture As Globalization.CultureInfo, owner As Object)
            Using f As New Form With {.Text = title, .FormBorderStyle = FormBorderStyle.FixedDialog, .MinimizeBox = False,
                                      .MaximizeBox = False, .StartPosition = FormStartPosition.CenterParent, .ClientSize = New Drawing.Size(360, 170)}
                Dim info As New Label With {.Left = 12, .Top = 12, .Width = 336, .Height = 110,
                    .Text = String.Join(Environment.NewLine, {product, description, version, copyright, trademark, text}.Where(Function(s) Not String.IsNullOrEmpty(s)))}
                Dim ok As New Button With {.Text = "OK", .Left = 273, .Top = 135, .DialogResult = DialogResult.OK}
                f.Controls.AddRange({info, ok})
                f.AcceptButton = ok
                f.ShowDialog(TryCast(owner, IWin32Window))
            End Using
        End Sub

    End Class

End Namespace
