Imports System.Threading
Imports System.Windows

Public Class CustomMessageBox
    ''' <summary>
    ''' The same instance is handed to the window in OpenWin, so the properties below change what
    ''' the window holds without calling the window itself.
    ''' </summary>
    Private ReadOnly _customMessageBoxData As CustomMessageBoxData
    Private _thread As Thread = Nothing
    Private _window As CustomMessageBoxWindow = Nothing
    Private _error As Exception = Nothing

    Public Sub New(message As String, title As String, style As MsgBoxAct.StyleEnum, button As MsgBoxAct.ButtonEnum)
        _customMessageBoxData = New CustomMessageBoxData With {
            .Message = message,
            .Title = title,
            .Style = style,
            .Button = button
        }

        ' The window opens as soon as the object is built; callers then either wait with ShowModal
        ' or update and later Close it.
        Start()
    End Sub

    Private Sub Start()
        If _window IsNot Nothing Then
            _window.WindowClose()
            _window = Nothing
        End If

        ' WPF windows need a single-threaded apartment, so the window runs on its own STA thread
        ' and ShowDialog blocks that thread, not the caller.
        _thread = New Thread(AddressOf OpenWin)
        _thread.SetApartmentState(ApartmentState.STA)
        _thread.Start()
    End Sub

    ''' <summary>
    ''' Join returns only when OpenWin ends, after the dialog closes or the window failed to build;
    ''' that failure is rethrown here on the caller's thread.
    ''' </summary>
    Public Sub ShowModal()
        _customMessageBoxData.ExitOnButton = True
        _thread.Join()
        If _error IsNot Nothing Then Throw _error
    End Sub

    Private Sub OpenWin()
        Try
            _window = New CustomMessageBoxWindow(_customMessageBoxData) With {.ShowInTaskbar = True}
        Catch ex As Exception
            _error = ex
            Return
        End Try
        _window.ShowDialog()
    End Sub

    Public Sub Close()
        _window?.WindowClose()
        _window = Nothing

        If _thread IsNot Nothing Then
            Dim tryCount = 0

            ' The field is re-read each pass, so a window the thread creates after the first close
            ' attempt is closed too; after nine 100 ms sleeps the tenth pass aborts the thread.
            While _thread.ThreadState = ThreadState.Running
                _window?.WindowClose()
                _window = Nothing

                tryCount += 1
                If tryCount = 10 Then
                    _thread.Abort()
                    _thread = Nothing
                    Exit While
                End If

                Thread.Sleep(100)
            End While
        End If

        _window = Nothing
    End Sub

    Public Property Title As String
        Get
            Return _customMessageBoxData.Title
        End Get
        Set(value As String)
            _customMessageBoxData.Title = value
        End Set
    End Property

    Public Property Message As String
        Get
            Return _customMessageBoxData.Message
        End Get
        Set(value As String)
            _customMessageBoxData.Message = value
        End Set
    End Property

    ''' <summary>
    ''' Hidden and Collapsed both read back as False; setting False always stores Collapsed.
    ''' </summary>
    Public Property MessageVisible As Boolean
        Get
            Return _customMessageBoxData.MessageVisible = Windows.Visibility.Visible
        End Get
        Set
            If Value Then
                _customMessageBoxData.MessageVisible = Windows.Visibility.Visible
            Else
                _customMessageBoxData.MessageVisible = Windows.Visibility.Collapsed
            End If
        End Set
    End Property

    Public Property Progress As Integer
        Get
            Return _customMessageBoxData.Progress
        End Get
        Set(value As Integer)
            ' Clamped to 0..100, so -5 is stored as 0 and 150 as 100.
            If value < 0 Then value = 0
            If value > 100 Then value = 100
            _customMessageBoxData.Progress = value
        End Set
    End Property

    Public Property Style As MsgBoxAct.StyleEnum
        Get
            Return _customMessageBoxData.Style
        End Get
        Set(value As MsgBoxAct.StyleEnum)
            _customMessageBoxData.Style = value
        End Set
    End Property

    Public Property Button As MsgBoxAct.ButtonEnum
        Get
            Return _customMessageBoxData.Button
        End Get
        Set(value As MsgBoxAct.ButtonEnum)
            _customMessageBoxData.Button = value
        End Set
    End Property

    Public ReadOnly Property Result As MsgBoxAct.ResultEnum
        Get
            Return _customMessageBoxData.ButtonResult
        End Get
    End Property

    ''' <summary>
    ''' Re-enables the buttons and returns Result to None, so a later press can be told apart from
    ''' the earlier one.
    ''' </summary>
    Public Sub ButtonReset()
        _customMessageBoxData.ButtonEnabled = True
        _customMessageBoxData.ButtonResult = MsgBoxAct.ResultEnum.None
    End Sub
End Class
