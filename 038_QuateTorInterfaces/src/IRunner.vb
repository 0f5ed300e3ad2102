' The runner contract: a cancellation flag, progress reporting with a tag, and posting of
' SendOrPostCallback delegates.
Imports System.Threading

Public Interface IRunner

    ReadOnly Property CancellationPending As Boolean
    Sub ReportProgress(ByVal percentProgress As Integer, ByVal tag As Object)
    Sub Delegates(ByVal d As SendOrPostCallback, ByVal tag As Object)

End Interface
