' Keeps settings in two shared read-only instances, so all callers share one Enviroment and one
' Database object.
Imports System.ComponentModel

Public Class Options



    Public Shared ReadOnly Enviroment As New OptionsEnviroment
    Public Shared ReadOnly Database As New OptionsDatabase

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Class OptionsEnviroment

        Property [General] As New OptionsGeneral

    End Class

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Class OptionsGeneral

        Property [Language] As String = ""

        Property [PathToQuateTor] As String = ""

    End Class

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Class OptionsDatabase

        ''' <summary>
        ''' Keys compare case-insensitively under the current culture, so "Name" and "name" are one
        ''' entry.
        ''' </summary>
        Public User As New Dictionary(Of String, Object)(StringComparer.CurrentCultureIgnoreCase)

    End Class

End Class
