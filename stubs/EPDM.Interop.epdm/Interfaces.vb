' Stand-in for the interfaces of the PDM vault client's automation library (EPDM.Interop.epdm):
' the members the project calls. The classes of this project implement them.
Namespace EPDM.Interop.epdm

    Partial Public Interface IEdmVault5
        ReadOnly Property Name As String
        ReadOnly Property RootFolderPath As String
        ReadOnly Property RootFolderID As Integer
        ReadOnly Property RootFolder As IEdmFolder5
        ReadOnly Property IsLoggedIn As Boolean
        Sub Login(userName As String, password As String, vaultName As String)
        Sub LoginAuto(vaultName As String, hParentWnd As Integer)
        Function GetObject(type As EdmObjectType, id As Integer) As IEdmObject5
        Function GetFileFromPath(path As String, ByRef folder As IEdmFolder5) As IEdmFile5
        Function GetFolderFromPath(path As String) As IEdmFolder5
        Function CreateUtility(type As EdmUtility) As Object
        Sub GetVersion(ByRef major As Integer, ByRef minor As Integer)
    End Interface
    Partial Public Interface IEdmVault7 : Inherits IEdmVault5 : End Interface
    Partial Public Interface IEdmVault8 : Inherits IEdmVault7 : End Interface
    Partial Public Interface IEdmVault10 : Inherits IEdmVault8 : End Interface
    Partial Public Interface IEdmVault11 : Inherits IEdmVault10 : End Interface

    Partial Public Interface IEdmObject5
        ReadOnly Property ID As Integer
        ReadOnly Property Name As String
        ReadOnly Property ObjectType As EdmObjectType
    End Interface

    Partial Public Interface IEdmPos5
        ReadOnly Property IsNull As Boolean
    End Interface

    Partial Public Interface IEdmStrLst5
        ReadOnly Property Count As Integer
        Function GetHeadPosition() As IEdmPos5
        Function GetNext(pos As IEdmPos5) As String
    End Interface

    Partial Public Interface IEdmState5
        ReadOnly Property Name As String
    End Interface

    Partial Public Interface IEdmFolder5 : Inherits IEdmObject5
        ReadOnly Property LocalPath As String
        Function GetFile(fileName As String) As IEdmFile5
        Function AddFile(hParentWnd As Integer, srcPath As String, Optional newName As String = "", Optional flags As Integer = 0) As Integer
        Sub AddFileShared(fileId As Integer, Optional flags As Integer = 0)
        Function HasRightsEx(rights As Integer, Optional userOrGroupId As Integer = 0) As Boolean
        Function CreateFolderPath(path As String, hParentWnd As Integer) As IEdmFolder5
    End Interface

    Partial Public Interface IEdmFile5 : Inherits IEdmObject5
        ReadOnly Property IsLocked As Boolean
        ReadOnly Property LockedByUser As IEdmUser5
        ReadOnly Property LockedByUserID As Integer
        ReadOnly Property LockedOnComputer As String
        ReadOnly Property LockedInFolder As IEdmFolder5
        ReadOnly Property CurrentVersion As Integer
        ReadOnly Property CurrentState As IEdmState5
        Sub Refresh()
        Function GetLocalPath(folderId As Integer) As String
        Function GetLocalVersionNo(ByRef poPathOrFolderID As Object) As Integer
        Sub LockFile(folderId As Integer, hParentWnd As Integer, Optional flags As Integer = 0)
        Sub UnlockFile(hParentWnd As Integer, comment As String, Optional flags As Integer = 0, Optional callback As Object = Nothing)
        Sub GetFileCopy(hParentWnd As Integer, Optional version As Object = 0, Optional pathOrFolderId As Object = Nothing, Optional flags As Integer = 0, Optional newName As String = "")
        Function GetFirstFolderPosition() As IEdmPos5
        Function GetNextFolder(pos As IEdmPos5) As IEdmFolder5
        Function GetReferenceTree(folderId As Integer, Optional version As Integer = 0) As IEdmReference5
        Function GetConfigurations(Optional ByRef version As Object = Nothing) As IEdmStrLst5
        Sub ChangeState(state As Object, folderId As Integer, comment As String, hParentWnd As Integer, Optional flags As Integer = 0)
        Function GetEnumeratorVariable(Optional path As String = "") As IEdmEnumeratorVariable5
    End Interface
    Partial Public Interface IEdmFile6 : Inherits IEdmFile5
        Sub Rename(hParentWnd As Integer, newName As String, Optional keepOldName As Boolean = False)
        Sub Move(hParentWnd As Integer, srcFolderId As Integer, dstFolderId As Integer, Optional flags As Integer = 0)
    End Interface
    Partial Public Interface IEdmFile7 : Inherits IEdmFile6
        Sub GetDerivedBOMs(ByRef boms As EdmBomInfo())
        Function GetComputedBOM(layout As Object, version As Integer, configuration As String, Optional flags As Integer = 0) As IEdmBomView2
    End Interface
    Partial Public Interface IEdmFile8 : Inherits IEdmFile7
        ReadOnly Property FileType As EdmFileType
    End Interface

    Partial Public Interface IEdmReference5
        ReadOnly Property File As IEdmFile5
        ReadOnly Property Folder As IEdmFolder5
        ReadOnly Property FoundPath As String
        ReadOnly Property LockPath As String
        ReadOnly Property VersionRef As Integer
        Function GetFirstChildPosition(projectName As String, isTop As Boolean, recursive As Boolean, Optional version As Integer = 0) As IEdmPos5
        Function GetNextChild(pos As IEdmPos5) As IEdmReference5
        Function GetFirstParentPosition(version As Integer, recursive As Boolean) As IEdmPos5
        Function GetNextParent(pos As IEdmPos5) As IEdmReference5
    End Interface

    Partial Public Interface IEdmEnumeratorVariable5
        Function GetVar(name As String, configuration As String, ByRef value As Object) As Boolean
        Sub SetVar(name As String, configuration As String, ByRef value As Object, Optional onlyIfPresent As Boolean = False)
        Sub Flush()
    End Interface
    Partial Public Interface IEdmEnumeratorVariable8 : Inherits IEdmEnumeratorVariable5
        Sub CloseFile(flush As Boolean)
        Sub GetVersionVars(version As Integer, folderId As Integer, ByRef values As Object(), ByRef names As String(), data As EdmGetVarData)
    End Interface
    Partial Public Interface IEdmVariableValue6
        ReadOnly Property VariableName As String
        Function GetValue(configuration As String) As Object
    End Interface
    Partial Public Interface IEdmVariable5
        ReadOnly Property ID As Integer
        ReadOnly Property Name As String
    End Interface
    Partial Public Interface IEdmVariableMgr5
        Function GetVariable(name As Object) As IEdmVariable5
    End Interface
    Partial Public Interface IEdmBatchUpdate2
        Sub SetVar(fileId As Integer, variableId As Integer, value As Object, configuration As String, Optional flags As Integer = 0)
        Function CommitUpdate(ByRef errors As EdmBatchError2(), Optional callback As Object = Nothing) As Integer
    End Interface

    Partial Public Interface IEdmSearch5
        Property FileName As String
        Property StartFolderID As Integer
        Function GetFirstResult() As IEdmSearchResult5
        Function GetNextResult() As IEdmSearchResult5
    End Interface
    Partial Public Interface IEdmSearch9 : Inherits IEdmSearch5
        Sub SetToken(token As EdmSearchToken, value As Object)
    End Interface
    Partial Public Interface IEdmSearchResult5
        ReadOnly Property ID As Integer
        ReadOnly Property Name As String
        ReadOnly Property Path As String
        ReadOnly Property ParentFolderID As Integer
        ReadOnly Property Version As Integer
        ReadOnly Property FileDate As Date
        ReadOnly Property LockedByUserName As String
        ReadOnly Property LockedOnComputer As String
        ReadOnly Property LockPath As String
    End Interface

    Partial Public Interface IEdmUser5
        ReadOnly Property ID As Integer
        ReadOnly Property Name As String
        Sub SendMsg(title As String, body As String)
    End Interface
    Partial Public Interface IEdmUser7 : Inherits IEdmUser5
        ReadOnly Property Vault As IEdmVault5
    End Interface
    Partial Public Interface IEdmUser10 : Inherits IEdmUser7
        ReadOnly Property FullName As String
        ReadOnly Property Initials As String
        ReadOnly Property UserData As String
        ReadOnly Property Email As String
    End Interface
    Partial Public Interface IEdmUserGroup5
        ReadOnly Property Name As String
        Sub SendMsg(title As String, body As String, Optional recursive As Boolean = False)
    End Interface
    Partial Public Interface IEdmUserMgr5
        Function GetLoggedInUser() As IEdmUser5
        Function GetUser(name As Object) As IEdmUser5
        Function GetUserGroup(name As Object) As IEdmUserGroup5
        Function GetFirstUserPosition() As IEdmPos5
        Function GetNextUser(pos As IEdmPos5) As IEdmUser5
        Function GetFirstLoggedInUserPosition(vaultName As String) As IEdmPos5
        Sub GetNextLoggedInUser(pos As IEdmPos5, ByRef userName As String, ByRef computerName As String, ByRef vaultName As String, ByRef loginTime As String)
    End Interface
    Partial Public Interface IEdmUserMgr7 : Inherits IEdmUserMgr5 : End Interface

    Partial Public Interface IEdmAddCustomRefs
        Function AddReferencesID(parentFileId As Integer, ByRef children As EdmSelItem()) As Boolean
        Sub CreateTree(flags As Integer)
        Function CreateReferences() As Boolean
    End Interface
    Partial Public Interface IEdmBatchDelete
        Sub AddFileByID(fileId As Integer, folderId As Integer)
        Function ComputePermissions(destroy As Boolean, Optional callback As Object = Nothing) As Boolean
        Sub CommitDelete(hParentWnd As Integer, Optional callback As Object = Nothing)
    End Interface
    Partial Public Interface IEdmClearLocalCache
        Sub AddFileByPath(path As String)
        Sub AddFolder(folderId As Integer, recursive As Boolean)
        Sub CommitClear(Optional callback As Object = Nothing)
    End Interface
    Partial Public Interface IEdmSerNoGen7
        Sub GetSerialNumberNames(ByRef names As String())
        ''' <summary>The next number of the named generator; the further arguments are not used.</summary>
        Function GenerateSerNo(serNoName As String, ParamArray unused As Object()) As String
    End Interface

    Partial Public Interface IEdmBom
        Function GetView(version As Integer) As IEdmBomView
    End Interface
    Partial Public Interface IEdmBomView
        Sub GetRows(ByRef rows As Object())
        Sub GetColumns(ByRef columns As EdmBomColumn())
    End Interface
    Partial Public Interface IEdmBomView2 : Inherits IEdmBomView : End Interface
    Partial Public Interface IEdmBomCell
        Function GetTreeLevel() As Integer
        Sub GetVar(variableId As Integer, columnType As EdmBomColumnType, configuration As String, ByRef value As Object, ByRef computedValue As Object, ByRef isReadOnly As Boolean)
    End Interface

End Namespace
