' Stand-in for the maker framework's window helper (SOLROTIA.FrameWork.Common.Window) for WPF windows:
' position, size and state as a text ("left;top;width;height;state").
Namespace SOLROTIA.FrameWork.Common

    Partial Public Class Window

        Public Shared Function GetPositionAndSize(window As System.Windows.Window) As String
            Dim b = If(window.WindowState = System.Windows.WindowState.Normal, New System.Windows.Rect(window.Left, window.Top, window.Width, window.Height), window.RestoreBounds)
            Return String.Join(";", CInt(b.Left), CInt(b.Top), CInt(b.Width), CInt(b.Height), CInt(If(window.WindowState = System.Windows.WindowState.Minimized, System.Windows.WindowState.Normal, window.WindowState)))
        End Function

        ''' <summary>Applies a text from GetPositionAndSize; a text of another form throws.</summary>
        Public Shared Sub SetPositionAndSize(window As System.Windows.Window, positionAndSize As String)
            Dim v = positionAndSize.Split(";"c).Select(Function(s) Integer.Parse(s, Globalization.CultureInfo.InvariantCulture)).ToArray()
            window.WindowStartupLocation = System.Windows.WindowStartupLocation.Manual
            window.Left = v(0) : window.Top = v(1) : window.Width = v(2) : window.Height = v(3)
            If v.Length > 4 Then window.WindowState = CType(v(4), System.Windows.WindowState)
        End Sub

    End Class

End Namespace
