Imports System.IO
Imports Xunit
Imports QuateTor.Actions.EPDM.Tests.JobRun

Public Class ToolJobsTests

    ''' <summary>Search, IDs and paths of files; a second file of the same name is refused unless allowed.</summary>
    <Fact>
    Public Sub SearchAndIdsJob()
        Dim vault As String = NewVault()
        Dim run As New JobRun(Login(vault),
                              Act("clsEPDM_CreateFolderPath", "Path", "\A"),
                              Act("clsEPDM_CreateFolderPath", "Path", "\B"),
                              Act("clsEPDM_AddFile", "ID", LocalFile("a_1.txt", "1"), "TargetPath", "\A", "NewFileID", "%ID%"),
                              Act("clsEPDM_AddFile", "ID", LocalFile("ab1.txt", "2"), "TargetPath", "\B"),
                              Act("clsEPDM_Connected", "Connected", "%ON%"),
                              Act("SearchFiles", "FileName", "a_1.txt", "Count", "%N1%"),
                              Act("SearchFiles", "FileName", "*.txt", "Count", "%N2%", "Files", "%HITS%"),
                              Act("clsEPDM_Get_File_IDs", "Filename", "a%", "IDs", "%IDS%"),
                              Act("clsEPDM_Get_FIleID_From_Path", "Path", "%ROOT%\A\a_1.txt", "ID", "%ID2%"),
                              Act("clsEPDM_Get_FolderID_From_Path", "Path", "\A\a_1.txt", "ID", "%FOLDER%"),
                              Act("clsEPDM_Get_Filename_From_ID", "IDs", "%ID%", "Filename", "%NAME%"),
                              Act("clsEPDM_Get_Filename_From_ID", "IDs", "%ID%", "FolderId", "%FOLDER%", "Filename", "%LOCAL%"),
                              Act("clsEPDM_File_CheckPath", "FileID", "%ID%", "FolderID", "0", "OutputPath", "%CHECKED%"),
                              Act("FileInfo", "FilePath", "\A\fehlt.txt", "FileExists", "%EX%", "FileId", "%FID%"))
        Assert.Null(run.Error)
        Assert.Equal(True, run.Var("%ON%"))
        Assert.Equal(1, run.Var("%N1%"))
        Assert.Equal(2, run.Var("%N2%"))
        Assert.Equal(2, CType(run.Var("%IDS%"), List(Of Long)).Count)
        Assert.Equal(run.Var("%ID%"), CLng(run.Var("%ID2%")))
        Assert.Equal("a_1.txt", run.Var("%NAME%"))
        Dim local As String = Path.Combine(CStr(run.Var("%ROOT%")), "A", "a_1.txt")
        Assert.Equal(local, CStr(run.Var("%LOCAL%")))
        Assert.Equal(local, CStr(run.Var("%CHECKED%")))
        Assert.Equal(local, CType(run.Var("%HITS%"), DataTable).Select("FileID=" & run.Var("%ID%").ToString)(0)("Path"))
        Assert.Equal(False, run.Var("%EX%"))
        Assert.Null(run.Var("%FID%"))
        ' the same name elsewhere in the vault only when allowed, never twice in one folder
        Dim again As String = LocalFile("a_1.txt", "3")
        Assert.Equal("Eine Datei mit diesem Namen ist bereits im Tresor.", New JobRun(Login(vault), Act("clsEPDM_AddFile", "ID", again, "TargetPath", "\B")).Error)
        Assert.Null(New JobRun(Login(vault), Act("clsEPDM_AddFile", "ID", again, "TargetPath", "\B", "AllowDoubleFilenames", True)).Error)
        Assert.Equal("Eine Datei mit diesem Namen ist bereits im Zielordner.", New JobRun(Login(vault), Act("clsEPDM_AddFile", "ID", again, "TargetPath", "\A", "AllowDoubleFilenames", True)).Error)
        Assert.Equal("Der Pfad liegt nicht im Tresor.", New JobRun(Login(vault), Act("clsEPDM_Get_FolderID_From_Path", "Path", TempDir(), "ID", "%F%")).Error)
        Assert.Equal("Die Datei-ID 'x' ist keine Zahl.", New JobRun(Login(vault), Act("clsEPDM_Get_Filename_From_ID", "IDs", "x", "Filename", "%F%")).Error)
    End Sub

    ''' <summary>Rename, move, share, clear the local copy and delete a file.</summary>
    <Fact>
    Public Sub RenameMoveShareDeleteJob()
        Dim vault As String = NewVault()
        Dim run As New JobRun(Login(vault),
                              Act("clsEPDM_CreateFolderPath", "Path", "\Ziel"),
                              Act("clsEPDM_CreateFolderPath", "Path", "\Ablage"),
                              Act("clsEPDM_AddFile", "ID", LocalFile("alt.txt", "A"), "TargetPath", "\"),
                              Act("clsEPDM_Rename_File", "ID", "%ROOT%\alt.txt", "NewFilename", "neu", "NewFilepath", "%P1%"),
                              Act("clsEPDM_Rename_File", "ID", "%P1%", "NewFilename", "%ROOT%\Ziel\", "NewFilepath", "%P2%"),
                              Act("AddShare", "FilePath", "%P2%", "FolderPath", "\Ablage"),
                              Act("clsEPDM_Clear_Cache", "Path", "\Ziel\neu.txt"),
                              Act("FileInfo", "FilePath", "\Ablage\neu.txt", "FileExists", "%SHARED%"))
        Assert.Null(run.Error)
        Dim root As String = CStr(run.Var("%ROOT%"))
        Assert.Equal(Path.Combine(root, "neu.txt"), CStr(run.Var("%P1%")))
        Assert.Equal(Path.Combine(root, "Ziel", "neu.txt"), CStr(run.Var("%P2%")))
        Assert.Equal(True, run.Var("%SHARED%"))
        Assert.False(IO.File.Exists(Path.Combine(root, "Ziel", "neu.txt")))
        Assert.Equal("A", IO.File.ReadAllText(Path.Combine(root, "Ablage", "neu.txt")))
        run = New JobRun(Login(vault), Act("clsEPDM_DeleteFile", "ID", "\Ablage\neu.txt"),
                         Act("FileInfo", "FilePath", "\Ablage\neu.txt", "FileExists", "%A%"),
                         Act("clsEPDM_DeleteFile", "ID", "\Ziel\neu.txt", "AllowDoubleFilenames", True),
                         Act("SearchFiles", "FileName", "neu.txt", "Count", "%N%"))
        Assert.Null(run.Error)
        Assert.Equal(False, run.Var("%A%"))
        Assert.Equal(0, run.Var("%N%"))
        Assert.Equal("Die Quelldatei wurde nicht gefunden. (\Ziel\neu.txt)", New JobRun(Login(vault), Act("clsEPDM_DeleteFile", "ID", "\Ziel\neu.txt")).Error)
    End Sub

End Class

Public Class UserJobsTests

    ''' <summary>Users, their data, messages to a group and serial numbers, as the vault's Admin.txt sets them up.</summary>
    <Fact>
    Public Sub UsersMessagesSerialNumbersJob()
        Dim vault As String = NewVault("User;anna;Anna Berg;AB;Konstruktion;anna@example.com", "User;bernd;Bernd Kurz;BK;;", "Group;Konstruktion;anna,bernd", "SerialNumber;Zeichnung;Z-{0:00000}")
        Dim run As New JobRun(Login(vault),
                              Act("clsEPDM_LoginList", "UserList", "%ALL%"),
                              Act("clsEPDM_LoginList", "UserList", "%ON%", "OnlyLoggedIN", True),
                              Act("clsEPDM_LoginInfo", "EPDM", "PDMP", "Name", "anna", "FullName", "%FN%", "Initials", "%IN%", "UserData", "%UD%", "Email", "%EM%"),
                              Act("clsEPDM_Send_Notification", "Recipient", "Konstruktion", "Title", "Neu", "Body", "Zeichnung %Z%"),
                              Act("clsEPDM_Get_Serialnumber", "Serialnumbergenerator", "Zeichnung", "Serialnumber", "%Z%"),
                              Act("clsEPDM_Get_Serialnumber", "Serialnumbergenerator", "Zeichnung", "Serialnumber", "%Z2%"),
                              Act("clsEPDM_Send_Notification", "Recipient", "bernd", "Title", "Nummer", "Body", "%Z2%"))
        Assert.Null(run.Error)
        Assert.Equal({"anna", "bernd"}, CType(run.Var("%ALL%"), List(Of String)).ToArray)
        Assert.Equal({"anna"}, CType(run.Var("%ON%"), List(Of String)).ToArray)
        Assert.Equal({"Anna Berg", "AB", "Konstruktion", "anna@example.com"}, {run.Var("%FN%"), run.Var("%IN%"), run.Var("%UD%"), run.Var("%EM%")})
        Assert.Equal("Z-00001", run.Var("%Z%"))
        Assert.Equal("Z-00002", run.Var("%Z2%"))
        Dim db As String = IO.File.ReadAllText(Path.Combine(Vaults, vault & ".vault", "db.xml"))
        Assert.Contains("anna" & vbTab & "Neu" & vbTab & "Zeichnung ", db)
        Assert.Contains("bernd" & vbTab & "Neu", db)
        Assert.Contains("bernd" & vbTab & "Nummer" & vbTab & "Z-00002", db)
        Assert.Equal("Die Seriennummer existiert nicht im Tresor.", New JobRun(Login(vault), Act("clsEPDM_Get_Serialnumber", "Serialnumbergenerator", "Teil", "Serialnumber", "%Z%")).Error)
    End Sub

    ''' <summary>Folder card values, and card values of a file written from a table (name, configuration, value).</summary>
    <Fact>
    Public Sub FolderAndBulkVariablesJob()
        Dim vault As String = NewVault()
        Dim table As New DataTable
        table.Columns.Add("Name") : table.Columns.Add("Config") : table.Columns.Add("Wert")
        table.Rows.Add("Nummer", "@", "N-7")
        table.Rows.Add("Titel", "", "Welle")
        Dim vars As New Dictionary(Of String, Object) From {{"TAB", table}, {"FILE", "\Projekt\welle.txt"}}
        Dim run As New JobRun(vars, Login(vault),
                              Act("clsEPDM_CreateFolderPath", "Path", "\Projekt"),
                              Act("clsEPDM_Foldervariable_Write", "Variable", "Kunde", "Value", "Muster GmbH", "Path", "\Projekt"),
                              Act("clsEPDM_Foldervariable_Read", "Variable", "Kunde", "Path", "%ROOT%\Projekt\", "Value", "%KUNDE%"),
                              Act("clsEPDM_AddFile", "ID", LocalFile("welle.txt", "W"), "TargetPath", "\Projekt"),
                              Act("clsEPDM_BULK_Variable_Write", "FilePath", "%FILE%", "Variable", "%TAB%"),
                              Act("clsEPDM_Variable_Read", "Variable", "Nummer", "Path", "%FILE%", "Value", "%NR%"),
                              Act("clsEPDM_Variable_Read", "Variable", "Titel", "Path", "%FILE%", "Value", "%TITEL%"))
        Assert.Null(run.Error)
        Assert.Equal("Muster GmbH", run.Var("%KUNDE%"))
        Assert.Equal("N-7", run.Var("%NR%"))
        Assert.Equal("Welle", run.Var("%TITEL%"))
    End Sub

End Class
