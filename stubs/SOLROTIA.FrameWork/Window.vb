' Stand-in for the maker framework's window helper (SOLROTIA.FrameWork.Common.Window): keeps a
' window's position, size and state as a text ("left;top;width;height;state").
Imports System.Windows.Forms

Namespace SOLROTIA.FrameWork.Common

    Public Class Window

        Public Shared Function GetPositionAndSize(form As Form) As String
            Dim b = If(form.WindowState = FormWindowState.Normal, form.Bounds, form.RestoreBounds)
            Return String.Join(";", b.Left, b.Top, b.Width, b.Height, CInt(If(form.WindowState = FormWindowState.Minimized, FormWindowState.Normal, form.WindowState)))
        End Function

        ''' <summary>Applies a text from GetPositionAndSize; a window that would lie off every screen
        ''' is left where it is. A text of another form throws.</summary>
        Public Shared Sub SetPositionAndSize(form As Form, positionAndSize As String)
            Dim v = positionAndSize.Split(";"c).Select(Function(s) Integer.Parse(s, Globalization.CultureInfo.InvariantCulture)).ToArray()
            Dim b As New Drawing.Rectangle(v(0), v(1), v(2), v(3))
            If Not Screen.AllScreens.Any(Function(s) s.WorkingArea.IntersectsWith(b)) Then Return
            form.Bounds = b
            If v.Length > 4 Then form.WindowState = CType(v(4), FormWindowState)
        End Sub

    End Class

End Namespace
