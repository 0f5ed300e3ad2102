Imports System.ComponentModel

Public Class Options

    ''' <summary>
    ''' Shared by the whole program; settings are reached as Options.Environment.General, whose
    ''' Language defaults to empty and TopMost to False.
    ''' </summary>
    Public Shared ReadOnly Environment As New OptionsEnvironment

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Class OptionsEnvironment
        Public Property General As New OptionsEnvironmentGeneral
    End Class

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Class OptionsEnvironmentGeneral
        Public Property Language As String = ""
        Public Property TopMost As Boolean = False
    End Class
End Class
