Namespace QuateTor
    ''' <summary>
    ''' The "really stop the job?" question of Job.Stop. ForceClose answers it with No when the
    ''' job ends while it is still open.
    ''' </summary>
    Public Class MsgBoxStop
        ''' <summary>
        ''' Holds the dialog only while Show is running, so ForceClose, called from elsewhere, can
        ''' reach it; otherwise it is Nothing.
        ''' </summary>
        Private Shared _form As Form

        Public Shared Function Show() As MsgBoxResult
            Dim f As New Form With {.Text = My.Resources.Language.Global_Title, .FormBorderStyle = FormBorderStyle.FixedDialog,
                .StartPosition = FormStartPosition.CenterScreen, .ClientSize = New Drawing.Size(320, 90), .TopMost = True,
                .MinimizeBox = False, .MaximizeBox = False}
            Dim text As New Label With {.Text = My.Resources.Language.MsgBoxStop_Text}
            text.SetBounds(10, 10, 300, 35)
            Dim yes As New Button With {.Text = My.Resources.Language.MsgBoxStop_Yes, .DialogResult = DialogResult.Yes}
            Dim no As New Button With {.Text = My.Resources.Language.MsgBoxStop_No, .DialogResult = DialogResult.No}
            yes.SetBounds(150, 55, 75, 25)
            no.SetBounds(235, 55, 75, 25)
            f.Controls.AddRange({text, yes, no})
            f.AcceptButton = yes
            f.CancelButton = no
            ' Set before ShowDialog, so ForceClose can find the form for the whole time it is
            ' open.
            _form = f
            Try
                ' Any result other than Yes becomes No, including closing the window with its
                ' close box or through ForceClose.
                Return If(f.ShowDialog() = DialogResult.Yes, MsgBoxResult.Yes, MsgBoxResult.No)
            Finally
                ' Cleared before Dispose, so a later ForceClose finds Nothing and does nothing.
                _form = Nothing
                f.Dispose()
            End Try
        End Function

        Public Shared Sub ForceClose()
            Dim f = _form
            ' BeginInvoke needs a window handle, so a call made before the dialog has been shown
            ' does nothing.
            If f IsNot Nothing AndAlso f.IsHandleCreated Then
                ' Marshals to the dialog's thread; setting DialogResult on a modal form closes it,
                ' and Show then returns No.
                f.BeginInvoke(Sub() f.DialogResult = DialogResult.No)
            End If
        End Sub
    End Class
End Namespace
