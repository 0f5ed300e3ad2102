' Stand-in for the maker framework's log (SOLROTIA.FrameWork.Common.Log): writes an entry with its
' level, text and exception to the trace listeners of the program.
Namespace SOLROTIA.FrameWork.Common

    Public Class Log

        Public Enum LogLevel
            Trace
            Debug
            Info
            Warn
            [Error]
            Fatal
        End Enum

        Public Shared Sub Log(level As LogLevel, message As String, exception As Exception)
            Diagnostics.Trace.WriteLine($"{Now:yyyy-MM-dd HH:mm:ss} {level}: {message}{If(exception Is Nothing, "", Environment.NewLine & exception.ToString())}")
        End Sub

    End Class

End Namespace
