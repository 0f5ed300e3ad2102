' Stand-in for the file search of the PDM vault (EPDM.Interop.epdm IEdmSearch5/9, IEdmSearchResult5):
' files by name below a start folder, one hit per folder that holds the file.
Namespace EPDM.Interop.epdm

    Friend Class VaultSearch
        Implements IEdmSearch9

        Private ReadOnly _vault As EdmVault5
        Private ReadOnly _tokens As New Dictionary(Of Integer, Object)
        Private _results As Queue(Of VaultSearchResult)

        Public Sub New(vault As EdmVault5)
            _vault = vault
        End Sub

        Public Property FileName As String Implements IEdmSearch5.FileName
        Public Property StartFolderID As Integer Implements IEdmSearch5.StartFolderID

        ''' <summary>Token 3 is the name expression; the stand-in keeps the other tokens without effect.</summary>
        Public Sub SetToken(token As EdmSearchToken, value As Object) Implements IEdmSearch9.SetToken
            _tokens(CInt(token)) = value
        End Sub

        Public Function GetFirstResult() As IEdmSearchResult5 Implements IEdmSearch5.GetFirstResult
            Dim store = _vault.Session
            Dim expression As String = If(_tokens.ContainsKey(3), CStr(_tokens(3)), FileName)
            Dim folders As New List(Of Integer)
            Dim collect As Action(Of Integer) = Sub(id)
                                                    folders.Add(id)
                                                    For Each s In store.SubFolders(id)
                                                        collect(s.ID)
                                                    Next
                                                End Sub
            collect(If(StartFolderID = 0, 1, StartFolderID))
            _results = New Queue(Of VaultSearchResult)
            For Each folderId In folders
                For Each f In store.FilesIn(folderId).Where(Function(x) VaultStore.NameMatches(x.Name, expression))
                    _results.Enqueue(New VaultSearchResult(New VaultFile(_vault, f), folderId))
                Next
            Next
            Return GetNextResult()
        End Function

        Public Function GetNextResult() As IEdmSearchResult5 Implements IEdmSearch5.GetNextResult
            If _results Is Nothing OrElse _results.Count = 0 Then Return Nothing
            Return _results.Dequeue
        End Function

    End Class

    Friend Class VaultSearchResult
        Implements IEdmSearchResult5

        Private ReadOnly _file As VaultFile, _folderId As Integer

        Public Sub New(file As VaultFile, folderId As Integer)
            _file = file : _folderId = folderId
        End Sub

        Public ReadOnly Property ID As Integer Implements IEdmSearchResult5.ID
            Get
                Return _file.ID
            End Get
        End Property

        Public ReadOnly Property Name As String Implements IEdmSearchResult5.Name
            Get
                Return _file.Name
            End Get
        End Property

        Public ReadOnly Property Path As String Implements IEdmSearchResult5.Path
            Get
                Return _file.GetLocalPath(_folderId)
            End Get
        End Property

        Public ReadOnly Property ParentFolderID As Integer Implements IEdmSearchResult5.ParentFolderID
            Get
                Return _folderId
            End Get
        End Property

        Public ReadOnly Property Version As Integer Implements IEdmSearchResult5.Version
            Get
                Return _file.CurrentVersion
            End Get
        End Property

        Public ReadOnly Property FileDate As Date Implements IEdmSearchResult5.FileDate
            Get
                Return _file.Rec.Versions.Last.Date
            End Get
        End Property

        Public ReadOnly Property LockedByUserName As String Implements IEdmSearchResult5.LockedByUserName
            Get
                Return If(_file.IsLocked, _file.LockedByUser.Name, "")
            End Get
        End Property

        Public ReadOnly Property LockedOnComputer As String Implements IEdmSearchResult5.LockedOnComputer
            Get
                Return _file.LockedOnComputer
            End Get
        End Property

        Public ReadOnly Property LockPath As String Implements IEdmSearchResult5.LockPath
            Get
                Return If(_file.IsLocked, _file.GetLocalPath(_file.Rec.LockFolder), "")
            End Get
        End Property

    End Class

End Namespace
