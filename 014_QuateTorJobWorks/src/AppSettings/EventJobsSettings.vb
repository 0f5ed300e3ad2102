' Keeps three lists of event jobs, for assemblies, parts and drawings, in an
' EventJobsSettings.config file in the active settings folder, and exposes each list as a
' dictionary. The nested class holds the raw strings and reads or writes the file. The shared
' wrapper creates it from MainSettings.ActiveSettingsPath on first use, or again when Load is
' called. Each list is stored as key=value entries joined by "~;~". The getters parse that text
' afresh on every call, and the setters rebuild it; they change only memory until Save writes the
' file.
Imports System.Windows

Namespace AppSettings
Friend NotInheritable Class EventJobsSettings
    Private Class EventJobsSettingsClass
        Private ReadOnly Config As DPS.FrameWork.Common.Settings

        ''' <summary>
        ''' Config is assigned only after the file was read without error. On failure the error is
        ''' shown, the properties keep their empty defaults, and save does nothing.
        ''' </summary>
        Public Sub New(settingsPath As String)
            Try
                Dim path = IO.Path.Combine(settingsPath, "EventJobsSettings.config")
                Dim settings = New DPS.FrameWork.Common.Settings(path)
                settings.ReadClassProperties(Me)
                Config = settings
            Catch ex As Exception
                MainSettings.ShowSettingsError(ex)
            End Try
        End Sub

        Public Property AssemblyEventJobs As String = String.Empty

        Public Property PartEventJobs As String = String.Empty

        Public Property DrawingEventJobs As String = String.Empty


        Public Sub save()
            If Config Is Nothing Then Exit Sub
            Config.WriteClassProperties(Me)
        End Sub
    End Class


    ''' <summary>
    ''' The shared constructor sets this before any shared member runs, so the getters can use it
    ''' directly; Load replaces it without saving the previous instance.
    ''' </summary>
    Private Shared _eventJobsSettings As EventJobsSettingsClass = Nothing

    Const Separator = "~;~"

    Shared Sub New()
        ' The folder is taken once, when the class is first used; a later change of
        ' MainSettings.SettingsPath takes effect here only through Load.
        Load(MainSettings.ActiveSettingsPath)
    End Sub

    Public Shared Sub Load(path As String)
        _eventJobsSettings = New EventJobsSettingsClass(path)
    End Sub


    ''' <summary>
    ''' Writes all three lists together; setter changes reach the file only through this call.
    ''' </summary>
    Friend Shared Sub Save()
        If _eventJobsSettings IsNot Nothing Then _eventJobsSettings.save()
    End Sub


    Friend Shared Property AssemblyEventJobs() As IDictionary(Of String, String)
        Get
            ' An empty or blank stored string gives an empty dictionary. Entries that do not split
            ' into exactly two parts on '=' are dropped, so "a=1~;~b~;~c=x=y" yields only a→1. A
            ' repeated key makes ToDictionary throw an ArgumentException.
            Dim evs = _eventJobsSettings.AssemblyEventJobs.Split({Separator}, StringSplitOptions.None)
            If evs.Length <= 0 OrElse (evs.Length = 1 AndAlso String.IsNullOrEmpty(evs(0).Trim)) Then
                Return New Dictionary(Of String, String)
            End If
            Dim array = evs _
                .Select(Function(pair) pair.Split("="c)) _
                .Where(Function(pArr) pArr.Count = 2)             'Eintragsfehler (sp_mod_pp_rel, sp_mod_pp_rev, 16.03.2020)
            Dim ret = array.ToDictionary(Function(pArr) pArr(0), Function(pArr) pArr(1))

            CorrectEventJob(ret)

            Return ret
        End Get
        Set(value As IDictionary(Of String, String))
            ' Each pair is appended as key=value plus the separator, and the final separator is
            ' then removed, so {a:1, b:2} becomes "a=1~;~b=2" and an empty dictionary becomes an
            ' empty string. A key or value containing '=' or "~;~" does not come back unchanged
            ' from the getter.
            Dim str = value.Keys.Aggregate(String.Empty, Function(current, key) current & key.ToString & "=" & value(key).ToString & Separator)
            If str.EndsWith(Separator) Then
                str = str.Remove(str.Length - Separator.Length)
            End If
            _eventJobsSettings.AssemblyEventJobs = str
        End Set
    End Property

    Friend Shared Property DrawingEventJobs() As IDictionary(Of String, String)
        Get
            ' Parsed and filtered the same way as AssemblyEventJobs, from its own stored string.
            Dim evs = _eventJobsSettings.DrawingEventJobs.Split({Separator}, StringSplitOptions.None)
            If evs.Length <= 0 OrElse (evs.Length = 1 AndAlso String.IsNullOrEmpty(evs(0).Trim)) Then
                Return New Dictionary(Of String, String)
            End If
            Dim array = evs _
                .Select(Function(pair) pair.Split("="c)) _
                .Where(Function(pArr) pArr.Count = 2)             'Eintragsfehler (sp_mod_pp_rel, sp_mod_pp_rev, 16.03.2020)
            Dim ret = array.ToDictionary(Function(pArr) pArr(0), Function(pArr) pArr(1))

            CorrectEventJob(ret)

            Return ret
        End Get
        Set(value As IDictionary(Of String, String))
            Dim str = value.Keys.Aggregate(String.Empty, Function(current, key) current & key.ToString & "=" & value(key).ToString & Separator)
            If str.EndsWith(Separator) Then
                str = str.Remove(str.Length - Separator.Length)
            End If
            _eventJobsSettings.DrawingEventJobs = str
        End Set
    End Property

    Friend Shared Property PartEventJobs() As IDictionary(Of String, String)
        Get
            Dim evs = _eventJobsSettings.PartEventJobs.Split({Separator}, StringSplitOptions.None)
            If evs.Length <= 0 OrElse (evs.Length = 1 AndAlso String.IsNullOrEmpty(evs(0).Trim)) Then
                Return New Dictionary(Of String, String)
            End If
            Dim array = evs _
                .Select(Function(pair) pair.Split("="c)) _
                .Where(Function(pArr) pArr.Count = 2)            'Eintragsfehler (sp_mod_pp_rel, sp_mod_pp_rev, 16.03.2020)
            Dim ret = array.ToDictionary(Function(pArr) pArr(0), Function(pArr) pArr(1))

            CorrectEventJob(ret)

            Return ret
        End Get
        Set(value As IDictionary(Of String, String))
            Dim str = value.Keys.Aggregate(String.Empty, Function(current, key) current & key.ToString & "=" & value(key).ToString & Separator)
            If str.EndsWith(Separator) Then
                str = str.Remove(str.Length - Separator.Length)
            End If
            _eventJobsSettings.PartEventJobs = str
        End Set
    End Property

    ''' <summary>
    ''' Values that are exactly "~;" become empty strings. The keys are collected into a list first,
    ''' because assigning to the dictionary while enumerating it would throw.
    ''' </summary>
    Private Shared Sub CorrectEventJob(eventJobs As IDictionary(Of String, String))
        For Each k In eventJobs.Where(Function(kv) kv.Value IsNot Nothing AndAlso kv.Value.Equals("~;")).Select(Function(kv) kv.Key).ToList
            eventJobs(k) = String.Empty
        Next
    End Sub
End Class
End Namespace
