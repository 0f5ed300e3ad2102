''' <summary>
''' Routes the application's own log levels to NLog through one logger. The first Logger access
''' stores an instance log name in NLog's global diagnostics context and reads NLog's version. That
''' version later decides the argument order used when an exception is logged. LogInstance reads and
''' replaces the same global value.
''' </summary>
Public Class LogHelper
    ''' <summary>
    ''' Stays Nothing when the version attribute cannot be read or parsed, and Nothing is then
    ''' treated like a newer NLog.
    ''' </summary>
    Private Shared _versionNlog As Version
    Private Shared ReadOnly Property Logger As NLog.Logger
        Get
            ' The one-time setup runs on the first call of any Log overload, not when the type
            ' loads.
            If _initialized = False Then
                _initialized = True
                ' The name holds only date and millisecond parts of the current time.
                NLog.GlobalDiagnosticsContext.Set("ViewBoxInstance", $"Log_File_{Now.ToString("yyyy_MM_dd_fff")}")
                Try
                    _versionNlog = New Version(CType(GetType(NLog.LogManager).Assembly.GetCustomAttributes(GetType(System.Reflection.AssemblyInformationalVersionAttribute), False).FirstOrDefault, System.Reflection.AssemblyInformationalVersionAttribute).InformationalVersion)
                Catch
                End Try
            End If
            Return NLog.LogManager.GetCurrentClassLogger()
        End Get
    End Property
    Private Shared _initialized As Boolean = False
    Public Enum LogLevel
        ''' <summary>
        ''' No logging.
        ''' </summary>
        Off = 0
        ''' <summary>
        ''' Trace logging, for code debugging.
        ''' </summary>
        Trace = 1
        ''' <summary>
        ''' Debug logging, for application debugging.
        ''' </summary>
        Debug = 2
        ''' <summary>
        ''' Informational messages.
        ''' </summary>
        Info = 3
        ''' <summary>
        ''' Warning messages.
        ''' </summary>
        Warn = 4
        ''' <summary>
        ''' Error messages.
        ''' </summary>
        [Error] = 5
        ''' <summary>
        ''' Fatal error messages.
        ''' </summary>
        Fatal = 6
        ' Names other ViewBox versions use
        Diagnostic = Debug
        ''' <summary>
        ''' Diagnostic, Information and Important share their values with Debug and Info, so they
        ''' log at those levels.
        ''' </summary>
        Information = Info
        Important = Info
    End Enum
    Public Shared Sub Log(ByVal level As LogLevel, ByVal message As String)
        Logger.Log(LogLevelToNlogLogLevel(level), message)
    End Sub
    ''' <summary>
    ''' Days are folded into the hours field, so a span longer than a day shows hours above 23.
    ''' </summary>
    Public Shared Sub Log(ByVal level As LogLevel, ByVal caller As String, ByVal ts As TimeSpan)
        ' Example: 1h 2m 3.045s becomes "caller: 01:02:03.045".
        Logger.Log(LogLevelToNlogLogLevel(level), $"{caller}: {(ts.Days * 24 + ts.Hours).ToString("00")}:{ts.Minutes.ToString("00")}:{ts.Seconds.ToString("00")}.{ts.Milliseconds.ToString("000")}")
    End Sub
    Public Shared Sub Log(ByVal level As LogLevel, ByVal message As String, ByVal exception As Exception)
        ' From NLog 4.3.11 on, or when the version is unknown, the exception is passed first;
        ' older versions take the message first.
        If _versionNlog Is Nothing OrElse _versionNlog.CompareTo(New Version("4.3.11")) >= 0 Then
            Logger.Log(LogLevelToNlogLogLevel(level), exception, message)
        Else
            Logger.Log(LogLevelToNlogLogLevel(level), message, exception)
        End If
    End Sub
    Private Shared Function LogLevelToNlogLogLevel(ByVal level As LogLevel) As NLog.LogLevel
        Select Case level
            Case LogLevel.Off
                Return NLog.LogLevel.Off
            Case LogLevel.Trace
                Return NLog.LogLevel.Trace
            Case LogLevel.Debug
                Return NLog.LogLevel.Debug
            Case LogLevel.Info
                Return NLog.LogLevel.Info
            Case LogLevel.Warn
                Return NLog.LogLevel.Warn
            Case LogLevel.Error
                Return NLog.LogLevel.[Error]
            Case LogLevel.Fatal
                Return NLog.LogLevel.Fatal
            ' Any value outside the listed levels maps to Off.
            Case Else
                Return NLog.LogLevel.Off
        End Select
    End Function
    ''' <summary>
    ''' Get / set current instance log file
    ''' </summary>
    ''' <returns>File name</returns>
    Public Property LogInstance As String
        Get
            ' This is an instance property, yet it reads and writes the same global value that the
            ' first Logger access sets.
            Return NLog.GlobalDiagnosticsContext.Get("ViewBoxInstance")
        End Get
        Set(value As String)
            NLog.GlobalDiagnosticsContext.Set("ViewBoxInstance", value)
        End Set
    End Property
End Class
