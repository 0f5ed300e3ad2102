Imports System.IO
Imports System.Reflection
Imports QuateTor.Interfaces
Imports NLog
Imports NLog.Config
Imports NLog.Targets
Imports NLog.Targets.Wrappers

#Region "Loghelper"
Namespace QuateTor
''' <summary>
''' Sends log calls from every instance to one shared NLog logger. Each instance keeps its own
''' Indent and LogFileId, wraps each request in a LogAction and passes it to ProcessLog, which
''' flushes, renames the log file or writes an entry. A write publishes the file id through the
''' global diagnostics context and passes the indent as the event's first parameter for
''' IndentationLayoutRenderer. SetLoggerConfigfile replaces the logger for all instances.
''' </summary>
Public Class LogHelper
    Private Shared _versionNlog As Version = Nothing
    Private Shared _logger As NLog.Logger = Nothing

    ''' <summary>
    ''' Reads the NLog informational version. If parsing fails, _versionNlog stays Nothing and the
    ''' read is retried on every access.
    ''' </summary>
    Private Shared ReadOnly Property Logger As NLog.Logger
        Get
            If _versionNlog Is Nothing Then
                Try
                    Dim v As String = CType(GetType(NLog.LogManager).Assembly.GetCustomAttributes(GetType(AssemblyInformationalVersionAttribute), False).FirstOrDefault, AssemblyInformationalVersionAttribute).InformationalVersion
                    ' Strips build metadata so Version can parse the string; "4.7.0+abc" becomes
                    ' "4.7.0".
                    If v.Contains("+") Then
                        v = v.Substring(0, v.IndexOf("+"))
                    End If
                    _versionNlog = New Version(v)
                Catch
                End Try
            End If
            If _logger Is Nothing Then
                _logger = NLog.LogManager.GetCurrentClassLogger
            End If
            Return _logger
        End Get
    End Property

    ''' <summary>
    ''' Builds a separate factory from the XML file and keeps its logger; the cached version is left
    ''' as it is.
    ''' </summary>
    Public Shared Sub SetLoggerConfigfile(configFile As String)
        Dim factory As New NLog.LogFactory
        factory.Configuration = New XmlLoggingConfiguration(configFile)
        _logger = factory.GetCurrentClassLogger

    End Sub
    Public Property Indent As Integer = 0

    Property LogFileId As String = "File_Log"

    Sub New()
        Me.LogFileId = "File_Log"
    End Sub

    Sub Log(level As IRunContext.LogLevel, message As String)
        ' Indent defaults to 0, so plain messages take the indent branch of WriteLog unless Indent
        ' is set to -1.
        Dim logaction As New LogAction With {.Indent = Me.Indent, .Level = level, .LogFileId = Me.LogFileId, .Message = message}
        ProcessLog(logaction)
    End Sub

    Sub Log(level As IRunContext.LogLevel, message As String, exception As Exception)
        ' No Indent is copied, so the action keeps -1 and WriteLog takes the exception branch.
        Dim logaction As New LogAction With {.Ex = exception, .Level = level, .LogFileId = Me.LogFileId, .Message = message}
        ProcessLog(logaction)
    End Sub
    Sub Flush()
        Dim logaction As New LogAction With {.Flush = True}
        ProcessLog(logaction)
    End Sub

    Sub RenameLogfile(addText As String)
        Dim logaction As New LogAction With {.LogfileAddText = addText}
        ProcessLog(logaction)
    End Sub

    Private Class LogAction
        Property Message As String = ""
        Property Ex As Exception = Nothing
        Property Indent As Integer = -1
        Property Level As IRunContext.LogLevel = IRunContext.LogLevel.Info
        Property LogFileId As String = ""
        Property Flush As Boolean = False
        Property LogfileAddText As String = ""
    End Class
    ''' <summary>
    ''' Flush takes precedence over rename, and rename over writing; flush and rename actions write
    ''' no message.
    ''' </summary>
    Private Shared Sub ProcessLog(la As LogAction)

        If la Is Nothing Then Exit Sub

        If la.Flush Then
            FlushLog()
            Exit Sub
        End If

        If Not String.IsNullOrEmpty(la.LogfileAddText) Then
            RenameLogfile(la)
            Exit Sub
        End If

        WriteLog(la)
    End Sub

    Private Shared Sub WriteLog(la As LogAction)
        Dim level As NLog.LogLevel = NLog.LogLevel.Off
        Select Case la.Level
            Case IRunContext.LogLevel.Off
                level = NLog.LogLevel.Off
            Case IRunContext.LogLevel.Trace
                level = NLog.LogLevel.Trace
            Case IRunContext.LogLevel.Debug
                level = NLog.LogLevel.Debug
            Case IRunContext.LogLevel.Info
                level = NLog.LogLevel.Info
            Case IRunContext.LogLevel.Warn
                level = NLog.LogLevel.Warn
            Case IRunContext.LogLevel.Error
                level = NLog.LogLevel.Error
            Case IRunContext.LogLevel.Fatal
                level = NLog.LogLevel.Fatal
        End Select

        Dim msg As String = la.Message

        ' Doubling the braces stops NLog from reading message text as placeholders, so "a{b}" is
        ' passed as "a{{b}}" and renders as "a{b}".
        msg = msg.Replace("{", "{{").Replace("}", "}}")

        ' This value is process-wide, so layouts reading fileID see the id from the most recent
        ' write.
        GlobalDiagnosticsContext.Set("fileID", la.LogFileId)

        If la.Indent = -1 Then
            ' _versionNlog is read before Logger is touched, so on the first write it is still
            ' Nothing and the exception-first overload is used, as it is for 4.3.11 and later.
            If _versionNlog Is Nothing OrElse _versionNlog.CompareTo(New Version("4.3.11")) >= 0 Then
                Logger.Log(level, la.Ex, msg)
            Else
                Logger.Log(level, msg, la.Ex)
            End If
        Else
            ' Because the braces are escaped, the indent string is not rendered into the text; it
            ' reaches layouts only as Parameters(0).
            Logger.Log(level, msg, la.Indent.ToString)
        End If

    End Sub

    Private Shared Sub RenameLogfile(la As LogAction)
        Try
            ' Tries Job_Log before File_Log and unwraps async wrappers. A target qualifies only if
            ' it is a file target whose file name contains "${gdc" after its first character.
            Dim targetNames As New List(Of String)(New String() {"Job_Log", "File_Log"})
            For Each targetName In targetNames
                Dim target As Target = Logger.Factory.Configuration.FindTargetByName(targetName)
                If target Is Nothing Then Continue For
                Dim at As AsyncTargetWrapper = TryCast(target, AsyncTargetWrapper)
                If at IsNot Nothing Then
                    target = at.WrappedTarget
                End If
                Dim ft As FileTarget = TryCast(target, FileTarget)

                If ft IsNot Nothing AndAlso ft.FileName.ToString.IndexOf("${gdc") > 0 Then
                    Logger.Factory.Flush()
                    ' Flushing first writes pending entries. The name is rendered with the current
                    ' GDC, and the text goes before the extension, so "logs\run.txt" with "_ok"
                    ' becomes "logs\run_ok.txt".
                    Dim fileName As String = ft.FileName.Render(LogEventInfo.CreateNullEvent)
                    Dim newName As String = Path.Combine(Path.GetDirectoryName(fileName), Path.GetFileNameWithoutExtension(fileName) & la.LogfileAddText & Path.GetExtension(fileName))
                    Try
                        File.Move(fileName, newName)
                    Catch ex As Exception

                    End Try
                    ' Only the first qualifying target is handled; a failed move is ignored and
                    ' later targets are not tried.
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Shared Sub FlushLog()
        ' Waits at most 500 ms for pending writes.
        Logger.Factory.Flush(500)
    End Sub


End Class
End Namespace
#End Region
