Imports NLog
Imports NLog.Common
Imports NLog.Targets

Namespace QuateTor
''' <summary>
''' NLog target that stores its MaxLines under "maxLines" in each event's properties, then passes
''' the event to LogReceived subscribers.
''' </summary>
<Target("NlogViewerCtrl")>
    Public Class NlogViewerCtrlTarget
        Inherits Target

        Public Event LogReceived As Action(Of AsyncLogEventInfo)

        Public Property MaxLines As Long = -1

        Protected Overrides Sub Write(ByVal logEvent As AsyncLogEventInfo)
            logEvent.LogEvent.Properties("maxLines") = MaxLines

            RaiseEvent LogReceived(logEvent)
        End Sub
    End Class
End Namespace
