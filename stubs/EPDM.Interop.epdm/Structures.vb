' Stand-in for the structures of the PDM vault client's automation library (EPDM.Interop.epdm).
Namespace EPDM.Interop.epdm

    ''' <summary>A file (document ID) in a folder (project ID).</summary>
    Public Structure EdmSelItem
        Public mlDocID As Integer
        Public mlProjID As Integer
    End Structure

    Public Structure EdmBomInfo
        Public mbsBomName As String
        Public mlBomID As Integer
    End Structure

    Public Structure EdmBomColumn
        Public mbsCaption As String
        Public mlVariableID As Integer
        Public meType As EdmBomColumnType
    End Structure

    Public Structure EdmBatchError2
        Public mlFileID As Integer
        Public mbsMessage As String
    End Structure

    ''' <summary>Receives version data from GetVersionVars; nothing is read from it.</summary>
    Public Class EdmGetVarData
    End Class

End Namespace
