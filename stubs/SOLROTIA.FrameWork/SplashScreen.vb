' Stand-in for the maker framework's splash screen (SOLROTIA.FrameWork.Common.SplashScreen): the start
' window with title, description, version and copyright, and the reminder to register that an
' unlicensed program shows.
Imports System.Windows.Forms

Namespace SOLROTIA.FrameWork.Common

    Public Class SplashScreen

        ''' <summary>Shows the start window for about two seconds (modal when wait is True).</summary>
        Public Shared Sub Show(title As String, description As String, version As String, copyright As String,
                               culture As Globalization.CultureInfo, owner As Form, wait As Boolean)
            Dim f = CreateWindow(title, {description, version, copyright})
            Dim t As New Timer With {.Interval = 2000}
            AddHandler t.Tick, Sub()
                                   t.Dispose()
                                   f.Close()
                               End Sub
            t.Start()
            If wait Then f.ShowDialog() Else f.Show()
        End Sub

        ''' <summary>The reminder of an unlicensed program: it names the program and offers to register.
        ''' Returns True when the licence was registered.</summary>
        Public Shared Function Register(title As String, description As String, version As String, copyright As String,
                                        license As License, culture As Globalization.CultureInfo, owner As IWin32Window) As Boolean
            Dim answer = MessageBox.Show(owner, title & " " & version & Environment.NewLine & description & Environment.NewLine & Environment.NewLine &
                                         "This copy is not licensed. Register now?", title, MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            Return answer = DialogResult.Yes AndAlso license IsNot Nothing AndAlso license.Register(culture, owner)
        End Function

        Private Shared Function CreateWindow(title As String, lines As String()) As Form
            Dim f As New Form With {.FormBorderStyle = FormBorderStyle.None, .StartPosition = FormStartPosition.CenterScreen, .ShowInTaskbar = False,
                                    .Size = New Drawing.Size(380, 150), .BackColor = Drawing.SystemColors.Window, .TopMost = True}
            f.Controls.Add(New Label With {.Dock = DockStyle.Fill, .TextAlign = Drawing.ContentAlignment.MiddleCenter, .BorderStyle = BorderStyle.FixedSingle,
                                           .Text = title & Environment.NewLine & Environment.NewLine & String.Join(Environment.NewLine, lines.Where(Function(s) Not String.IsNullOrEmpty(s)))})
            Return f
        End Function

    End Class

End Namespace
