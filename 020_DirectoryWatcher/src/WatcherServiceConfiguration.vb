''' <summary>
''' Holds the list of watcher services and persists it as XML through XmlUtils, expanding
''' environment variables such as %ProgramData% in the path first. Save creates the target folder if
''' needed and then clears each service's PropertiesChanged flag. NameExists compares names
''' case-insensitively.
''' </summary>
Public Class WatcherServiceConfiguration

    Public ReadOnly Services As New List(Of WatcherService)

    Public Sub Load(ByVal file As String)
        file = Environment.ExpandEnvironmentVariables(file)
        XmlUtils.LoadXml(file, Me)
    End Sub

    Public Sub Save(ByVal file As String)
        file = Environment.ExpandEnvironmentVariables(file)
        If Not IO.Directory.Exists(IO.Path.GetDirectoryName(file)) Then
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(file))
        End If
        XmlUtils.SaveXml(file, Me)
        For Each ws As WatcherService In Services
            ws.PropertiesChanged = False
        Next
    End Sub

    Public Function NameExists(name As String)
        Return Services.Any(Function(service) String.Compare(service.Name, name, True) = 0)
    End Function

    Public ReadOnly Property ApplicationId As String
        Get
            Return "SOLROTIA DirectoryWatcher 1.0"
        End Get
    End Property

End Class
