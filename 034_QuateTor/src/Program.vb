' Starts the program either as a Windows service or as a desktop application with a start window,
' chosen by the first command-line argument. The argument count and first argument are logged
' first. Any exception escaping either path is logged as an error, and a message box reports it
' only outside service mode.
Imports DPS.FrameWork

Module Program
    Sub Main(args As String())
        Try
            Utils.Log(QuateTor.Interfaces.IRunContext.LogLevel.INFO, CStr(args.Length))
            If args.Length > 0 Then
                Utils.Log(QuateTor.Interfaces.IRunContext.LogLevel.INFO, args(0))
            End If
            '
            If args.Length > 0 AndAlso args(0).ToUpper = "SERVICE" Then
                ' The argument SERVICE is matched in any letter case because it is compared after
                ' ToUpper.
                Utils.Log(QuateTor.Interfaces.IRunContext.LogLevel.INFO, "Dienst wird gestartet")
                '
                System.ServiceProcess.ServiceBase.Run(New Service)
            Else
                Utils.Log(QuateTor.Interfaces.IRunContext.LogLevel.INFO, "Programm wird gestartet")
                ShowStartWindow()
            End If
        Catch ex As Exception
            ' Logging sits in its own Try, so a failure there does not stop the message box that
            ' follows.
            Try
                QuateTor.Utils.Log(QuateTor.Interfaces.IRunContext.LogLevel.ERROR, "ERROR", ex)
            Catch
            End Try
            If Not (args.Length > 0 AndAlso args(0).ToUpper = "SERVICE") Then
                MessageBox.Show(ex.Message, "QuateTor Server", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    ''' <summary>The WPF window, in a method of its own so that the service mode runs without WPF.</summary>
    Private Sub ShowStartWindow()
        Telerik.Windows.Controls.Windows11ThemeSizeHelper.Helper.IsInCompactMode = True
        Telerik.Windows.Controls.StyleManager.ApplicationTheme = New Telerik.Windows.Controls.Windows11Theme
        '
        Dim myStartWindow As New StartWindow
        ' The dialog is shown only when the window reports Ok after construction. Otherwise Main
        ' simply returns.
        If myStartWindow.Ok Then
            myStartWindow.ShowDialog()
        End If
    End Sub
End Module
