Imports System.Threading
Imports QuateTor.Interfaces

Namespace QuateTor
    ''' <summary>
    ''' Run state of one RunContext. ReportProgress writes its tag to the log (text, an exception,
    ''' or an ignored error as a warning) and hands percentages on to the job's BackgroundWorker.
    ''' </summary>
    Public Class Runner
        Implements IRunner

        Private ReadOnly _log As LogHelper

        Public Sub New(log As LogHelper)
            _log = log
        End Sub

        Public Property BackgroundWorker As ComponentModel.BackgroundWorker
        Public Property SyncContext As SynchronizationContext
        Public Property Cancel As Boolean
        Public Property Pause As Boolean
        Public Property PauseThread As Thread
        Public Property LastException As Exception

        Public ReadOnly Property IsBusy As Boolean
            Get
                Return BackgroundWorker IsNot Nothing AndAlso BackgroundWorker.IsBusy
            End Get
        End Property

        Public ReadOnly Property CancellationPending As Boolean Implements IRunner.CancellationPending
            Get
                Return Cancel OrElse (BackgroundWorker IsNot Nothing AndAlso BackgroundWorker.CancellationPending)
            End Get
        End Property

        Public Sub ReportProgress(percentProgress As Integer, tag As Object) Implements IRunner.ReportProgress
            If TypeOf tag Is Exception Then
                _log.Log(IRunContext.LogLevel.Error, DirectCast(tag, Exception).Message, DirectCast(tag, Exception))
            ElseIf TypeOf tag Is Job.QuateTorWarningException Then
                Dim ex = DirectCast(tag, Job.QuateTorWarningException).Exception
                _log.Log(IRunContext.LogLevel.Warn, ex.Message, ex)
            ElseIf tag IsNot Nothing AndAlso tag.ToString.Length > 0 Then
                _log.Log(IRunContext.LogLevel.Info, tag.ToString)
            End If
            If BackgroundWorker IsNot Nothing AndAlso percentProgress >= 0 Then
                BackgroundWorker.ReportProgress(percentProgress, tag)
            End If
        End Sub

        ''' <summary>
        ''' Runs the delegate on the caller's SynchronizationContext (the UI thread), if there is one.
        ''' </summary>
        Public Sub Delegates(d As SendOrPostCallback, tag As Object) Implements IRunner.Delegates
            If SyncContext IsNot Nothing Then
                SyncContext.Send(d, tag)
            Else
                d(tag)
            End If
        End Sub
    End Class
End Namespace
