' Stand-in for the user groups of the PDM vault (EPDM.Interop.epdm IEdmUser8, IEdmUserGroup5,
' IEdmUserMgr5): the groups of Admin.txt, numbered in the order of their lines.
Namespace EPDM.Interop.epdm

    Partial Public Interface IEdmUser8 : Inherits IEdmUser7
        Sub GetGroupMemberships(ByRef groups As Object())
    End Interface
    Partial Public Interface IEdmUser10 : Inherits IEdmUser8 : End Interface
    Partial Public Interface IEdmUserGroup5
        ReadOnly Property ID As Integer
    End Interface
    Partial Public Interface IEdmUserMgr5
        Function GetFirstUserGroupPosition() As IEdmPos5
        Function GetNextUserGroup(pos As IEdmPos5) As IEdmUserGroup5
    End Interface

    Partial Friend Class VaultUser
        ''' <summary>The groups of Admin.txt that list this user.</summary>
        Public Sub GetGroupMemberships(ByRef groups As Object()) Implements IEdmUser8.GetGroupMemberships
            groups = _vault.Session.Groups.Where(Function(g) g.Value.Contains(_rec.Name, StringComparer.OrdinalIgnoreCase)).Select(Function(g) CObj(New VaultGroup(_vault, g.Key, g.Value))).ToArray
        End Sub
    End Class

    Partial Friend Class VaultGroup
        Public ReadOnly Property ID As Integer Implements IEdmUserGroup5.ID
            Get
                Return _vault.Session.Groups.Keys.ToList.FindIndex(Function(k) k.Equals(_name, StringComparison.OrdinalIgnoreCase)) + 1
            End Get
        End Property
    End Class

    Partial Friend Class VaultUserMgr
        Public Function GetFirstUserGroupPosition() As IEdmPos5 Implements IEdmUserMgr5.GetFirstUserGroupPosition
            Return New VaultPos(_vault.Session.Groups.ToList)
        End Function

        Public Function GetNextUserGroup(pos As IEdmPos5) As IEdmUserGroup5 Implements IEdmUserMgr5.GetNextUserGroup
            Dim g = CType(VaultPos.Next(pos), KeyValuePair(Of String, String()))
            Return New VaultGroup(_vault, g.Key, g.Value)
        End Function
    End Class

    Partial Public Class EdmVault5
        Public Function GetFirstUserGroupPosition() As IEdmPos5 Implements IEdmUserMgr5.GetFirstUserGroupPosition
            Return Users.GetFirstUserGroupPosition
        End Function

        Public Function GetNextUserGroup(pos As IEdmPos5) As IEdmUserGroup5 Implements IEdmUserMgr5.GetNextUserGroup
            Return Users.GetNextUserGroup(pos)
        End Function
    End Class

End Namespace
