' Wraps one of two timers behind a single Tick event and shared Start/Stop, IsEnabled and Interval
' members. When running as a service it uses a System.Timers.Timer, and otherwise a WPF
' DispatcherTimer. The choice is fixed in the constructor and only the chosen timer is created, so
' every member branches on RunAsService to reach it.
Imports System.Timers
Imports System.Windows.Threading

Public Class ServerTimer

    Private WithEvents _timerUi As DispatcherTimer = Nothing
    Private WithEvents _timer As Timers.Timer = Nothing

    Public Delegate Sub TickEventHandler(sender As Object, e As EventArgs)
    Public Event Tick As TickEventHandler

    Public Sub New(runAsService As Boolean)
        ' The ReadOnly auto-property is set through its backing field _RunAsService.
        _RunAsService = runAsService
        If runAsService Then
            ' Elapsed is raised on a thread-pool thread because no SynchronizingObject is set, so
            ' Tick handlers in service mode run off the UI thread.
            _timer = New Timer
        Else
            ' A DispatcherTimer ticks on the dispatcher of the thread that constructs this object.
            _timerUi = New DispatcherTimer
        End If
    End Sub

    Public Property IsEnabled() As Boolean
        Get
            If RunAsService Then
                Return _timer.Enabled
            Else
                Return _timerUi.IsEnabled
            End If
        End Get
        Set(value As Boolean)
            If RunAsService Then
                _timer.Enabled = value
            Else
                _timerUi.IsEnabled = value
            End If
        End Set
    End Property

    Public Property Interval() As TimeSpan
        Get
            If RunAsService Then
                ' CInt rounds the millisecond Double, so an interval set to 1500.6 ms reads back
                ' as 1501 ms.
                Return New TimeSpan(0, 0, 0, 0, CInt(_timer.Interval))
            Else
                Return _timerUi.Interval
            End If
        End Get
        Set(value As TimeSpan)
            If RunAsService Then
                _timer.Interval = value.TotalMilliseconds
            Else
                _timerUi.Interval = value
            End If
        End Set
    End Property

    Public Sub Start()
        If RunAsService Then
            _timer.Start()
        Else
            _timerUi.Start()
        End If
    End Sub

    Public Sub [Stop]()
        If RunAsService Then
            _timer.Stop()
        Else
            _timerUi.[Stop]()
        End If
    End Sub

    ''' <summary>
    ''' Both handlers pass the inner timer on as sender, not this wrapper.
    ''' </summary>
    Private Sub _timer_Elapsed(sender As Object, e As ElapsedEventArgs) Handles _timer.Elapsed
        RaiseEvent Tick(sender, e)
    End Sub

    Private Sub _timerUi_Tick(sender As Object, e As EventArgs) Handles _timerUi.Tick
        RaiseEvent Tick(sender, e)
    End Sub

    Private ReadOnly Property RunAsService As Boolean
End Class
