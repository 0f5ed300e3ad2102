Namespace SWOODHelper

    ''' <summary>Column names of the MetaData table that the merge works on.</summary>
    Friend NotInheritable Class MetaData
        Public Const GUID As String = CDpsTaskId
        Public Const DPSGUID As String = CDpsGuid
    End Class

    ''' <summary>Column names of the ParentChild table that the merge works on.</summary>
    Friend NotInheritable Class ParentChild
        Public Const GUID As String = CDpsTaskId
        Public Const DPSGUIDParent As String = CDpsGuidParent
        Public Const DPSGUIDChild As String = CDpsGuidChild
    End Class

End Namespace
