''' <summary>The user's choices (language, how the vault add-in collects files), kept beside JobListSettings in JobList.config.</summary>
Public NotInheritable Class JobListUserSettings

    ''' <summary>A culture name such as de-DE; empty: the system's.</summary>
    Public Shared Property Language As String
        Get
            Return JobListSettings.GetValue("Language")
        End Get
        Set(value As String)
            JobListSettings.SetValue("Language", value)
        End Set
    End Property

    ''' <summary>Which version of the references the add-in takes (its EPDMVersion).</summary>
    Public Shared Property Version As Integer
        Get
            Dim v As String = JobListSettings.GetValue("Version")
            Return If(v.Length = 0, 1, CInt(Val(v)))
        End Get
        Set(value As Integer)
            JobListSettings.SetValue("Version", value.ToString)
        End Set
    End Property

    ''' <summary>Which levels of the structure the add-in takes (its EPDMstructure).</summary>
    Public Shared Property TopOnly As Integer
        Get
            Return CInt(Val(JobListSettings.GetValue("TopOnly")))
        End Get
        Set(value As Integer)
            JobListSettings.SetValue("TopOnly", value.ToString)
        End Set
    End Property

    Public Shared Property OpenJobList As Boolean
        Get
            Return Not JobListSettings.GetValue("OpenJobList").Equals("False", StringComparison.OrdinalIgnoreCase)
        End Get
        Set(value As Boolean)
            JobListSettings.SetValue("OpenJobList", value.ToString)
        End Set
    End Property

    Public Shared Property ConsolidateFiles As Boolean
        Get
            Return Not JobListSettings.GetValue("ConsolidateFiles").Equals("False", StringComparison.OrdinalIgnoreCase)
        End Get
        Set(value As Boolean)
            JobListSettings.SetValue("ConsolidateFiles", value.ToString)
        End Set
    End Property

    Public Shared Sub Save()
        JobListSettings.Save()
    End Sub

End Class
