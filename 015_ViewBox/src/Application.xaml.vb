' Reads command-line switches into three string properties, then registers a logger for unhandled
' exceptions, sets the Telerik Office2019 theme and shows the LoadMain window. "/Class", "/Name"
' and "/Key" mark a property as pending; the next argument that is not a switch fills it. "/?"
' shows the usage text and returns before the handler, theme or window are set up.
Imports System.Windows
Imports SOLROTIA.FrameWork.Common.Log
Imports Telerik.Windows.Controls

Partial Public Class Application
    Inherits System.Windows.Application

    Public Property ClassGuid As String = ""
    Public Property ClassName As String = ""
    Public Property SolrotiaGuid As String = ""

    Private Sub App_Startup(sender As Object, e As StartupEventArgs)
        Dim lblClassGuid As Boolean = False
        Dim lblClassName As Boolean = False
        Dim lblSOLROTIAGuid As Boolean = False
        For Each arg In e.Args
            arg = arg.Trim
            ' A non-switch value fills the first pending flag in the order Class, Name, Key. For
            ' example "/Class abc /Name x" gives ClassGuid "abc" and ClassName "x". A value with
            ' no pending flag is ignored.
            Select Case True
                Case arg.Equals("/?", StringComparison.InvariantCultureIgnoreCase)
                    MsgBox(My.Resources.Language.ViewBox_Commandline, vbInformation, My.Resources.Language.Global_Title)
                    Return
                Case arg.Equals("/Class", StringComparison.InvariantCultureIgnoreCase)
                    lblClassGuid = True
                Case arg.Equals("/Name", StringComparison.InvariantCultureIgnoreCase)
                    lblClassName = True
                Case arg.Equals("/Key", StringComparison.InvariantCultureIgnoreCase)
                    lblSOLROTIAGuid = True
                Case Else
                    Select Case True
                        Case lblClassGuid
                            lblClassGuid = False
                            ClassGuid = arg
                        Case lblClassName
                            lblClassName = False
                            ClassName = arg
                        Case lblSOLROTIAGuid
                            lblSOLROTIAGuid = False
                            SolrotiaGuid = arg
                    End Select
            End Select
        Next


        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf UnhandledExceptionHandler

        StyleManager.ApplicationTheme = New Telerik.Windows.Controls.Office2019Theme()

        Dim frm As New LoadMain()
        frm.Show()
    End Sub

    ''' <summary>
    ''' Logs the exception at Fatal level before telling the user, so the log entry exists even if
    ''' the message box is never dismissed.
    ''' </summary>
    Private Sub UnhandledExceptionHandler(sender As Object, args As UnhandledExceptionEventArgs)
        Dim ex As Exception = DirectCast(args.ExceptionObject, Exception)
        Log(LogLevel.Fatal, "Application Error", ex)
        MsgBox($"Fatal Error!{vbCrLf}{vbCrLf}{ex.Message}")
    End Sub

End Class
