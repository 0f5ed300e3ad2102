' Plain stand-in for the SWOOD API manager (EFICAD.SWOOD.Interop.API.CSWOODAPIMgr).
Namespace EFICAD.SWOOD.Interop.API

    Public Class CSWOODAPIMgr

        ''' <summary>Starts the SWOOD Center server (its stand-in, on 127.0.0.1:9000).</summary>
        Public Sub RunSWOODCenterServer()
            EFICAD.SWOOD.SWOODCenter.SharedInterfaces.SWOODCenterServer.Start()
        End Sub

    End Class

End Namespace
