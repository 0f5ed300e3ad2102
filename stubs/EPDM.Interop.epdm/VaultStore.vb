' Stand-in for the PDM vault server: the database of one vault, shared by every EdmVault5 of the
' process that logs into it, kept in "<view>.vault/db.xml" and its file versions in
' "<view>.vault/archive". The vault view (RootFolderPath) is the folder "<PDM_VAULTS>/<vault name>";
' a vault exists when that folder exists. "<view>.vault/Admin.txt" holds what the vault's
' administrator sets up, one entry a line:
'   User;<name>;<full name>;<initials>;<user data>;<e-mail>
'   Group;<name>;<user>,<user>,...
'   SerialNumber;<name>;<format of the number, e.g. P-{0:00000}>
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Text.RegularExpressions

Namespace EPDM.Interop.epdm

    <DataContract> Friend Class VaultData
        <DataMember> Public NextId As Integer = 2
        <DataMember> Public Folders As New List(Of FolderRec)
        <DataMember> Public Files As New List(Of FileRec)
        <DataMember> Public Users As New List(Of UserRec)
        <DataMember> Public Variables As New List(Of String)
        <DataMember> Public SerNos As New Dictionary(Of String, Integer)
        <DataMember> Public Messages As New List(Of String)
    End Class

    <DataContract> Friend Class FolderRec
        <DataMember> Public ID As Integer
        <DataMember> Public ParentID As Integer
        <DataMember> Public Name As String
        <DataMember> Public Vars As New Dictionary(Of String, String)
    End Class

    <DataContract> Friend Class FileRec
        <DataMember> Public ID As Integer
        <DataMember> Public Name As String
        <DataMember> Public Folders As New List(Of Integer)
        <DataMember> Public State As String
        <DataMember> Public LockUser As Integer
        <DataMember> Public LockComputer As String
        <DataMember> Public LockFolder As Integer
        <DataMember> Public LocalVersion As Integer
        ''' <summary>Card values of the working copy, key "configuration TAB variable".</summary>
        <DataMember> Public Vars As New Dictionary(Of String, String)
        <DataMember> Public Versions As New List(Of VersionRec)
        <DataMember> Public Refs As New List(Of RefRec)
    End Class

    <DataContract> Friend Class VersionRec
        <DataMember> Public Comment As String
        <DataMember> Public User As String
        <DataMember> Public [Date] As Date
        <DataMember> Public Vars As New Dictionary(Of String, String)
    End Class

    ''' <summary>A reference to a child file in a folder, as built with the child's version.</summary>
    <DataContract> Friend Class RefRec
        <DataMember> Public Child As Integer
        <DataMember> Public Folder As Integer
        <DataMember> Public Version As Integer
    End Class

    <DataContract> Friend Class UserRec
        <DataMember> Public ID As Integer
        <DataMember> Public Name As String
        <DataMember> Public FullName As String = ""
        <DataMember> Public Initials As String = ""
        <DataMember> Public UserData As String = ""
        <DataMember> Public Email As String = ""
    End Class

    Friend Class VaultStore

        Public Const InitialState As String = "In Work"
        Private Shared ReadOnly Stores As New Dictionary(Of String, VaultStore)(StringComparer.OrdinalIgnoreCase)

        Public ReadOnly Name As String
        Public ReadOnly Root As String
        Private ReadOnly Server As String
        Public Data As VaultData
        Public ReadOnly LoggedIn As New List(Of String)
        Public ReadOnly SerNoFormats As New Dictionary(Of String, String)
        Public ReadOnly Groups As New Dictionary(Of String, String())(StringComparer.OrdinalIgnoreCase)

        Public Shared Function Open(vaultName As String) As VaultStore
            Dim base As String = Environment.GetEnvironmentVariable("PDM_VAULTS")
            If String.IsNullOrEmpty(base) Then base = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "PDM Vaults")
            Dim root As String = Path.Combine(base, If(vaultName, ""))
            If String.IsNullOrEmpty(vaultName) OrElse Not Directory.Exists(root) Then
                Throw New ApplicationException($"The vault '{vaultName}' is not found in '{base}'.")
            End If
            SyncLock Stores
                Dim s As VaultStore = Nothing
                If Not Stores.TryGetValue(root, s) Then
                    s = New VaultStore(vaultName, root)
                    Stores(root) = s
                End If
                Return s
            End SyncLock
        End Function

        Private Sub New(vaultName As String, root As String)
            Name = vaultName
            Me.Root = root
            Server = root & ".vault"
            Directory.CreateDirectory(Path.Combine(Server, "archive"))
            Dim db As String = Path.Combine(Server, "db.xml")
            If File.Exists(db) Then
                Using s = File.OpenRead(db)
                    Data = CType(New DataContractSerializer(GetType(VaultData)).ReadObject(s), VaultData)
                End Using
            Else
                Data = New VaultData
                Data.Folders.Add(New FolderRec With {.ID = 1, .Name = vaultName})
            End If
            Dim admin As String = Path.Combine(Server, "Admin.txt")
            If File.Exists(admin) Then
                For Each line In File.ReadAllLines(admin)
                    Dim f = line.Split(";"c)
                    If f.Length < 3 Then Continue For
                    Select Case f(0).Trim
                        Case "User"
                            Dim u = GetUser(f(1), True)
                            u.FullName = f(2) : u.Initials = If(f.Length > 3, f(3), "") : u.UserData = If(f.Length > 4, f(4), "") : u.Email = If(f.Length > 5, f(5), "")
                        Case "Group"
                            Groups(f(1)) = f(2).Split(","c).Select(Function(x) x.Trim).ToArray
                        Case "SerialNumber"
                            SerNoFormats(f(1)) = f(2)
                    End Select
                Next
            End If
        End Sub

        Public Sub Save()
            Dim settings As New Xml.XmlWriterSettings With {.Indent = True}
            Using w = Xml.XmlWriter.Create(Path.Combine(Server, "db.xml"), settings)
                Call New DataContractSerializer(GetType(VaultData)).WriteObject(w, Data)
            End Using
        End Sub

        Public Function NewId() As Integer
            NewId = Data.NextId
            Data.NextId += 1
        End Function

        Public Function GetUser(userName As String, create As Boolean) As UserRec
            Dim u = Data.Users.FirstOrDefault(Function(x) String.Equals(x.Name, userName, StringComparison.OrdinalIgnoreCase))
            If u Is Nothing AndAlso create Then
                u = New UserRec With {.ID = NewId(), .Name = userName}
                Data.Users.Add(u)
            End If
            Return u
        End Function

        Public Function GetFolder(id As Integer) As FolderRec
            Return Data.Folders.FirstOrDefault(Function(x) x.ID = id)
        End Function

        Public Function GetFile(id As Integer) As FileRec
            Return Data.Files.FirstOrDefault(Function(x) x.ID = id)
        End Function

        Public Function FilesIn(folderId As Integer) As IEnumerable(Of FileRec)
            Return Data.Files.Where(Function(x) x.Folders.Contains(folderId))
        End Function

        Public Function SubFolders(folderId As Integer) As IEnumerable(Of FolderRec)
            Return Data.Folders.Where(Function(x) x.ParentID = folderId AndAlso x.ID <> folderId)
        End Function

        Public Function LocalPath(f As FolderRec) As String
            If f.ParentID = 0 Then Return Root
            Return Path.Combine(LocalPath(GetFolder(f.ParentID)), f.Name)
        End Function

        ''' <summary>The folder of a local path inside the view ("\" or "/", any case), else Nothing.</summary>
        Public Function FolderFromPath(localPath As String) As FolderRec
            If String.IsNullOrEmpty(localPath) Then Return Nothing
            Dim p As String = Norm(localPath), r As String = Norm(Root)
            If Not (p.Equals(r, StringComparison.OrdinalIgnoreCase) OrElse p.StartsWith(r & "/", StringComparison.OrdinalIgnoreCase)) Then Return Nothing
            Dim f As FolderRec = GetFolder(1)
            For Each part In p.Substring(r.Length).Split(New Char() {"/"c}, StringSplitOptions.RemoveEmptyEntries)
                f = SubFolders(f.ID).FirstOrDefault(Function(x) x.Name.Equals(part, StringComparison.OrdinalIgnoreCase))
                If f Is Nothing Then Return Nothing
            Next
            Return f
        End Function

        Private Shared Function Norm(p As String) As String
            Return p.Replace("\"c, "/"c).TrimEnd("/"c)
        End Function

        Public Function Archive(fileId As Integer, version As Integer) As String
            Return Path.Combine(Server, "archive", $"{fileId}_{version}")
        End Function

        ''' <summary>Writes a version of a file as the local copy in a folder (read-only, as the vault leaves it).</summary>
        Public Sub WriteLocal(f As FileRec, version As Integer, target As String)
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            If IO.File.Exists(target) Then IO.File.SetAttributes(target, FileAttributes.Normal)
            IO.File.Copy(Archive(f.ID, version), target, True)
            IO.File.SetAttributes(target, FileAttributes.ReadOnly)
        End Sub

        Public Shared Sub DeleteLocal(target As String)
            If IO.File.Exists(target) Then
                IO.File.SetAttributes(target, FileAttributes.Normal)
                IO.File.Delete(target)
            End If
        End Sub

        Public Function VariableId(name As String) As Integer
            Dim i As Integer = Data.Variables.FindIndex(Function(x) x.Equals(name, StringComparison.OrdinalIgnoreCase))
            If i < 0 Then
                Data.Variables.Add(name)
                i = Data.Variables.Count - 1
            End If
            Return i + 1
        End Function

        Public Shared Function VarKey(configuration As String, name As String) As String
            If String.IsNullOrEmpty(configuration) Then configuration = "@"
            Return configuration & vbTab & name.ToLowerInvariant
        End Function

        ''' <summary>A card value in the configuration, else in "@" (the file's own card), else Nothing.</summary>
        Public Shared Function GetVar(vars As Dictionary(Of String, String), configuration As String, name As String) As String
            Dim v As String = Nothing
            If vars.TryGetValue(VarKey(configuration, name), v) OrElse vars.TryGetValue(VarKey("@", name), v) Then Return v
            Return Nothing
        End Function

        ''' <summary>Writes a card value of the working copy; a checked-in file takes it in its latest version too.</summary>
        Public Sub SetVar(f As FileRec, configuration As String, name As String, value As Object)
            Dim v As String = If(value Is Nothing, "", Convert.ToString(value, Globalization.CultureInfo.InvariantCulture))
            f.Vars(VarKey(configuration, name)) = v
            If f.LockUser = 0 Then f.Versions.Last.Vars(VarKey(configuration, name)) = v
        End Sub

        Public Shared Function Configurations(f As FileRec) As List(Of String)
            Dim l As New List(Of String) From {"@"}
            l.AddRange(f.Vars.Keys.Select(Function(k) k.Split(vbTab(0))(0)).Where(Function(c) c <> "@").Distinct)
            Return l
        End Function

        ''' <summary>A search expression: "=name" exactly, else a pattern with * % (any text), ? _ (one sign), [x] (x itself).</summary>
        Public Shared Function NameMatches(fileName As String, expression As String) As Boolean
            If String.IsNullOrEmpty(expression) Then Return True
            If expression.StartsWith("=") Then Return fileName.Equals(expression.Substring(1), StringComparison.OrdinalIgnoreCase)
            Dim rx As String = Regex.Replace(expression, "\[(.)\]|[*%]|[?_]|.",
                Function(m)
                    If m.Groups(1).Success Then Return Regex.Escape(m.Groups(1).Value)
                    If m.Value = "*" OrElse m.Value = "%" Then Return ".*"
                    If m.Value = "?" OrElse m.Value = "_" Then Return "."
                    Return Regex.Escape(m.Value)
                End Function)
            Return Regex.IsMatch(fileName, "^" & rx & "$", RegexOptions.IgnoreCase)
        End Function

    End Class

End Namespace
