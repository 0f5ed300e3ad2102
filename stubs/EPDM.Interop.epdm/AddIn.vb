' Stand-in for the add-in side of the PDM vault client's automation library (EPDM.Interop.epdm):
' the add-in interface, its info and command structures, the command manager with which an add-in
' registers its menu commands and hooks, and the vault's named dictionaries (kept in
' "<view>.vault/Dictionaries/<name>.xml"). The vault client's part - creating the add-in, calling
' GetAddInInfo and OnCmd - is played by whoever hosts the add-in (an example or a test).
Imports System.IO
Imports System.Runtime.Serialization

Namespace EPDM.Interop.epdm

    Public Interface IEdmAddIn5
        Sub GetAddInInfo(ByRef poInfo As EdmAddInInfo, poVault As IEdmVault5, poCmdMgr As IEdmCmdMgr5)
        Sub OnCmd(ByRef poCmd As EdmCmd, ByRef ppoData As EdmCmdData())
    End Interface

    Public Structure EdmAddInInfo
        Public mbsAddInName As String
        Public mbsCompany As String
        Public mbsDescription As String
        Public mlAddInVersion As Integer
        Public mlRequiredVersionMajor As Integer
        Public mlRequiredVersionMinor As Integer
    End Structure

    Public Enum EdmCmdType
        EdmCmd_Menu = 1
        EdmCmd_PostAdd = 2
        EdmCmd_PostUnlock = 3
        EdmCmd_PostState = 4
        EdmCmd_UIButton = 5
    End Enum

    ''' <summary>A command the vault client hands to an add-in.</summary>
    Public Structure EdmCmd
        Public mpoVault As Object
        Public meCmdType As EdmCmdType
        Public mlCmdID As Integer
        Public mlParentWnd As Integer
        Public mbsComment As String
    End Structure

    ''' <summary>One object of a command: file (ID1), folder (ID3), name or text (StrData1/2).</summary>
    Public Structure EdmCmdData
        Public mlObjectID1 As Integer
        Public mlObjectID2 As Integer
        Public mlObjectID3 As Integer
        Public mlObjectID4 As Integer
        Public mlLongData1 As Integer
        Public mlLongData2 As Integer
        Public mbsStrData1 As String
        Public mbsStrData2 As String
    End Structure

    Public Interface IEdmCmdMgr5
        Sub AddCmd(lCmdID As Integer, bsMenuString As String, Optional lEdmMenuFlags As Integer = 0, Optional bsStatusBarHelp As String = "", Optional bsToolTip As String = "", Optional lButtonIndex As Integer = -1, Optional lImageList As Integer = 0)
        Sub AddHook(eCmdType As EdmCmdType, Optional poCommandSource As Object = Nothing)
    End Interface

    ''' <summary>The vault client's command manager: keeps what an add-in registers.</summary>
    Public Class EdmCmdMgr
        Implements IEdmCmdMgr5

        ''' <summary>The registered menu commands: ID, text and flags.</summary>
        Public ReadOnly Commands As New List(Of Tuple(Of Integer, String, Integer))
        Public ReadOnly Hooks As New List(Of EdmCmdType)

        ''' <summary>
        ''' Only the ID, menu text and flags are kept. The status bar help, tooltip, button index
        ''' and image list are dropped here, whereas the real command manager shows them in the
        ''' vault client's menus and toolbars.
        ''' </summary>
        Public Sub AddCmd(lCmdID As Integer, bsMenuString As String, Optional lEdmMenuFlags As Integer = 0, Optional bsStatusBarHelp As String = "", Optional bsToolTip As String = "", Optional lButtonIndex As Integer = -1, Optional lImageList As Integer = 0) Implements IEdmCmdMgr5.AddCmd
            Commands.Add(Tuple.Create(lCmdID, bsMenuString, lEdmMenuFlags))
        End Sub

        Public Sub AddHook(eCmdType As EdmCmdType, Optional poCommandSource As Object = Nothing) Implements IEdmCmdMgr5.AddHook
            If Not Hooks.Contains(eCmdType) Then Hooks.Add(eCmdType)
        End Sub
    End Class

    Public Interface IEdmDictionary5
        Function StringGetAt(bsKey As String, ByRef pbsRetValue As String) As Boolean
        Sub StringSetAt(bsKey As String, bsValue As String)
    End Interface

    Partial Public Interface IEdmVault5
        Function GetDictionary(bsName As String, bCreateIfNew As Boolean) As IEdmDictionary5
    End Interface

    Partial Public Class EdmVault5
        Implements IEdmUserMgr7

        ''' <summary>
        ''' The dictionary lives in an XML file beside the local view here, so it is shared only
        ''' through that file. The real vault keeps its named dictionaries in the vault database,
        ''' where every client sees them.
        ''' </summary>
        Public Function GetDictionary(bsName As String, bCreateIfNew As Boolean) As IEdmDictionary5 Implements IEdmVault5.GetDictionary
            Dim file As String = Path.Combine(Session.Root & ".vault", "Dictionaries", bsName & ".xml")
            If Not bCreateIfNew AndAlso Not IO.File.Exists(file) Then Return Nothing
            Return New VaultDictionary(file)
        End Function

        Private Function Users() As IEdmUserMgr5
            Return New VaultUserMgr(Me)
        End Function

        Public Function GetLoggedInUser() As IEdmUser5 Implements IEdmUserMgr5.GetLoggedInUser
            Return Users.GetLoggedInUser
        End Function

        Public Function GetUser(name As Object) As IEdmUser5 Implements IEdmUserMgr5.GetUser
            Return Users.GetUser(name)
        End Function

        Public Function GetUserGroup(name As Object) As IEdmUserGroup5 Implements IEdmUserMgr5.GetUserGroup
            Return Users.GetUserGroup(name)
        End Function

        Public Function GetFirstUserPosition() As IEdmPos5 Implements IEdmUserMgr5.GetFirstUserPosition
            Return Users.GetFirstUserPosition
        End Function

        Public Function GetNextUser(pos As IEdmPos5) As IEdmUser5 Implements IEdmUserMgr5.GetNextUser
            Return Users.GetNextUser(pos)
        End Function

        Public Function GetFirstLoggedInUserPosition(vaultName As String) As IEdmPos5 Implements IEdmUserMgr5.GetFirstLoggedInUserPosition
            Return Users.GetFirstLoggedInUserPosition(vaultName)
        End Function

        Public Sub GetNextLoggedInUser(pos As IEdmPos5, ByRef userName As String, ByRef computerName As String, ByRef vaultName As String, ByRef loginTime As String) Implements IEdmUserMgr5.GetNextLoggedInUser
            Users.GetNextLoggedInUser(pos, userName, computerName, vaultName, loginTime)
        End Sub

    End Class

    ''' <summary>A named dictionary of the vault: text by key, written to its file on each change.</summary>
    Friend Class VaultDictionary
        Implements IEdmDictionary5

        Private ReadOnly _file As String
        Private ReadOnly _values As Dictionary(Of String, String)

        Public Sub New(file As String)
            _file = file
            If IO.File.Exists(file) Then
                Using s = IO.File.OpenRead(file)
                    _values = CType(New DataContractSerializer(GetType(Dictionary(Of String, String))).ReadObject(s), Dictionary(Of String, String))
                End Using
            Else
                _values = New Dictionary(Of String, String)
                Save()
            End If
        End Sub

        Private Sub Save()
            Directory.CreateDirectory(Path.GetDirectoryName(_file))
            Using s = IO.File.Create(_file)
                Call New DataContractSerializer(GetType(Dictionary(Of String, String))).WriteObject(s, _values)
            End Using
        End Sub

        Public Function StringGetAt(bsKey As String, ByRef pbsRetValue As String) As Boolean Implements IEdmDictionary5.StringGetAt
            Return _values.TryGetValue(bsKey, pbsRetValue)
        End Function

        Public Sub StringSetAt(bsKey As String, bsValue As String) Implements IEdmDictionary5.StringSetAt
            _values(bsKey) = bsValue
            Save()
        End Sub
    End Class

End Namespace
