Imports NLog
Imports NLog.Common

''' <summary>
''' Creates the job window's live log. The log is the WPF NlogViewerWpf hosted in an ElementHost;
''' where WPF cannot run (Mono has neither WPF nor WindowsFormsIntegration), the same entries are
''' shown in a plain WinForms list, LogList. The WPF types are named only in CreateWpfLogViewer, so
''' the job window itself loads everywhere.
''' </summary>
Partial Public Class JobForm

    Private Sub CreateLogViewer()
        Try
            CreateWpfLogViewer()
        Catch ex As Exception When TypeOf ex Is IO.FileNotFoundException OrElse TypeOf ex Is TypeLoadException
            Dim list As New LogList
            ElementHostNlogViewer = list
            NlogViewer = list
        End Try
    End Sub

    Private Sub CreateWpfLogViewer()
        Dim host As New System.Windows.Forms.Integration.ElementHost
        Dim viewer As New NlogViewerWpf
        host.Child = viewer
        AddHandler viewer.RowDoubleclick, AddressOf LogView_GotoRow
        ElementHostNlogViewer = host
        NlogViewer = viewer
    End Sub

End Class

''' <summary>
''' The live log where WPF cannot run: one line per entry of the NlogViewerCtrl targets (time, level,
''' message, exception), with Clear and Count as NlogViewerWpf has them.
''' </summary>
Public Class LogList
    Inherits ListBox

    Private ReadOnly _targets As New List(Of NlogViewerCtrlTarget)

    Public Sub New()
        IntegralHeight = False
        HorizontalScrollbar = True
        If LogManager.Configuration IsNot Nothing Then
            For Each target In LogManager.Configuration.AllTargets.OfType(Of NlogViewerCtrlTarget)()
                _targets.Add(target)
                AddHandler target.LogReceived, AddressOf LogReceived
            Next
        End If
    End Sub

    Public Sub Clear()
        Items.Clear()
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return Items.Count
        End Get
    End Property

    ''' <summary>Runs on the logging thread; the line is added on the UI thread.</summary>
    Private Sub LogReceived(info As AsyncLogEventInfo)
        Dim ev = info.LogEvent
        Dim line = $"{ev.TimeStamp:HH:mm:ss}  {ev.Level.Name,-5}  {ev.FormattedMessage}" & If(ev.Exception Is Nothing, "", "  " & ev.Exception.Message)
        If InvokeRequired Then
            If IsHandleCreated Then BeginInvoke(Sub() AddLine(line))
        Else
            AddLine(line)
        End If
    End Sub

    Private Sub AddLine(line As String)
        Items.Add(line.Replace(vbCr, " ").Replace(vbLf, " "))
        TopIndex = Items.Count - 1
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        For Each target In _targets
            RemoveHandler target.LogReceived, AddressOf LogReceived
        Next
        _targets.Clear()
        MyBase.Dispose(disposing)
    End Sub

End Class
