' Stand-in for the users and groups of the PDM vault (EPDM.Interop.epdm IEdmUserMgr5/7, IEdmUser5..10,
' IEdmUserGroup5). Users come from the logins and from Admin.txt, groups from Admin.txt; messages sent
' to them are kept in the vault database ("user TAB title TAB body").
Namespace EPDM.Interop.epdm

    Friend Class VaultUserMgr
        Implements IEdmUserMgr7

        Private ReadOnly _vault As EdmVault5

        Public Sub New(vault As EdmVault5)
            _vault = vault
        End Sub

        Public Function GetLoggedInUser() As IEdmUser5 Implements IEdmUserMgr5.GetLoggedInUser
            Return New VaultUser(_vault, _vault.User)
        End Function

        ''' <summary>
        ''' The argument goes through CStr and is looked up only as a user name, so a numeric user
        ''' ID finds no user in this stub, whereas the real user manager accepts a name or an ID.
        ''' </summary>
        Public Function GetUser(name As Object) As IEdmUser5 Implements IEdmUserMgr5.GetUser
            Dim u = _vault.Session.GetUser(CStr(name), False)
            Return If(u Is Nothing, Nothing, New VaultUser(_vault, u))
        End Function

        Public Function GetUserGroup(name As Object) As IEdmUserGroup5 Implements IEdmUserMgr5.GetUserGroup
            Dim members As String() = Nothing
            If Not _vault.Session.Groups.TryGetValue(CStr(name), members) Then Return Nothing
            Return New VaultGroup(_vault, CStr(name), members)
        End Function

        Public Function GetFirstUserPosition() As IEdmPos5 Implements IEdmUserMgr5.GetFirstUserPosition
            Return New VaultPos(_vault.Session.Data.Users.ToList)
        End Function

        Public Function GetNextUser(pos As IEdmPos5) As IEdmUser5 Implements IEdmUserMgr5.GetNextUser
            Return New VaultUser(_vault, CType(VaultPos.Next(pos), UserRec))
        End Function

        ''' <summary>The users logged in to the vault from this process.</summary>
        Public Function GetFirstLoggedInUserPosition(vaultName As String) As IEdmPos5 Implements IEdmUserMgr5.GetFirstLoggedInUserPosition
            ' The vaultName argument is ignored: only the names logged in to this vault from this
            ' process are listed, while the real manager lists the users logged in to the vault it
            ' is given.
            Return New VaultPos(_vault.Session.LoggedIn.ToList)
        End Function

        ''' <summary>
        ''' loginTime is left as the caller passed it, unlike the real manager, which returns the
        ''' time of the login.
        ''' </summary>
        Public Sub GetNextLoggedInUser(pos As IEdmPos5, ByRef userName As String, ByRef computerName As String, ByRef vaultName As String, ByRef loginTime As String) Implements IEdmUserMgr5.GetNextLoggedInUser
            userName = CStr(VaultPos.Next(pos))
            computerName = Environment.MachineName
            vaultName = _vault.Session.Name
        End Sub

    End Class

    Friend Class VaultUser
        Implements IEdmUser10

        Private ReadOnly _vault As EdmVault5, _rec As UserRec

        Public Sub New(vault As EdmVault5, rec As UserRec)
            _vault = vault : _rec = rec
        End Sub

        Public ReadOnly Property ID As Integer Implements IEdmUser5.ID
            Get
                Return _rec.ID
            End Get
        End Property

        Public ReadOnly Property Name As String Implements IEdmUser5.Name
            Get
                Return _rec.Name
            End Get
        End Property

        Public ReadOnly Property FullName As String Implements IEdmUser10.FullName
            Get
                Return _rec.FullName
            End Get
        End Property

        Public ReadOnly Property Initials As String Implements IEdmUser10.Initials
            Get
                Return _rec.Initials
            End Get
        End Property

        Public ReadOnly Property UserData As String Implements IEdmUser10.UserData
            Get
                Return _rec.UserData
            End Get
        End Property

        Public ReadOnly Property Email As String Implements IEdmUser10.Email
            Get
                Return _rec.Email
            End Get
        End Property

        Public ReadOnly Property Vault As IEdmVault5 Implements IEdmUser7.Vault
            Get
                Return _vault
            End Get
        End Property

        Public Sub SendMsg(title As String, body As String) Implements IEdmUser5.SendMsg
            _vault.Session.Data.Messages.Add(_rec.Name & vbTab & title & vbTab & body)
            _vault.Session.Save()
        End Sub

    End Class

    Friend Class VaultGroup
        Implements IEdmUserGroup5

        Private ReadOnly _vault As EdmVault5, _name As String, _members As String()

        Public Sub New(vault As EdmVault5, name As String, members As String())
            _vault = vault : _name = name : _members = members
        End Sub

        Public ReadOnly Property Name As String Implements IEdmUserGroup5.Name
            Get
                Return _name
            End Get
        End Property

        ''' <summary>Each member of the group gets the message.</summary>
        Public Sub SendMsg(title As String, body As String, Optional recursive As Boolean = False) Implements IEdmUserGroup5.SendMsg
            For Each m In _members
                _vault.Session.Data.Messages.Add(m & vbTab & title & vbTab & body)
            Next
            _vault.Session.Save()
        End Sub

    End Class

End Namespace
