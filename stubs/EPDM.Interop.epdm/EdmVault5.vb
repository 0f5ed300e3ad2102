' Stand-in for the vault object of the PDM vault client's automation library (EPDM.Interop.epdm):
' a login session on a vault of VaultStore.
Imports System.IO

Namespace EPDM.Interop.epdm

    Partial Public Class EdmVault5
        Implements IEdmVault11

        Friend Store As VaultStore
        Friend User As UserRec

        ''' <summary>
        ''' The password is ignored here, so any value logs in. The real vault rejects a wrong
        ''' password.
        ''' </summary>
        Public Sub Login(userName As String, password As String, vaultName As String) Implements IEdmVault5.Login
            Store = VaultStore.Open(vaultName)
            User = Store.GetUser(userName, True)
            If Not Store.LoggedIn.Contains(User.Name) Then Store.LoggedIn.Add(User.Name)
            Store.Save()
        End Sub

        ''' <summary>Logs in as the user of this Windows session.</summary>
        Public Sub LoginAuto(vaultName As String, hParentWnd As Integer) Implements IEdmVault5.LoginAuto
            ' The parent window is ignored, and the Windows user name is used with an empty
            ' password. The real call may show the vault's login dialog under that window when it
            ' cannot log in on its own.
            Login(Environment.UserName, "", vaultName)
        End Sub

        Public ReadOnly Property IsLoggedIn As Boolean Implements IEdmVault5.IsLoggedIn
            Get
                Return Store IsNot Nothing
            End Get
        End Property

        Friend Function Session() As VaultStore
            If Store Is Nothing Then Throw New InvalidOperationException("Not logged in to a vault.")
            Return Store
        End Function

        Public ReadOnly Property Name As String Implements IEdmVault5.Name
            Get
                Return Session.Name
            End Get
        End Property

        Public ReadOnly Property RootFolderPath As String Implements IEdmVault5.RootFolderPath
            Get
                Return Session.Root
            End Get
        End Property

        Public ReadOnly Property RootFolderID As Integer Implements IEdmVault5.RootFolderID
            Get
                Return 1
            End Get
        End Property

        Public ReadOnly Property RootFolder As IEdmFolder5 Implements IEdmVault5.RootFolder
            Get
                Return New VaultFolder(Me, Session.GetFolder(1))
            End Get
        End Property

        Public Function GetObject(type As EdmObjectType, id As Integer) As IEdmObject5 Implements IEdmVault5.GetObject
            Select Case type
                Case EdmObjectType.EdmObject_File
                    Dim f = Session.GetFile(id)
                    If f IsNot Nothing Then Return New VaultFile(Me, f)
                Case EdmObjectType.EdmObject_Folder
                    Dim f = Session.GetFolder(id)
                    If f IsNot Nothing Then Return New VaultFolder(Me, f)
                Case EdmObjectType.EdmObject_Workflow, EdmObjectType.EdmObject_State
                    Dim o = WorkflowObject(type, id)
                    If o IsNot Nothing Then Return o
            End Select
            Throw New ArgumentException($"No {type} with the ID {id} in the vault.")
        End Function

        Public Function GetFolderFromPath(path As String) As IEdmFolder5 Implements IEdmVault5.GetFolderFromPath
            Dim f = Session.FolderFromPath(path)
            Return If(f Is Nothing, Nothing, New VaultFolder(Me, f))
        End Function

        Public Function GetFileFromPath(path As String, ByRef folder As IEdmFolder5) As IEdmFile5 Implements IEdmVault5.GetFileFromPath
            folder = GetFolderFromPath(IO.Path.GetDirectoryName(path))
            If folder Is Nothing Then Return Nothing
            Return folder.GetFile(IO.Path.GetFileName(path))
        End Function

        Public Function CreateUtility(type As EdmUtility) As Object Implements IEdmVault5.CreateUtility
            Session()
            Select Case type
                Case EdmUtility.EdmUtil_Search : Return New VaultSearch(Me)
                Case EdmUtility.EdmUtil_UserMgr : Return New VaultUserMgr(Me)
                Case EdmUtility.EdmUtil_WorkflowMgr : Return New VaultWorkflowMgr(Me)
                Case EdmUtility.EdmUtil_VariableMgr, EdmUtility.EdmUtil_BatchUpdate, EdmUtility.EdmUtil_SerNoGen : Return New VaultVariables(Me)
                Case EdmUtility.EdmUtil_AddCustomRefs, EdmUtility.EdmUtil_BatchDelete, EdmUtility.EdmUtil_ClearLocalCache : Return New VaultBatch(Me)
            End Select
            Throw New NotSupportedException($"The utility {type} is not part of the vault stand-in.")
        End Function

        ''' <summary>The version of the stand-in's vault database.</summary>
        Public Sub GetVersion(ByRef major As Integer, ByRef minor As Integer) Implements IEdmVault5.GetVersion
            ' These are fixed numbers in this stub. The real call reports the version of the vault
            ' database it is connected to.
            major = 30
            minor = 0
        End Sub

        Public Function CreateSearch2() As IEdmSearch9
            Return New VaultSearch(Me)
        End Function

    End Class

    ''' <summary>An enumeration position over a list of objects.</summary>
    Friend Class VaultPos
        Implements IEdmPos5
        Public ReadOnly Items As IList
        Public Index As Integer

        Public Sub New(items As IList)
            Me.Items = items
        End Sub

        Public ReadOnly Property IsNull As Boolean Implements IEdmPos5.IsNull
            Get
                Return Index >= Items.Count
            End Get
        End Property

        Public Shared Function [Next](pos As IEdmPos5) As Object
            Dim p = DirectCast(pos, VaultPos)
            If p.IsNull Then Return Nothing
            p.Index += 1
            Return p.Items(p.Index - 1)
        End Function
    End Class

    Friend Class VaultStrLst
        Implements IEdmStrLst5
        Private ReadOnly _items As List(Of String)

        Public Sub New(items As List(Of String))
            _items = items
        End Sub

        Public ReadOnly Property Count As Integer Implements IEdmStrLst5.Count
            Get
                Return _items.Count
            End Get
        End Property

        Public Function GetHeadPosition() As IEdmPos5 Implements IEdmStrLst5.GetHeadPosition
            Return New VaultPos(_items)
        End Function

        Public Function GetNext(pos As IEdmPos5) As String Implements IEdmStrLst5.GetNext
            Return CStr(VaultPos.Next(pos))
        End Function
    End Class

End Namespace
