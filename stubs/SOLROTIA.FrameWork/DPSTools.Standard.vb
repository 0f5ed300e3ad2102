' Stand-in for the maker framework's local database defaults under its other name
' (DPS.FrameWork.Common.DPSTools.Standard): the same as SOLROTIATools.Standard.
Namespace SOLROTIA.FrameWork.Common.DPSTools

    Public Class Standard
        Inherits SOLROTIATools.Standard
    End Class

End Namespace
