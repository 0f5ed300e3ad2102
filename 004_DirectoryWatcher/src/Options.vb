''' <summary>
''' Holds application settings in one shared, read-only instance reached through Enviroment.General;
''' EditorBrowsable Never hides the nested classes from editor completion lists.
''' </summary>
Public Class Options
    Public Shared ReadOnly Enviroment As New OptionsEnviroment

    <System.ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never)>
    Public Class OptionsEnviroment
        Public Property General As New OptionsGeneral
    End Class

    <System.ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never)>
    Public Class OptionsGeneral
        Public Property Language As String = ""

    End Class

End Class
