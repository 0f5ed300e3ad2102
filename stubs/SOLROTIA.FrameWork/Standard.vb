' Stand-in for the maker framework's default connection of the local database
' (SOLROTIA.FrameWork.Common.SOLROTIATools.Standard.LocalDb): here the SQL Server replacement on this machine.
Namespace SOLROTIA.FrameWork.Common.SOLROTIATools

    Public Class Standard

        Public Class LocalDb
            Public Shared ReadOnly Property Server As String = "127.0.0.1"
            Public Shared ReadOnly Property Database As String = "QuateTor"
            Public Shared ReadOnly Property IntegradedSecurity As Boolean = False
            Public Shared ReadOnly Property User As String = "sa"
            Public Shared ReadOnly Property Password As String = ""
        End Class

    End Class

End Namespace
