' Stand-in for a file of the PDM vault (EPDM.Interop.epdm IEdmFile5..8): versions in the archive,
' local copies in the vault view, check-out and check-in, workflow state, card variables, references.
Imports System.IO

Namespace EPDM.Interop.epdm

    Friend Class VaultFile
        Implements IEdmFile8

        Friend ReadOnly Vault As EdmVault5
        Friend ReadOnly Rec As FileRec

        Public Sub New(vault As EdmVault5, rec As FileRec)
            Me.Vault = vault
            Me.Rec = rec
        End Sub

        Private ReadOnly Property Store As VaultStore
            Get
                Return Vault.Session
            End Get
        End Property

        Public ReadOnly Property ID As Integer Implements IEdmObject5.ID
            Get
                Return Rec.ID
            End Get
        End Property

        Public ReadOnly Property Name As String Implements IEdmObject5.Name
            Get
                Return Rec.Name
            End Get
        End Property

        Public ReadOnly Property ObjectType As EdmObjectType Implements IEdmObject5.ObjectType
            Get
                Return EdmObjectType.EdmObject_File
            End Get
        End Property

        Public ReadOnly Property FileType As EdmFileType Implements IEdmFile8.FileType
            Get
                Return EdmFileType.EdmFileType_Document
            End Get
        End Property

        Public ReadOnly Property IsLocked As Boolean Implements IEdmFile5.IsLocked
            Get
                Return Rec.LockUser <> 0
            End Get
        End Property

        Public ReadOnly Property LockedByUserID As Integer Implements IEdmFile5.LockedByUserID
            Get
                Return Rec.LockUser
            End Get
        End Property

        Public ReadOnly Property LockedByUser As IEdmUser5 Implements IEdmFile5.LockedByUser
            Get
                Dim u = Store.Data.Users.FirstOrDefault(Function(x) x.ID = Rec.LockUser)
                Return If(u Is Nothing, Nothing, New VaultUser(Vault, u))
            End Get
        End Property

        Public ReadOnly Property LockedOnComputer As String Implements IEdmFile5.LockedOnComputer
            Get
                Return If(IsLocked, Rec.LockComputer, "")
            End Get
        End Property

        Public ReadOnly Property LockedInFolder As IEdmFolder5 Implements IEdmFile5.LockedInFolder
            Get
                Return If(IsLocked, New VaultFolder(Vault, Store.GetFolder(Rec.LockFolder)), Nothing)
            End Get
        End Property

        Public ReadOnly Property CurrentVersion As Integer Implements IEdmFile5.CurrentVersion
            Get
                Return Rec.Versions.Count
            End Get
        End Property

        Public ReadOnly Property CurrentState As IEdmState5 Implements IEdmFile5.CurrentState
            Get
                Return New VaultState(Rec.State)
            End Get
        End Property

        ''' <summary>The object reads the vault's record itself, so it is always up to date.</summary>
        Public Sub Refresh() Implements IEdmFile5.Refresh
        End Sub

        Public Function GetLocalPath(folderId As Integer) As String Implements IEdmFile5.GetLocalPath
            If Not Rec.Folders.Contains(folderId) Then Throw New ArgumentException($"The file '{Rec.Name}' is not in the folder with the ID {folderId}.")
            Return Path.Combine(Store.LocalPath(Store.GetFolder(folderId)), Rec.Name)
        End Function

        ''' <summary>
        ''' The version of the local copy, -1 when there is none. poPathOrFolderID names the copy as the
        ''' real API takes it: the ID of a folder of the file, the file's full path, or its folder's path
        ''' ending in a separator.
        ''' </summary>
        Public Function GetLocalVersionNo(ByRef poPathOrFolderID As Object) As Integer Implements IEdmFile5.GetLocalVersionNo
            Dim localPath As String = If(TypeOf poPathOrFolderID Is String, CStr(poPathOrFolderID), GetLocalPath(CInt(poPathOrFolderID)))
            If localPath.EndsWith("\") OrElse localPath.EndsWith("/") Then localPath = Path.Combine(localPath.TrimEnd("\"c, "/"c), Rec.Name)
            Return If(File.Exists(localPath), Rec.LocalVersion, -1)
        End Function

        Private Sub CheckLockOwner()
            If Not IsLocked Then Throw New InvalidOperationException($"The file '{Rec.Name}' is not checked out.")
            If Rec.LockUser <> Vault.User.ID OrElse Not String.Equals(Rec.LockComputer, Environment.MachineName, StringComparison.OrdinalIgnoreCase) Then
                Throw New InvalidOperationException($"The file '{Rec.Name}' is checked out by another user or on another computer.")
            End If
        End Sub

        ''' <summary>Checks the file out to this user and computer: the latest version becomes a writable local copy.</summary>
        Public Sub LockFile(folderId As Integer, hParentWnd As Integer, Optional flags As Integer = 0) Implements IEdmFile5.LockFile
            If IsLocked Then Throw New InvalidOperationException($"The file '{Rec.Name}' is already checked out.")
            If folderId = 0 Then folderId = Rec.Folders(0)
            Dim local As String = GetLocalPath(folderId)
            If Rec.LocalVersion <> CurrentVersion OrElse Not File.Exists(local) Then
                Store.WriteLocal(Rec, CurrentVersion, local)
                Rec.LocalVersion = CurrentVersion
            End If
            File.SetAttributes(local, FileAttributes.Normal)
            Rec.LockUser = Vault.User.ID
            Rec.LockComputer = Environment.MachineName
            Rec.LockFolder = folderId
            Store.Save()
        End Sub

        ''' <summary>
        ''' Checks the file in. A changed local copy or card becomes a new version; with flag 64 it
        ''' replaces the latest version instead.
        ''' </summary>
        Public Sub UnlockFile(hParentWnd As Integer, comment As String, Optional flags As Integer = 0, Optional callback As Object = Nothing) Implements IEdmFile5.UnlockFile
            CheckLockOwner()
            Dim local As String = GetLocalPath(Rec.LockFolder)
            Dim latest As VersionRec = Rec.Versions.Last
            Dim changed As Boolean = Not File.ReadAllBytes(local).SequenceEqual(File.ReadAllBytes(Store.Archive(Rec.ID, CurrentVersion))) OrElse
                Rec.Vars.Count <> latest.Vars.Count OrElse Rec.Vars.Any(Function(kv) Not latest.Vars.Contains(kv))
            If (flags And 64) <> 0 Then
                latest.Comment = comment : latest.User = Vault.User.Name : latest.[Date] = Now
                latest.Vars = New Dictionary(Of String, String)(Rec.Vars)
                File.Copy(local, Store.Archive(Rec.ID, CurrentVersion), True)
            ElseIf changed Then
                Rec.Versions.Add(New VersionRec With {.Comment = comment, .User = Vault.User.Name, .[Date] = Now, .Vars = New Dictionary(Of String, String)(Rec.Vars)})
                File.Copy(local, Store.Archive(Rec.ID, CurrentVersion), True)
            End If
            File.SetAttributes(local, FileAttributes.ReadOnly)
            Rec.LocalVersion = CurrentVersion
            Rec.LockUser = 0 : Rec.LockComputer = Nothing : Rec.LockFolder = 0
            Store.Save()
        End Sub

        ''' <summary>
        ''' Gets a version (0 = latest) as local copy into a folder (ID; Nothing or 0 = each folder of
        ''' the file) or a folder path. Flag 4 also gets the referenced files, as built unless flag 16
        ''' asks for their latest versions. A file checked out here keeps its working copy.
        ''' </summary>
        Public Sub GetFileCopy(hParentWnd As Integer, Optional version As Object = 0, Optional pathOrFolderId As Object = Nothing, Optional flags As Integer = 0, Optional newName As String = "") Implements IEdmFile5.GetFileCopy
            GetCopy(If(version Is Nothing, 0, CInt(version)), pathOrFolderId, flags, newName, New HashSet(Of Integer))
        End Sub

        Private Sub GetCopy(version As Integer, pathOrFolderId As Object, flags As Integer, newName As String, done As HashSet(Of Integer))
            If Not done.Add(Rec.ID) Then Return
            If version <= 0 OrElse version > CurrentVersion Then version = CurrentVersion
            If TypeOf pathOrFolderId Is String AndAlso Not IsNumeric(pathOrFolderId) Then
                Store.WriteLocal(Rec, version, Path.Combine(CStr(pathOrFolderId), If(String.IsNullOrEmpty(newName), Rec.Name, newName)))
            Else
                Dim folderId As Integer = If(pathOrFolderId Is Nothing, 0, CInt(pathOrFolderId))
                If Not IsLocked OrElse Rec.LockUser <> Vault.User.ID Then
                    For Each f In If(folderId = 0, Rec.Folders.ToArray, {folderId})
                        Store.WriteLocal(Rec, version, GetLocalPath(f))
                    Next
                    Rec.LocalVersion = version
                End If
            End If
            If (flags And 4) <> 0 Then
                For Each r In Rec.Refs
                    Dim c = Store.GetFile(r.Child)
                    If c IsNot Nothing Then Call New VaultFile(Vault, c).GetCopy(If((flags And 16) <> 0, 0, r.Version), If(TypeOf pathOrFolderId Is String, pathOrFolderId, r.Folder), flags, "", done)
                Next
            End If
            Store.Save()
        End Sub

        Public Function GetFirstFolderPosition() As IEdmPos5 Implements IEdmFile5.GetFirstFolderPosition
            Return New VaultPos(Rec.Folders.Select(Function(id) New VaultFolder(Vault, Store.GetFolder(id))).ToList)
        End Function

        Public Function GetNextFolder(pos As IEdmPos5) As IEdmFolder5 Implements IEdmFile5.GetNextFolder
            Return CType(VaultPos.Next(pos), IEdmFolder5)
        End Function

        Public Function GetReferenceTree(folderId As Integer, Optional version As Integer = 0) As IEdmReference5 Implements IEdmFile5.GetReferenceTree
            If folderId = 0 Then folderId = Rec.Folders(0)
            Return New VaultReference(Me, folderId, If(version <= 0, CurrentVersion, version))
        End Function

        Public Function GetConfigurations(Optional ByRef version As Object = Nothing) As IEdmStrLst5 Implements IEdmFile5.GetConfigurations
            ' The version argument is ignored and the list comes from the file's record alone,
            ' whereas PDM returns the configurations of the version asked for.
            Return New VaultStrLst(VaultStore.Configurations(Rec))
        End Function

        ''' <summary>Moves the checked-in file to the named workflow state.</summary>
        Public Sub ChangeState(state As Object, folderId As Integer, comment As String, hParentWnd As Integer, Optional flags As Integer = 0) Implements IEdmFile5.ChangeState
            If IsLocked Then Throw New InvalidOperationException($"The file '{Rec.Name}' is checked out; its state cannot change.")
            Dim stateName As String = If(TypeOf state Is IEdmState5, DirectCast(state, IEdmState5).Name, CStr(state))
            If String.IsNullOrEmpty(stateName) Then Throw New ArgumentException("No state given.")
            ' Any non-empty name becomes the new state, with no workflow, transition or permission
            ' check and without recording the comment, unlike PDM, which moves a file only along a
            ' transition of its workflow.
            Rec.State = stateName
            Store.Save()
        End Sub

        Public Function GetEnumeratorVariable(Optional path As String = "") As IEdmEnumeratorVariable5 Implements IEdmFile5.GetEnumeratorVariable
            Return New VaultFileVars(Me)
        End Function

        Public Sub Rename(hParentWnd As Integer, newName As String, Optional keepOldName As Boolean = False) Implements IEdmFile6.Rename
            For Each f In Rec.Folders
                If Store.FilesIn(f).Any(Function(x) x IsNot Rec AndAlso x.Name.Equals(newName, StringComparison.OrdinalIgnoreCase)) Then Throw New IOException($"The file '{newName}' is already in the folder.")
            Next
            For Each f In Rec.Folders
                Dim old As String = GetLocalPath(f)
                If File.Exists(old) Then File.Move(old, Path.Combine(Path.GetDirectoryName(old), newName))
            Next
            Rec.Name = newName
            Store.Save()
        End Sub

        Public Sub Move(hParentWnd As Integer, srcFolderId As Integer, dstFolderId As Integer, Optional flags As Integer = 0) Implements IEdmFile6.Move
            Dim i As Integer = Rec.Folders.IndexOf(srcFolderId)
            If i < 0 Then Throw New ArgumentException($"The file '{Rec.Name}' is not in the folder with the ID {srcFolderId}.")
            If Store.GetFolder(dstFolderId) Is Nothing Then Throw New ArgumentException($"No folder with the ID {dstFolderId} in the vault.")
            If Store.FilesIn(dstFolderId).Any(Function(x) x.Name.Equals(Rec.Name, StringComparison.OrdinalIgnoreCase)) Then Throw New IOException($"The file '{Rec.Name}' is already in the target folder.")
            Dim old As String = GetLocalPath(srcFolderId)
            Rec.Folders(i) = dstFolderId
            If Rec.LockFolder = srcFolderId Then Rec.LockFolder = dstFolderId
            If File.Exists(old) Then File.Move(old, GetLocalPath(dstFolderId))
            Store.Save()
        End Sub

        ''' <summary>BOMs saved from the file or its CAD program; the stand-in keeps none.</summary>
        Public Sub GetDerivedBOMs(ByRef boms As EdmBomInfo()) Implements IEdmFile7.GetDerivedBOMs
            boms = New EdmBomInfo() {}
        End Sub

        Public Function GetComputedBOM(layout As Object, version As Integer, configuration As String, Optional flags As Integer = 0) As IEdmBomView2 Implements IEdmFile7.GetComputedBOM
            ' The layout and configuration do not shape the result here, and only the as-built
            ' flag is read; the columns are the file name plus every card variable the listed
            ' versions hold, whereas in PDM the given BOM layout defines the columns.
            Return New VaultBom(Me, version, configuration, (flags And EdmBomFlag.EdmBf_AsBuilt) <> 0)
        End Function

    End Class

    Friend Class VaultState
        Implements IEdmState5
        Private ReadOnly _name As String

        Public Sub New(name As String)
            _name = name
        End Sub

        Public ReadOnly Property Name As String Implements IEdmState5.Name
            Get
                Return _name
            End Get
        End Property
    End Class

End Namespace
