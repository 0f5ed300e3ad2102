Namespace SWOODCenter.Editor

    ''' <summary>
    ''' A parameter value of an article as the database keeps it: name, alias and value.
    ''' </summary>
    Public Class DataValue
        Public Property Name As String
        Public Property [Alias] As String
        Public Property Value As String
    End Class

End Namespace
