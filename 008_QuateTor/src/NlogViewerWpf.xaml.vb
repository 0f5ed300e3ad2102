' WPF control that lists NLog events sent to the NlogViewerCtrlTarget instances found in the
' active NLog configuration. On Initialized it subscribes LogReceived to each such target,
' detaches on Unloaded and reattaches on Loaded. Each received event becomes a colored, indented
' LogItem queued in the view model's LogAdd on the UI thread; a short timer then calls MoveLines
' and scrolls to the last entry of Log. Setting LogViewer to True detaches from the live targets
' and rearranges the columns, and double-clicking a single row that has a row number raises
' RowDoubleclick.
Imports System.ComponentModel
Imports System.Timers
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Threading
Imports QuateTor.LogViewer
Imports NLog
Imports NLog.Common


Namespace QuateTor
Public Class NlogViewerWpf
    Public Sub New()

        ' Starts unconfigured; Initialized sets it True once at least one matching target has been
        ' connected.
        IsTargetConfigured = False

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        DataContext = Data
    End Sub



    Private Sub NlogViewerWpf_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized

        HeaderMessage.Header = My.Resources.Language.NlogViewer_Message
        HeaderTimestamp.Header = My.Resources.Language.NlogViewer_Timestamp
        HeaderLevel.Header = My.Resources.Language.NlogViewer_Level
        HeaderException.Header = My.Resources.Language.NlogViewer_Exception
        HeaderRow.Header = My.Resources.Language.NlogViewer_Row
        MenuItemCopyToClipboard.Header = My.Resources.Language.NlogViewer_CopyToClipboard
        MenuItemClearList.Header = My.Resources.Language.NlogViewer_ClearList


        ' Skipping here keeps a repeated Initialized pass from adding duplicate targets and
        ' handlers, and keeps a control already in LogViewer mode off the live targets.
        If (IsTargetConfigured = True OrElse LogViewer = True) Then Exit Sub

        Data.Padding = (New IndentationLayoutRenderer).IndentationPadding ' Set Property using default Properties

        If LogManager.Configuration IsNot Nothing Then
            Try
                ' Reload failures are swallowed so the viewer still connects to whatever targets
                ' the current configuration holds.
                LogManager.Configuration.Reload()
            Catch ex As Exception
            End Try

            ' connect to all NlogViewerCtrlTargets
            For Each item As NlogViewerCtrlTarget In From t In LogManager.Configuration.AllTargets Where TypeOf t Is NlogViewerCtrlTarget
                ' Kept so Loaded, Unloaded and the LogViewer setter can later detach and reattach
                ' the same targets.
                _targets.Add(item)
                IsTargetConfigured = True
                AddHandler item.LogReceived, AddressOf LogReceived
            Next

        End If

    End Sub


    Private Sub NlogViewerWpf_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Reattach after an unload; removing first keeps a single handler per target.
        If _logViewer Then Exit Sub
        For Each target As NlogViewerCtrlTarget In _targets
            RemoveHandler target.LogReceived, AddressOf LogReceived
            AddHandler target.LogReceived, AddressOf LogReceived
        Next
    End Sub

    Private Sub NlogViewerWpf_Unloaded(sender As Object, e As RoutedEventArgs) Handles Me.Unloaded
        ' Detaching stops the targets from calling into an unloaded control; the list is kept so
        ' Loaded can reattach.
        For Each target As NlogViewerCtrlTarget In _targets
            RemoveHandler target.LogReceived, AddressOf LogReceived
        Next
    End Sub

    Private _isTargetConfigured As Boolean
    Private ReadOnly _targets As New List(Of NlogViewerCtrlTarget)

    ''' <summary>
    ''' Debounce timer: LogReceived restarts it and its Elapsed handler moves the queued items into
    ''' the visible list; it starts disabled so nothing fires before the first event.
    ''' </summary>
    Private WithEvents _timer As New System.Timers.Timer With {.Interval = 10, .Enabled = False}

    Public Event RowDoubleclick(sender As Object, e As RowDoubleclickedEventArgs)
    Public Property Data As New LogViewerViewModel

    Private _logViewer As Boolean = False

    Public Property IsTargetConfigured As Boolean
        Get
            Return _isTargetConfigured
        End Get
        Private Set(value As Boolean)
            _isTargetConfigured = value
        End Set
    End Property

    Public Sub Clear()
        Data.Log.Clear()
    End Sub

    Private Sub ListViewNlog_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs)
        ' Only a single selection that carries a row number raises the event, so a handler always
        ' gets exactly one row.
        If Data.SelectedItems.Count <> 1 Then Exit Sub
        If Data.SelectedItems.First.Row Is Nothing Then Exit Sub
        RaiseEvent RowDoubleclick(Me, New RowDoubleclickedEventArgs With {.Row = Data.SelectedItems.First.Row})

    End Sub

    Public Class RowDoubleclickedEventArgs
        Inherits EventArgs

        Public Property Row As Integer

    End Class

    Public Property LogViewer As Boolean
        Get
            Return _logViewer
        End Get
        Set(value As Boolean)
            ' Assigning the current value again does nothing, which keeps handlers from being
            ' added or removed twice.
            If Not _logViewer.Equals(value) Then
                _logViewer = value

                For Each target As NlogViewerCtrlTarget In _targets
                    If _logViewer Then
                        RemoveHandler target.LogReceived, AddressOf LogReceived
                    Else
                        AddHandler target.LogReceived, AddressOf LogReceived
                    End If
                Next

                If _logViewer Then
                    ' Each Move places one column at the next fixed index, giving the order
                    ' Timestamp, Level, Row, Message, No, Exception without later moves disturbing
                    ' earlier ones.
                    Dim columns As GridViewColumnCollection = TryCast(ListViewNlog.View, GridView).Columns
                    HeaderNo.Width = 40
                    columns.Move(columns.IndexOf(HeaderTimestamp), 0)
                    columns.Move(columns.IndexOf(HeaderLevel), 1)
                    columns.Move(columns.IndexOf(HeaderRow), 2)
                    columns.Move(columns.IndexOf(HeaderMessage), 3)
                    columns.Move(columns.IndexOf(HeaderNo), 4)
                    ' NaN width lets the Exception column size itself to its content.
                    HeaderException.Width = Double.NaN
                    columns.Move(columns.IndexOf(HeaderException), 5)
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Return Data.Log.Count
        End Get
    End Property

    Protected Sub LogReceived(ByVal log As NLog.Common.AsyncLogEventInfo)

        ' Indentation 
        Data.MaxLines = CLng(log.LogEvent.Properties("maxLines"))
        Dim msg As New Text.StringBuilder(log.LogEvent.FormattedMessage)

        Dim indent As Integer = 0
        ' A numeric first format parameter is the indentation depth; e.g. a first parameter of 2
        ' prepends Data.Padding twice to the message.
        If log.LogEvent.Parameters IsNot Nothing AndAlso log.LogEvent.Parameters.Count > 0 AndAlso IsNumeric(log.LogEvent.Parameters(0)) Then
            indent = Val(log.LogEvent.Parameters(0))
        End If

        For i = 1 To indent
            msg.Insert(0, Data.Padding)
        Next


        Dim item As New LogItem With {.Message = msg.ToString, .Timestamp = log.LogEvent.TimeStamp.ToString, .Level = log.LogEvent.Level.ToString, .Exception = log.LogEvent.Exception?.ToString}

        Select Case log.LogEvent.Level
            Case LogLevel.Warn
                item.Color = Media.Brushes.Yellow
            Case LogLevel.Error
                item.Color = Media.Brushes.Tomato
            Case Else
                item.Color = Media.Brushes.Transparent
        End Select

        item.ToolTip = log.LogEvent.FormattedMessage

        ' Marshals onto the control's dispatcher so the queue and the timer are only changed on
        ' the UI thread.
        Me.Dispatcher.Invoke(Sub()
                                 Data.LogAdd.Add(item)
                                 ' Below 100 queued items, Stop then Start restarts the 10 ms
                                 ' countdown so bursts are batched; at 100 or more, Start on a
                                 ' running timer leaves the countdown alone, so a flush still
                                 ' happens during a steady stream.
                                 If Data.LogAdd.Count < 100 Then _timer.Stop()
                                 _timer.Start()
                             End Sub)
    End Sub

    Private Sub _timer_Elapsed(sender As Object, e As ElapsedEventArgs) Handles _timer.Elapsed
        ' Disabling first makes each flush one-shot until the next LogReceived starts the timer
        ' again.
        _timer.Enabled = False
        ' System.Timers raises Elapsed on a thread-pool thread, so the view model and the list
        ' view are updated through the dispatcher.
        Me.Dispatcher.Invoke(Sub()
                                 Data.MoveLines()
                                 ListViewNlog.ScrollIntoView(Data.Log.Last)
                             End Sub)
    End Sub

    Private Sub ListViewNlog_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If ListViewNlog.SelectedItems Is Nothing Then
            Data.SelectedItems = New List(Of LogItem)
            Exit Sub
        End If
        ' Mirrors the list view's selection into the view model, which the double-click handler
        ' reads.
        Data.SelectedItems = ListViewNlog.SelectedItems.Cast(Of LogItem).ToList
    End Sub
End Class
End Namespace
