' Stand-in for the host's entry in the running object table. Mono's GetObject(, ProgId) finds no
' running COM server, and its CreateObject knows no versioned ProgId ("SldWorks.Application.32"),
' so callers that import this namespace reach the running stand-in host here; any other ProgId is
' handed on to the Visual Basic run-time.
Namespace SolidWorks.Interop.sldworks

    Public Module RunningObjects

        Private Function IsHost(progId As String) As Boolean
            Return progId IsNot Nothing AndAlso (progId.Equals("SldWorks.Application", StringComparison.OrdinalIgnoreCase) OrElse
                                               progId.StartsWith("SldWorks.Application.", StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function GetObject(Optional PathName As String = Nothing, Optional [Class] As String = Nothing) As Object
            If Not IsHost([Class]) Then Return Interaction.GetObject(PathName, [Class])
            SyncLock SldWorksClass.Running
                If SldWorksClass.Running.Count = 0 Then Throw New Exception("Cannot create ActiveX component.")
                Return SldWorksClass.Running.Last()
            End SyncLock
        End Function

        Public Function CreateObject(ProgId As String, Optional ServerName As String = "") As Object
            If IsHost(ProgId) Then Return New SldWorksClass()
            Return Interaction.CreateObject(ProgId, ServerName)
        End Function

    End Module

End Namespace
