' Stand-in for the reference tree's further interfaces of the PDM vault client's automation library
' (EPDM.Interop.epdm IEdmReference7/9, IEdmEnumeratorVariable7, IEdmFolder7): the members the job list's add-in
' (006) calls. A reference is counted once; its folder is the folder it was built with.
Namespace EPDM.Interop.epdm

    Partial Public Interface IEdmReference7 : Inherits IEdmReference5
        ReadOnly Property Name As String
        ReadOnly Property RefCount As Integer
        ReadOnly Property FolderID As Integer
        Function GetFirstChildPosition3(projectName As String, isTop As Boolean, recursive As Boolean, flags As Integer, configuration As String, version As Integer) As IEdmPos5
        Function GetFirstParentPosition2(version As Integer, recursive As Boolean, flags As Integer) As IEdmPos5
    End Interface
    Partial Public Interface IEdmReference9 : Inherits IEdmReference7 : End Interface

    Partial Public Interface IEdmEnumeratorVariable7 : Inherits IEdmEnumeratorVariable5
        Sub GetVersionVars(version As Integer, folderId As Integer, ByRef values As Object(), ByRef names As String(), data As EdmGetVarData)
    End Interface
    Partial Public Interface IEdmEnumeratorVariable8 : Inherits IEdmEnumeratorVariable7 : End Interface

    Partial Public Interface IEdmFolder6 : Inherits IEdmFolder5 : End Interface
    Partial Public Interface IEdmFolder7 : Inherits IEdmFolder6 : End Interface

    Partial Friend Class VaultFolder
        Implements IEdmFolder7
    End Class

    Partial Friend Class VaultReference
        Implements IEdmReference9

        Public ReadOnly Property Name As String Implements IEdmReference7.Name
            Get
                Return _file.Name
            End Get
        End Property

        Public ReadOnly Property RefCount As Integer Implements IEdmReference7.RefCount
            Get
                Return 1
            End Get
        End Property

        Public ReadOnly Property FolderID As Integer Implements IEdmReference7.FolderID
            Get
                Return _folderId
            End Get
        End Property

        ''' <summary>
        ''' The flags and configuration are dropped here, so the children of every configuration
        ''' come back. The real call lists the references of the named configuration and honours the
        ''' flags.
        ''' </summary>
        Public Function GetFirstChildPosition3(projectName As String, isTop As Boolean, recursive As Boolean, flags As Integer, configuration As String, version As Integer) As IEdmPos5 Implements IEdmReference7.GetFirstChildPosition3
            Return GetFirstChildPosition(projectName, isTop, recursive, version)
        End Function

        Public Function GetFirstParentPosition2(version As Integer, recursive As Boolean, flags As Integer) As IEdmPos5 Implements IEdmReference7.GetFirstParentPosition2
            Return GetFirstParentPosition(version, recursive)
        End Function

    End Class

End Namespace
