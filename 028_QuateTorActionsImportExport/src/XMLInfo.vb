''' <summary>
''' One assembly to export: its DPSGUID and the ParentChild rows below it.
''' </summary>
Friend Class XMLInfo
    Public ReadOnly DPSGUID As String
    Public ReadOnly BOMEntries As DataTable

    Public Sub New(dpsGuid As String, bomEntries As DataTable)
        Me.DPSGUID = dpsGuid
        Me.BOMEntries = bomEntries
    End Sub
End Class
