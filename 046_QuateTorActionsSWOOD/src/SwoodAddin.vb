' Gets a SolidWorks add-in object by passing SWOODDesignPid to Addin.GetAddin, which reports load
' problems through addinLoaded.
Imports SolidWorks.Interop.sldworks
Imports SOLROTIA.FrameWork.SolidWorks


Public Class SwoodAddin

    Public Const SWOODDesignPid As String = "EFIBOISSWCAD.EFIBOISSWCADAddIn"
    Public Const SWOODCAMPid As String = "EFICAD.SWOODCAMUI.SWOODCAMAddIn"

    'Überladene Funktionsdefinition für Optinal Parameter
    Public Shared Function GetAddin(swApp As SldWorks, Optional ByRef addinLoaded As Addin.LoadAddinError = Addin.LoadAddinError.NoError) As Object
        Return Addin.GetAddin(SWOODDesignPid, swApp, addinLoaded)
    End Function


End Class
