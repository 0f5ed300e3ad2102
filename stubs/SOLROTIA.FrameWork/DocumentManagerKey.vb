' Stand-in for the maker framework's Document Manager key lookup (SOLROTIA.FrameWork.Common.Tools).
' The key for a file version comes from the maker's licence; the stand-in has none and makes none:
' it gives an empty key, which the Document Manager refuses.
Namespace SOLROTIA.FrameWork.Common

    Partial Public Class Tools

        Public Shared Function GetDokumentManagerKey(latestSupportedFileVersion As Integer, password As String) As String
            Return String.Empty
        End Function

    End Class

End Namespace
