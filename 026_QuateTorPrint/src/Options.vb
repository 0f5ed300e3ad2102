''' <summary>
''' Holds process-wide options: one shared environment instance contains the general settings, and
''' the language setting defaults to an empty string.
''' </summary>
Public Class Options


    Public Shared ReadOnly Environment As New OptionsEnvironment

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Class OptionsEnvironment
        Public Property General() As New OptionsGeneral
    End Class

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Class OptionsGeneral
        Public Property Language() As String = ""
    End Class


End Class
