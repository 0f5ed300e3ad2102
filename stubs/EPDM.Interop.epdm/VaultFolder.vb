' Stand-in for a folder of the PDM vault (EPDM.Interop.epdm IEdmFolder5 and its folder card).
Imports System.IO

Namespace EPDM.Interop.epdm

    Partial Friend Class VaultFolder
        Implements IEdmFolder5, IEdmEnumeratorVariable5

        Private ReadOnly _vault As EdmVault5
        Friend ReadOnly Rec As FolderRec

        Public Sub New(vault As EdmVault5, rec As FolderRec)
            _vault = vault
            Me.Rec = rec
        End Sub

        Private ReadOnly Property Store As VaultStore
            Get
                Return _vault.Session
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
                Return EdmObjectType.EdmObject_Folder
            End Get
        End Property

        Public ReadOnly Property LocalPath As String Implements IEdmFolder5.LocalPath
            Get
                Return Store.LocalPath(Rec)
            End Get
        End Property

        Public Function GetFile(fileName As String) As IEdmFile5 Implements IEdmFolder5.GetFile
            Dim f = Store.FilesIn(Rec.ID).FirstOrDefault(Function(x) x.Name.Equals(fileName, StringComparison.OrdinalIgnoreCase))
            Return If(f Is Nothing, Nothing, New VaultFile(_vault, f))
        End Function

        ''' <summary>Adds a local file as version 1, checked in, in the initial state.</summary>
        Public Function AddFile(hParentWnd As Integer, srcPath As String, Optional newName As String = "", Optional flags As Integer = 0) As Integer Implements IEdmFolder5.AddFile
            Dim fileName As String = If(String.IsNullOrEmpty(newName), Path.GetFileName(srcPath), newName)
            If GetFile(fileName) IsNot Nothing Then Throw New IOException($"The file '{fileName}' is already in the folder '{LocalPath}'.")
            Dim f As New FileRec With {.ID = Store.NewId(), .Name = fileName, .State = VaultStore.InitialState, .LocalVersion = 1}
            f.Folders.Add(Rec.ID)
            f.Versions.Add(New VersionRec With {.User = _vault.User.Name, .[Date] = Now})
            File.Copy(srcPath, Store.Archive(f.ID, 1), True)
            Store.Data.Files.Add(f)
            Store.WriteLocal(f, 1, Path.Combine(LocalPath, fileName))
            Store.Save()
            Return f.ID
        End Function

        Public Sub AddFileShared(fileId As Integer, Optional flags As Integer = 0) Implements IEdmFolder5.AddFileShared
            Dim f = Store.GetFile(fileId)
            If f Is Nothing Then Throw New ArgumentException($"No file with the ID {fileId} in the vault.")
            If f.Folders.Contains(Rec.ID) Then Return
            If GetFile(f.Name) IsNot Nothing Then Throw New IOException($"The file '{f.Name}' is already in the folder '{LocalPath}'.")
            f.Folders.Add(Rec.ID)
            Store.WriteLocal(f, f.Versions.Count, Path.Combine(LocalPath, f.Name))
            Store.Save()
        End Sub

        ''' <summary>The stand-in keeps no permissions: every user has every right.</summary>
        Public Function HasRightsEx(rights As Integer, Optional userOrGroupId As Integer = 0) As Boolean Implements IEdmFolder5.HasRightsEx
            Return True
        End Function

        Public Function CreateFolderPath(path As String, hParentWnd As Integer) As IEdmFolder5 Implements IEdmFolder5.CreateFolderPath
            Dim f As FolderRec = Rec
            For Each part In path.Split(New Char() {"\"c, "/"c}, StringSplitOptions.RemoveEmptyEntries)
                Dim parent = f
                f = Store.SubFolders(parent.ID).FirstOrDefault(Function(x) x.Name.Equals(part, StringComparison.OrdinalIgnoreCase))
                If f Is Nothing Then
                    f = New FolderRec With {.ID = Store.NewId(), .ParentID = parent.ID, .Name = part}
                    Store.Data.Folders.Add(f)
                End If
                Directory.CreateDirectory(Store.LocalPath(f))
            Next
            Store.Save()
            Return New VaultFolder(_vault, f)
        End Function

        Public Function GetVar(name As String, configuration As String, ByRef value As Object) As Boolean Implements IEdmEnumeratorVariable5.GetVar
            Dim v As String = Nothing
            GetVar = Rec.Vars.TryGetValue(name.ToLowerInvariant, v)
            value = v
        End Function

        Public Sub SetVar(name As String, configuration As String, ByRef value As Object, Optional onlyIfPresent As Boolean = False) Implements IEdmEnumeratorVariable5.SetVar
            Store.VariableId(name)
            Rec.Vars(name.ToLowerInvariant) = If(value Is Nothing, "", Convert.ToString(value, Globalization.CultureInfo.InvariantCulture))
        End Sub

        Public Sub Flush() Implements IEdmEnumeratorVariable5.Flush
            Store.Save()
        End Sub

    End Class

End Namespace
