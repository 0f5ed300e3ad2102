' Reports the state of one vault file into workflow variables. Run takes the vault object stored
' under the variable named in EPDM, resolves FilePath, and turns the path into file and folder IDs
' with GetIDsFromPath. When the file exists, Run fetches and refreshes the file object, then fills
' each requested output: existence, lock state, lock folder, lock user, lock computer, the two IDs
' and the local version. Each output property holds the name of a target variable, and an empty
' name skips that output. If the file is missing, FileExists gets False and every other requested
' output gets Nothing.
Imports System.ComponentModel
Imports EPDM.Interop
Imports EPDM.Interop.epdm
Imports QuateTor.Interfaces

<Action("{1B41C70A-6CF7-44FE-8B74-7D88373AD088}",
        Name:="FileInfo",
        Title:="FileInfo_Title",
        Description:="FileInfo_Description",
        Category:="Global_Category_File",
        Position:=20,
        AllowSubAction:=False,
        UseTimeout:=True)>
Public Class FileInfo
    Implements QuateTor.Interfaces.IAction

    '' Standardparameter
#Region "Parameter"
    ''' <summary>
    ''' Holds the name of the run-context variable that carries the open vault object, not the vault
    ''' itself; Run rejects an empty name before any lookup.
    ''' </summary>
    Private _EPDM As String = My.Resources.Language.Global_EPDM_DefaultValue
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("Global_EPDM_Title")>
    <Description("Global_EPDM_Description")>
    <DefaultValue("PDMP")>
    <PropertyOrder(1)>
    <Required()>
    <Variable(True)>
    Public Property EPDM As String
        Get
            Return _EPDM
        End Get
        Set(ByVal value As String)
            _EPDM = value
        End Set
    End Property

    ''' <summary>
    ''' Run passes this text through context.Variable.Resolve before the lookup, so the value
    ''' entered here is expanded at run time rather than used as typed.
    ''' </summary>
    Private _FilePath As String = String.Empty
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("FileInfo_FilePath_Title")>
    <Description("FileInfo_FilePath_Description")>
    <PropertyOrder(2)>
    <Required()>
    <Variable(False)>
    Public Property FilePath As String
        Get
            Return _FilePath
        End Get
        Set(ByVal value As String)
            _FilePath = value
        End Set
    End Property

    ''' <summary>
    ''' This and the output properties below hold the name of the variable that receives a result,
    ''' not the result itself; Run writes to that variable only when the name is non-empty.
    ''' </summary>
    Private _FileExists As String = String.Empty
    <CategoryOrder("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("FileInfo_FileExists_Title")>
    <Description("FileInfo_FileExists_Description")>
    <PropertyOrder(1)>
    <Variable(True)>
    Public Property FileExists As String
        Get
            Return _FileExists
        End Get
        Set(ByVal value As String)
            _FileExists = value
        End Set
    End Property

    Private _Locked As String = String.Empty
    <CategoryOrder("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("FileInfo_Locked_Title")>
    <Description("FileInfo_Locked_Description")>
    <PropertyOrder(2)>
    <Variable(True)>
    Public Property Locked As String
        Get
            Return _Locked
        End Get
        Set(ByVal value As String)
            _Locked = value
        End Set
    End Property

    Private _LockedInFolder As String = String.Empty
    <CategoryOrder("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("FileInfo_LockedInFolder_Title")>
    <Description("FileInfo_LockedInFolder_Description")>
    <PropertyOrder(3)>
    <Variable(True)>
    Public Property LockedInFolder As String
        Get
            Return _LockedInFolder
        End Get
        Set(ByVal value As String)
            _LockedInFolder = value
        End Set
    End Property

    Private _LockedByUser As String = String.Empty
    <CategoryOrder("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("FileInfo_LockedByUser_Title")>
    <Description("FileInfo_LockedByUser_Description")>
    <PropertyOrder(4)>
    <Variable(True)>
    Public Property LockedByUser As String
        Get
            Return _LockedByUser
        End Get
        Set(ByVal value As String)
            _LockedByUser = value
        End Set
    End Property

    Private _LockedOnComputer As String = String.Empty
    <CategoryOrder("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("FileInfo_LockedOnComputer_Title")>
    <Description("FileInfo_LockedOnComputer_Description")>
    <PropertyOrder(5)>
    <Variable(True)>
    Public Property LockedOnComputer As String
        Get
            Return _LockedOnComputer
        End Get
        Set(ByVal value As String)
            _LockedOnComputer = value
        End Set
    End Property

    Private _FileId As String = String.Empty
    <CategoryOrder("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("FileInfo_FileId_Title")>
    <Description("FileInfo_FileId_Description")>
    <PropertyOrder(6)>
    <Variable(True)>
    Public Property FileId As String
        Get
            Return _FileId
        End Get
        Set(ByVal value As String)
            _FileId = value
        End Set
    End Property

    Private _FolderId As String = String.Empty
    <CategoryOrder("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("FileInfo_FolderId_Title")>
    <Description("FileInfo_FolderId_Description")>
    <PropertyOrder(7)>
    <Variable(True)>
    Public Property FolderId As String
        Get
            Return _FolderId
        End Get
        Set(ByVal value As String)
            _FolderId = value
        End Set
    End Property

    Private _LocalVersionNo As String = String.Empty
    <CategoryOrder("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("FileInfo_LocalVersionNo_Title")>
    <Description("FileInfo_LocalVersionNo_Description")>
    <PropertyOrder(8)>
    <Variable(True)>
    Public Property LocalVersionNo As String
        Get
            Return _LocalVersionNo
        End Get
        Set(ByVal value As String)
            _LocalVersionNo = value
        End Set
    End Property
#End Region

#Region "IAction Implementation"
    Public Sub Run(context As QuateTor.Interfaces.IRunContext, options As QuateTor.Interfaces.IRunOptions) Implements QuateTor.Interfaces.IAction.Run
        Try
            'Parameter prüfen
            If String.IsNullOrEmpty(EPDM) Then Throw New System.ApplicationException(My.Resources.Language.Global_Msg_EPDMMissing)

            'Mit der EPDM arbeiten
            Dim vault As EdmVault5 = context.Variable.Get(EPDM)
            ' The same object is later cast to IEdmVault11 and IEdmVault7, so whatever is stored
            ' under the EPDM variable must support those interfaces too, or the cast fails and is
            ' rethrown below.
            If vault Is Nothing Then Throw New System.ApplicationException(My.Resources.Language.Global_Msg_EPDMObjectError)

            '' Action-Code
            Dim nFileID As Long = 0
            Dim nFolderID As Long = 0
            ' The returned flag, not the IDs, decides below whether the file object is fetched;
            ' every later output depends on that decision.
            Dim bExists As Boolean = GetIDsFromPath(context.Variable.Resolve(FilePath), CType(vault, IEdmVault11), nFileID, nFolderID)

            'Check if file exist
            If Not String.IsNullOrEmpty(FileExists) Then
                ' The Boolean is stored directly, so a missing file yields False here rather than
                ' the Nothing that the other outputs get.
                context.Variable.Set(FileExists, bExists)
            End If

            Dim oFile As IEdmFile5 = Nothing
            If bExists = True Then
                Dim oVault As IEdmVault7 = vault
                oFile = oVault.GetObject(EdmObjectType.EdmObject_File, nFileID)
                ' Refresh reloads the file object's state from the vault, so the lock and version
                ' values read below reflect the vault rather than stale object data.
                oFile.Refresh()
            End If

            'Is locked?
            If Not String.IsNullOrEmpty(Locked) Then
                If Not oFile Is Nothing Then
                    context.Variable.Set(Locked, oFile.IsLocked)
                Else
                    ' Nothing, not False, marks an unknown lock state when the file was not found.
                    context.Variable.Set(Locked, Nothing)
                End If
            End If

            'Is locked in folder
            If Not String.IsNullOrEmpty(LockedInFolder) Then
                ' Lock details are read only when IsLocked is True; an unlocked file gets Nothing
                ' here, the same as a missing file, so a consumer cannot tell the two apart from
                ' this output alone.
                If Not oFile Is Nothing AndAlso oFile.IsLocked = True Then
                    Dim oLockFolder As IEdmFolder5 = oFile.LockedInFolder
                    ' Writes the lock folder's LocalPath as text rather than a folder ID.
                    context.Variable.Set(LockedInFolder, oLockFolder.LocalPath)
                Else
                    context.Variable.Set(LockedInFolder, Nothing)
                End If
            End If

            'Is locked by user
            If Not String.IsNullOrEmpty(LockedByUser) Then
                If Not oFile Is Nothing AndAlso oFile.IsLocked = True Then
                    Dim oLockUser As IEdmUser5 = oFile.LockedByUser
                    context.Variable.Set(LockedByUser, oLockUser.Name)
                Else
                    context.Variable.Set(LockedByUser, Nothing)
                End If
            End If

            'Is locked on computer
            If Not String.IsNullOrEmpty(LockedOnComputer) Then
                If Not oFile Is Nothing AndAlso oFile.IsLocked = True Then
                    ' LockedOnComputer is read straight from the file, so no extra vault object is
                    ' fetched for this output.
                    context.Variable.Set(LockedOnComputer, oFile.LockedOnComputer)
                Else
                    context.Variable.Set(LockedOnComputer, Nothing)
                End If
            End If

            'File Id
            If Not String.IsNullOrEmpty(FileId) Then
                If Not oFile Is Nothing Then
                    ' The IDs come from GetIDsFromPath, not from oFile, but they are written only
                    ' when the file object was obtained.
                    context.Variable.Set(FileId, nFileID)
                Else
                    context.Variable.Set(FileId, Nothing)
                End If
            End If

            'Folder Id
            If Not String.IsNullOrEmpty(FolderId) Then
                If Not oFile Is Nothing Then
                    context.Variable.Set(FolderId, nFolderID)
                Else
                    context.Variable.Set(FolderId, Nothing)
                End If
            End If

            'Local Version No
            If Not String.IsNullOrEmpty(LocalVersionNo) Then
                If Not oFile Is Nothing Then
                    ' GetLocalPath builds the file's local path inside folder nFolderID, and
                    ' GetLocalVersionNo reads the version of the copy at that path, so the result
                    ' refers to the copy in the folder the path was resolved in.
                    context.Variable.Set(LocalVersionNo, oFile.GetLocalVersionNo(oFile.GetLocalPath(nFolderID)))
                Else
                    context.Variable.Set(LocalVersionNo, Nothing)
                End If
            End If

            '' End Action-Code
        Catch ex As System.Exception
            ' Any failure, including the missing-vault checks above, is rethrown as
            ' ApplicationException carrying only the message, so callers see one exception type
            ' but lose the inner exception and its stack.
            Throw New System.ApplicationException(ex.Message)
        End Try
    End Sub
#End Region

End Class
