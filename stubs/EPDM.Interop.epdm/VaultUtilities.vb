' Stand-in for the batch utilities of the PDM vault (EPDM.Interop.epdm IEdmVariableMgr5,
' IEdmBatchUpdate2, IEdmSerNoGen7, IEdmAddCustomRefs, IEdmBatchDelete, IEdmClearLocalCache).
Imports System.IO

Namespace EPDM.Interop.epdm

    ''' <summary>Card variables by ID, card values in one commit, and the serial numbers of Admin.txt.</summary>
    Friend Class VaultVariables
        Implements IEdmVariableMgr5, IEdmBatchUpdate2, IEdmSerNoGen7

        Private ReadOnly _vault As EdmVault5
        Private ReadOnly _pending As New List(Of Tuple(Of Integer, Integer, Object, String, Integer))

        Public Sub New(vault As EdmVault5)
            _vault = vault
        End Sub

        Private Class Variable
            Implements IEdmVariable5
            Public Property ID As Integer Implements IEdmVariable5.ID
            Public Property Name As String Implements IEdmVariable5.Name
        End Class

        ''' <summary>A name the vault has not seen yet becomes a new variable.</summary>
        Public Function GetVariable(name As Object) As IEdmVariable5 Implements IEdmVariableMgr5.GetVariable
            Dim id As Integer = _vault.Session.VariableId(CStr(name))
            Return New Variable With {.ID = id, .Name = _vault.Session.Data.Variables(id - 1)}
        End Function

        Public Sub SetVar(fileId As Integer, variableId As Integer, value As Object, configuration As String, Optional flags As Integer = 0) Implements IEdmBatchUpdate2.SetVar
            _pending.Add(Tuple.Create(fileId, variableId, value, configuration, flags))
        End Sub

        ''' <summary>Writes the values; flag 1 writes a value into every configuration of the file.</summary>
        Public Function CommitUpdate(ByRef errors As EdmBatchError2(), Optional callback As Object = Nothing) As Integer Implements IEdmBatchUpdate2.CommitUpdate
            Dim store = _vault.Session
            Dim errs As New List(Of EdmBatchError2)
            For Each p In _pending
                Dim f = store.GetFile(p.Item1)
                If f Is Nothing OrElse p.Item2 < 1 OrElse p.Item2 > store.Data.Variables.Count Then
                    errs.Add(New EdmBatchError2 With {.mlFileID = p.Item1, .mbsMessage = "Unknown file or variable."})
                    Continue For
                End If
                For Each cfg In If((p.Item5 And 1) <> 0, VaultStore.Configurations(f), New List(Of String) From {p.Item4})
                    store.SetVar(f, cfg, store.Data.Variables(p.Item2 - 1), p.Item3)
                Next
            Next
            _pending.Clear()
            store.Save()
            errors = errs.ToArray
            Return errs.Count
        End Function

        Public Sub GetSerialNumberNames(ByRef names As String()) Implements IEdmSerNoGen7.GetSerialNumberNames
            names = _vault.Session.SerNoFormats.Keys.ToArray
        End Sub

        Public Function GenerateSerNo(serNoName As String, ParamArray unused As Object()) As String Implements IEdmSerNoGen7.GenerateSerNo
            Dim store = _vault.Session
            Dim format As String = Nothing
            If Not store.SerNoFormats.TryGetValue(serNoName, format) Then Throw New ArgumentException($"No serial number '{serNoName}' in the vault.")
            Dim n As Integer = 0
            store.Data.SerNos.TryGetValue(serNoName, n)
            n += 1
            store.Data.SerNos(serNoName) = n
            store.Save()
            Return String.Format(format, n)
        End Function

    End Class

    ''' <summary>References, deletions and local cache clearing, each done in one commit.</summary>
    Friend Class VaultBatch
        Implements IEdmAddCustomRefs, IEdmBatchDelete, IEdmClearLocalCache

        Private ReadOnly _vault As EdmVault5
        Private ReadOnly _items As New List(Of Tuple(Of Integer, Integer))
        Private _destroy As Boolean

        Public Sub New(vault As EdmVault5)
            _vault = vault
        End Sub

        Public Function AddReferencesID(parentFileId As Integer, ByRef children As EdmSelItem()) As Boolean Implements IEdmAddCustomRefs.AddReferencesID
            For Each c In children
                _items.Add(Tuple.Create(parentFileId, c.mlDocID))
                _items.Add(Tuple.Create(-c.mlDocID, c.mlProjID))
            Next
            Return True
        End Function

        ''' <summary>
        ''' Empty in this stub, unlike PDM, where CreateTree builds the tree of references that
        ''' CreateReferences then adds; here CreateReferences works from the pairs AddReferencesID
        ''' stored.
        ''' </summary>
        Public Sub CreateTree(flags As Integer) Implements IEdmAddCustomRefs.CreateTree
        End Sub

        ''' <summary>Adds the references to the parents, which must be checked out to this user.</summary>
        Public Function CreateReferences() As Boolean Implements IEdmAddCustomRefs.CreateReferences
            Dim store = _vault.Session
            For i As Integer = 0 To _items.Count - 1 Step 2
                Dim parent = store.GetFile(_items(i).Item1), child = store.GetFile(_items(i).Item2)
                If parent Is Nothing OrElse child Is Nothing Then Throw New ArgumentException("Unknown parent or child file.")
                If parent.LockUser <> _vault.User.ID Then Throw New InvalidOperationException($"The file '{parent.Name}' is not checked out.")
                If Not parent.Refs.Any(Function(r) r.Child = child.ID) Then
                    parent.Refs.Add(New RefRec With {.Child = child.ID, .Folder = If(child.Folders.Contains(_items(i + 1).Item2), _items(i + 1).Item2, child.Folders(0)), .Version = child.Versions.Count})
                End If
            Next
            _items.Clear()
            store.Save()
            Return True
        End Function

        Public Sub AddFileByID(fileId As Integer, folderId As Integer) Implements IEdmBatchDelete.AddFileByID
            _items.Add(Tuple.Create(fileId, folderId))
        End Sub

        ''' <summary>Checked-out files cannot be deleted. Destroy also removes the versions from the archive.</summary>
        Public Function ComputePermissions(destroy As Boolean, Optional callback As Object = Nothing) As Boolean Implements IEdmBatchDelete.ComputePermissions
            _destroy = destroy
            For Each it In _items
                Dim f = _vault.Session.GetFile(it.Item1)
                If f Is Nothing OrElse Not f.Folders.Contains(it.Item2) Then Throw New ArgumentException($"No file with the ID {it.Item1} in the folder with the ID {it.Item2}.")
                If f.LockUser <> 0 Then Throw New InvalidOperationException($"The file '{f.Name}' is checked out and cannot be deleted.")
            Next
            Return True
        End Function

        Public Sub CommitDelete(hParentWnd As Integer, Optional callback As Object = Nothing) Implements IEdmBatchDelete.CommitDelete
            Dim store = _vault.Session
            For Each it In _items
                Dim f = store.GetFile(it.Item1)
                If f Is Nothing Then Continue For
                VaultStore.DeleteLocal(New VaultFile(_vault, f).GetLocalPath(it.Item2))
                f.Folders.Remove(it.Item2)
                If f.Folders.Count = 0 Then
                    store.Data.Files.Remove(f)
                    For Each p In store.Data.Files
                        p.Refs.RemoveAll(Function(r) r.Child = f.ID)
                    Next
                    If _destroy Then
                        For v As Integer = 1 To f.Versions.Count
                            File.Delete(store.Archive(f.ID, v))
                        Next
                    End If
                End If
            Next
            _items.Clear()
            store.Save()
        End Sub

        Public Sub AddFileByPath(path As String) Implements IEdmClearLocalCache.AddFileByPath
            Dim folder As IEdmFolder5 = Nothing
            Dim f = _vault.GetFileFromPath(path, folder)
            If f IsNot Nothing Then _items.Add(Tuple.Create(f.ID, folder.ID))
        End Sub

        Public Sub AddFolder(folderId As Integer, recursive As Boolean) Implements IEdmClearLocalCache.AddFolder
            Dim store = _vault.Session
            For Each f In store.FilesIn(folderId)
                _items.Add(Tuple.Create(f.ID, folderId))
            Next
            If recursive Then
                For Each s In store.SubFolders(folderId).ToList
                    AddFolder(s.ID, True)
                Next
            End If
        End Sub

        ''' <summary>Removes the local copies of the files that are not checked out.</summary>
        Public Sub CommitClear(Optional callback As Object = Nothing) Implements IEdmClearLocalCache.CommitClear
            Dim store = _vault.Session
            For Each it In _items
                Dim f = store.GetFile(it.Item1)
                If f Is Nothing OrElse f.LockUser <> 0 Then Continue For
                VaultStore.DeleteLocal(New VaultFile(_vault, f).GetLocalPath(it.Item2))
                f.LocalVersion = 0
            Next
            _items.Clear()
            store.Save()
        End Sub

    End Class

End Namespace
