' Static logging front end over one lazily created LogHelper. Log always writes to the "File_Log"
' target: it flushes entries pending under another id, switches to "File_Log", logs, then restores
' the previous id and flushes again. This lets callers keep their own LogFileId between calls.
Imports QuateTor.Interfaces

Friend Class Utils
    Private Shared _logH As LogHelper
    Private Shared ReadOnly Property LogH() As LogHelper
        Get
            If _logH Is Nothing Then
                _logH = New LogHelper
            End If
            Return _logH
        End Get
    End Property

    Public Shared Sub Log(level As IRunContext.LogLevel, msg As String,
        Optional ex As Exception = Nothing)

        Dim previousLogFileId = LogH.LogFileId
        If LogH.LogFileId.Equals("File_Log") = False Then
            LogH.Flush()
        End If
        LogH.LogFileId = "File_Log"
        LogH.Log(level, msg, ex)

        LogH.LogFileId = previousLogFileId
        LogH.Flush()
    End Sub

    ''' <summary>
    ''' Changes the shared helper's id, which Log overrides only for its own entry.
    ''' </summary>
    Public Shared Property LogFileId As String
        Get
            Return LogH.LogFileId
        End Get
        Set(value As String)
            LogH.LogFileId = value
        End Set
    End Property

    Public Shared Sub FlushLog()
        LogH.Flush()
    End Sub


End Class
