' Plain stand-in for the SWOOD API manager (EFICAD.SWOOD.Interop.DPSAPI.CSWOODDPSAPIMgr).
Namespace EFICAD.SWOOD.Interop.DPSAPI

    Public Class CSWOODDPSAPIMgr

        ''' <summary>Starts the SWOOD Center server (its stand-in, on 127.0.0.1:9000).</summary>
        Public Sub RunSWOODCenterServer()
            EFICAD.SWOOD.SWOODCenter.SharedInterfaces.SWOODCenterServer.Start()
        End Sub

    End Class

End Namespace
