''' <summary>
''' Stores the web client and web app given to its constructor.
''' </summary>
Public Class clsDocumentMgr

    Private moRest As clsWebRequest
    Private mo3Dx As cls3DxWebApp

    Public Sub New(ByVal oRest As clsWebRequest, ByVal o3Dx As cls3DxWebApp)
        moRest = oRest
        mo3Dx = o3Dx
    End Sub

    
End Class
