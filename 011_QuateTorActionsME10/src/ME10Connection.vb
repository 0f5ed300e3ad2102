Imports NDde.Client

''' <summary>
''' The DDE conversation with ME10 that the actions read from their connection variable. While the
''' variable is still empty, the conversation is opened here (service ME10, topic System) and kept
''' in the variable for the later steps.
''' </summary>
Friend Module ME10Connection

    Friend Function [Get](context As QuateTor.Interfaces.IRunContext, name As String) As Object
        Dim client = context.Variable.Get(name)
        If client Is Nothing Then
            Dim dde As New DdeClient("ME10", "System")
            dde.Connect()
            context.Variable.Set(name, dde)
            client = dde
        End If
        Return client
    End Function

End Module
