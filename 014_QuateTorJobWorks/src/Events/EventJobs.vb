' Keeps the event-job settings for part, assembly and drawing documents, with one EventJobs
' subclass per document kind. Each constructor passes a localized menu title and the file service
' to the base class. Load copies the saved key/value pairs for its document kind from
' EventJobsSettings onto matching properties through reflection. Save reads those properties back
' into a new dictionary for its own kind and persists the settings. Assembly and drawing jobs are
' loaded and saved only in full-function mode, while part jobs are not gated.
Imports SOLROTIA.FrameWork.MVVM.IOService
Imports QuateTor.JobWorks.AppSettings

Namespace Events


    Public Class PartDocumenEventJobs
        Inherits EventJobs

        Public Sub New(ioService As IFileService)
            MyBase.New(My.Resources.Language.JobMenu_Parts, ioService)
        End Sub

        ''' <summary>
        ''' Because this is declared Overloads rather than Overrides, it hides the base member with
        ''' the same signature, so code holding an EventJobs reference sees the base value instead.
        ''' Part jobs always report enabled.
        ''' </summary>
        Public Overloads ReadOnly Property UiEnabled As Boolean
            Get
                Return True
            End Get
        End Property


        Public Overrides Sub Load()
            ' A property takes part only if it is writable and its name ends in "job" in any
            ' letter case. Each stored key is matched to a property name ignoring case, so a key
            ' "openjob" would fill a property "OpenJob". Keys with no matching property are
            ' skipped through the null-conditional call.
            Dim props = GetType(PartDocumenEventJobs).GetProperties().Where(Function(p) p.CanWrite AndAlso p.Name.EndsWith("job", StringComparison.InvariantCultureIgnoreCase))
            For Each e In EventJobsSettings.PartEventJobs
                Dim p = props?.FirstOrDefault(Function(x) x.Name.Equals(e.Key, StringComparison.InvariantCultureIgnoreCase))
                p?.SetValue(Me, e.Value)
            Next
        End Sub

        Public Overrides Sub Save()
            ' Properties are read from the EventJobs type rather than the derived type, so only
            ' members visible on EventJobs are written. The stored dictionary is replaced as a
            ' whole with those names and values.
            Dim props = GetType(EventJobs).GetProperties().Where(Function(p) p.CanWrite AndAlso p.Name.EndsWith("job", StringComparison.InvariantCultureIgnoreCase))
            EventJobsSettings.PartEventJobs = props.ToDictionary(Function(prop As Reflection.PropertyInfo) prop.Name, Function(prop As Reflection.PropertyInfo) CStr(prop.GetValue(Me)))
            ' Persists the settings right after the part dictionary is replaced.
            EventJobsSettings.Save()
        End Sub
    End Class

    Public Class AssemblyDocumenEventJobs
        Inherits EventJobs

        Public Sub New(ioService As IFileService)
            MyBase.New(My.Resources.Language.JobMenu_Assemblies, ioService)
        End Sub

        ''' <summary>
        ''' Used by both Load and Save to gate assembly jobs on the full-function mode.
        ''' </summary>
        Public Overloads ReadOnly Property UiEnabled As Boolean
            Get
                Return MainSettings.FunctionsMode = MainSettings.FunctionsModeEnum.FullFunction
            End Get
        End Property

        Public Overrides Sub Load()
            ' Outside full-function mode nothing is loaded and the properties keep their defaults.
            ' Save applies the same check, so those defaults never replace the stored values.
            If Not UiEnabled Then Return
            Dim props = GetType(AssemblyDocumenEventJobs).GetProperties().Where(Function(p) p.CanWrite AndAlso p.Name.EndsWith("job", StringComparison.InvariantCultureIgnoreCase))
            For Each e In EventJobsSettings.AssemblyEventJobs
                Dim p = props?.FirstOrDefault(Function(x) x.Name.Equals(e.Key, StringComparison.InvariantCultureIgnoreCase))
                p?.SetValue(Me, e.Value)
            Next
        End Sub

        Public Overrides Sub Save()
            If Not UiEnabled Then Return
            Dim props = GetType(EventJobs).GetProperties().Where(Function(p) p.CanWrite AndAlso p.Name.EndsWith("job", StringComparison.InvariantCultureIgnoreCase))
            EventJobsSettings.AssemblyEventJobs = props.ToDictionary(Function(prop As Reflection.PropertyInfo) prop.Name, Function(prop As Reflection.PropertyInfo) CStr(prop.GetValue(Me)))
            EventJobsSettings.Save()
        End Sub

    End Class

    Public Class DrawingDocumenEventJobs
        Inherits EventJobs

        Public Sub New(ioService As IFileService)
            MyBase.New(My.Resources.Language.JobMenu_Drawings, ioService)
        End Sub

        Public Overloads ReadOnly Property UiEnabled As Boolean
            Get
                ' Uses the same mode check as assembly jobs.
                Return MainSettings.FunctionsMode = MainSettings.FunctionsModeEnum.FullFunction
            End Get
        End Property

        Public Overrides Sub Load()
            If Not UiEnabled Then Return
            Dim props = GetType(DrawingDocumenEventJobs).GetProperties().Where(Function(p) p.CanWrite AndAlso p.Name.EndsWith("job", StringComparison.InvariantCultureIgnoreCase))
            For Each e In EventJobsSettings.DrawingEventJobs
                Dim p = props?.FirstOrDefault(Function(x) x.Name.Equals(e.Key, StringComparison.InvariantCultureIgnoreCase))
                p?.SetValue(Me, e.Value)
            Next
        End Sub

        Public Overrides Sub Save()
            ' The same gate as in Load, so a skipped load is never followed by a save of default
            ' values.
            If Not UiEnabled Then Return
            Dim props = GetType(EventJobs).GetProperties().Where(Function(p) p.CanWrite AndAlso p.Name.EndsWith("job", StringComparison.InvariantCultureIgnoreCase))
            EventJobsSettings.DrawingEventJobs = props.ToDictionary(Function(prop As Reflection.PropertyInfo) prop.Name, Function(prop As Reflection.PropertyInfo) CStr(prop.GetValue(Me)))
            EventJobsSettings.Save()
        End Sub
    End Class
End Namespace
