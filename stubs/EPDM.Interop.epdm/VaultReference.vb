' Stand-in for the reference tree and the card variables of a file in the PDM vault
' (EPDM.Interop.epdm IEdmReference5, IEdmEnumeratorVariable8, IEdmVariableValue6).
Namespace EPDM.Interop.epdm

    ''' <summary>A file in a folder and version; its children are the files it references, one level down.</summary>
    Partial Friend Class VaultReference
        Implements IEdmReference5

        Private ReadOnly _file As VaultFile, _folderId As Integer, _version As Integer

        Public Sub New(file As VaultFile, folderId As Integer, version As Integer)
            _file = file : _folderId = folderId : _version = version
        End Sub

        Public ReadOnly Property File As IEdmFile5 Implements IEdmReference5.File
            Get
                Return _file
            End Get
        End Property

        Public ReadOnly Property Folder As IEdmFolder5 Implements IEdmReference5.Folder
            Get
                Return New VaultFolder(_file.Vault, _file.Vault.Session.GetFolder(_folderId))
            End Get
        End Property

        Public ReadOnly Property FoundPath As String Implements IEdmReference5.FoundPath
            Get
                Return _file.GetLocalPath(_folderId)
            End Get
        End Property

        Public ReadOnly Property LockPath As String Implements IEdmReference5.LockPath
            Get
                Return FoundPath
            End Get
        End Property

        Public ReadOnly Property VersionRef As Integer Implements IEdmReference5.VersionRef
            Get
                Return _version
            End Get
        End Property

        Public Function GetFirstChildPosition(projectName As String, isTop As Boolean, recursive As Boolean, Optional version As Integer = 0) As IEdmPos5 Implements IEdmReference5.GetFirstChildPosition
            Dim store = _file.Vault.Session
            Return New VaultPos(_file.Rec.Refs.Where(Function(r) store.GetFile(r.Child) IsNot Nothing).
                Select(Function(r) New VaultReference(New VaultFile(_file.Vault, store.GetFile(r.Child)), r.Folder, r.Version)).ToList)
        End Function

        Public Function GetNextChild(pos As IEdmPos5) As IEdmReference5 Implements IEdmReference5.GetNextChild
            Return CType(VaultPos.Next(pos), IEdmReference5)
        End Function

        Public Function GetFirstParentPosition(version As Integer, recursive As Boolean) As IEdmPos5 Implements IEdmReference5.GetFirstParentPosition
            Dim id As Integer = _file.Rec.ID
            Return New VaultPos(_file.Vault.Session.Data.Files.Where(Function(p) p.Refs.Any(Function(r) r.Child = id)).
                Select(Function(p) New VaultReference(New VaultFile(_file.Vault, p), p.Folders(0), p.Versions.Count)).ToList)
        End Function

        Public Function GetNextParent(pos As IEdmPos5) As IEdmReference5 Implements IEdmReference5.GetNextParent
            Return CType(VaultPos.Next(pos), IEdmReference5)
        End Function

    End Class

    Friend Class VaultFileVars
        Implements IEdmEnumeratorVariable8

        Private ReadOnly _file As VaultFile

        Public Sub New(file As VaultFile)
            _file = file
        End Sub

        Public Function GetVar(name As String, configuration As String, ByRef value As Object) As Boolean Implements IEdmEnumeratorVariable5.GetVar
            value = VaultStore.GetVar(_file.Rec.Vars, configuration, name)
            Return value IsNot Nothing
        End Function

        Public Sub SetVar(name As String, configuration As String, ByRef value As Object, Optional onlyIfPresent As Boolean = False) Implements IEdmEnumeratorVariable5.SetVar
            _file.Vault.Session.VariableId(name)
            _file.Vault.Session.SetVar(_file.Rec, configuration, name, value)
        End Sub

        Public Sub Flush() Implements IEdmEnumeratorVariable5.Flush
            _file.Vault.Session.Save()
        End Sub

        Public Sub CloseFile(flush As Boolean) Implements IEdmEnumeratorVariable8.CloseFile
            If flush Then Me.Flush()
        End Sub

        ''' <summary>The card values a version was checked in with, one IEdmVariableValue6 per variable.</summary>
        Public Sub GetVersionVars(version As Integer, folderId As Integer, ByRef values As Object(), ByRef names As String(), data As EdmGetVarData) Implements IEdmEnumeratorVariable8.GetVersionVars, IEdmEnumeratorVariable7.GetVersionVars
            If version <= 0 OrElse version > _file.Rec.Versions.Count Then Throw New ArgumentException($"The file '{_file.Rec.Name}' has no version {version}.")
            Dim vars = _file.Rec.Versions(version - 1).Vars
            Dim store = _file.Vault.Session
            names = vars.Keys.Select(Function(k) k.Split(vbTab(0))(1)).Distinct.
                Select(Function(n) store.Data.Variables.First(Function(x) x.Equals(n, StringComparison.OrdinalIgnoreCase))).ToArray
            values = names.Select(Function(n) CObj(New VaultVarValue(n, vars))).ToArray
        End Sub

    End Class

    Friend Class VaultVarValue
        Implements IEdmVariableValue6

        Private ReadOnly _name As String, _vars As Dictionary(Of String, String)

        Public Sub New(name As String, vars As Dictionary(Of String, String))
            _name = name : _vars = vars
        End Sub

        Public ReadOnly Property VariableName As String Implements IEdmVariableValue6.VariableName
            Get
                Return _name
            End Get
        End Property

        Public Function GetValue(configuration As String) As Object Implements IEdmVariableValue6.GetValue
            Return VaultStore.GetVar(_vars, configuration, _name)
        End Function

    End Class

End Namespace
