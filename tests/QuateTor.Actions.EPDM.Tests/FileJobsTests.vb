Imports System.IO
Imports Xunit
Imports QuateTor.Actions.EPDM.Tests.JobRun

Public Class FileJobsTests

    ''' <summary>
    ''' The job the part is for: a file goes into the vault, is checked out, gets a card value,
    ''' is checked in as a new version, changes its state and is exported.
    ''' </summary>
    <Fact>
    Public Sub CheckInVariablesStateExportJob()
        Dim vault As String = NewVault()
        Dim src As String = LocalFile("teil.txt", "Inhalt 1")
        Dim target As String = Path.Combine(TempDir(), "export")
        Dim run As New JobRun(Login(vault),
                              Act("clsEPDM_CreateFolderPath", "Path", "\Projekte\A"),
                              Act("clsEPDM_AddFile", "ID", src, "TargetPath", "\Projekte\A", "NewFileID", "%ID%"),
                              Act("clsEPDM_CheckOut", "ID", "\Projekte\A\teil.txt"),
                              Act("clsEPDM_Variable_Write", "Variable", "Nummer", "Value", "4711-%ID%", "Path", "\Projekte\A\teil.txt"),
                              Act("clsEPDM_CheckIn", "ID", "\Projekte\A\teil.txt", "Comment", "Nummer vergeben"),
                              Act("clsEPDM_Variable_Read", "Variable", "Nummer", "Path", "%ROOT%\Projekte\A\teil.txt", "Value", "%NR%"),
                              Act("clsEPDM_Variable_Read", "Variable", "Nummer", "Path", "\Projekte\A\teil.txt", "Version", "1", "Value", "%NR1%"),
                              Act("clsEPDM_StateChange", "Path", "\Projekte\A\teil.txt", "TargetState", "Freigegeben", "Comment", "ok"),
                              Act("clsEPDM_File_CurrentState", "Path", "\Projekte\A\teil.txt", "CurrentStateName", "%STATE%"),
                              Act("clsEPDM_File_Export", "Path", "\Projekte\A\teil.txt", "TargetFolder", target),
                              Act("FileInfo", "FilePath", "\Projekte\A\teil.txt", "FileExists", "%EX%", "Locked", "%LOCK%", "LocalVersionNo", "%LV%"))
        Assert.Null(run.Error)
        Assert.Equal("4711-" & run.Var("%ID%").ToString, run.Var("%NR%"))
        Assert.Equal("", run.Var("%NR1%"))
        Assert.Equal("Freigegeben", run.Var("%STATE%"))
        Assert.Equal("Inhalt 1", File.ReadAllText(Path.Combine(target, "teil.txt")))
        Assert.False(New IO.FileInfo(Path.Combine(target, "teil.txt")).IsReadOnly)
        Assert.Equal(True, run.Var("%EX%"))
        Assert.Equal(False, run.Var("%LOCK%"))
        Assert.Equal(2, run.Var("%LV%"))
    End Sub

End Class

Public Class LockJobsTests

    ''' <summary>Check-out and check-in keep to the lock owner; overwriting keeps the version count.</summary>
    <Fact>
    Public Sub CheckOutAndInRules()
        Dim vault As String = NewVault()
        Dim add = Act("clsEPDM_AddFile", "ID", LocalFile("teil.txt", "x"), "TargetPath", "\")
        Dim run As New JobRun(Login(vault), add, Act("clsEPDM_CheckOut", "ID", "\teil.txt"), Act("clsEPDM_CheckOut", "ID", "\teil.txt"))
        Assert.Equal("Die Datei ist bereits ausgecheckt.", run.Error)
        ' another user may not check in anna's file
        run = New JobRun(Login(vault, "bernd"), Act("clsEPDM_CheckIn", "ID", "\teil.txt"))
        Assert.Equal("Die Datei ist von einem anderen Benutzer ausgecheckt.", run.Error)
        ' anna changes the file and checks it in over the latest version
        run = New JobRun(Login(vault), Act("clsEPDM_Get_FIleID_From_Path", "Path", "%ROOT%\teil.txt", "ID", "%ID%"))
        IO.File.WriteAllText(Path.Combine(CStr(run.Var("%ROOT%")), "teil.txt"), "y")
        run = New JobRun(Login(vault), Act("clsEPDM_CheckIn", "ID", "\teil.txt", "VersionOverwrite", True),
                         Act("FileInfo", "FilePath", "\teil.txt", "Locked", "%LOCK%", "LocalVersionNo", "%LV%"),
                         Act("clsEPDM_File_Export", "Path", "\teil.txt", "TargetFolder", Path.Combine(TempDir(), "e"), "Version", "1", "RemoveWriteProtection", False))
        Assert.Null(run.Error)
        Assert.Equal(False, run.Var("%LOCK%"))
        Assert.Equal(1, run.Var("%LV%"))
        ' the state cannot change while the file is checked out
        run = New JobRun(Login(vault), Act("clsEPDM_CheckOut", "ID", "\teil.txt"), Act("clsEPDM_StateChange", "Path", "\teil.txt", "TargetState", "Freigegeben"))
        Assert.Contains("checked out", run.Error)
        ' without a login no vault is found
        Assert.Equal("Die Variable enthält keine Tresorverbindung.", New JobRun(Act("clsEPDM_CheckOut", "ID", "\teil.txt")).Error)
    End Sub

    ''' <summary>A parent is checked out for a new reference, unless another user holds it.</summary>
    <Fact>
    Public Sub ReferencesBomAndLocalCopyJob()
        Dim vault As String = NewVault()
        Dim target As String = TempDir()
        Dim run As New JobRun(Login(vault),
                              Act("clsEPDM_AddFile", "ID", LocalFile("baugruppe.txt", "B"), "TargetPath", "\"),
                              Act("clsEPDM_CreateFolderPath", "Path", "%ROOT%\Teile"),
                              Act("clsEPDM_AddFile", "ID", LocalFile("teil.txt", "T"), "TargetPath", "\Teile"),
                              Act("clsEPDM_Variable_Write", "Variable", "Nummer", "Value", "T-1", "Path", "\Teile\teil.txt"),
                              Act("clsEPDM_AddReference", "ParentPath", "\baugruppe.txt", "ChildPath", "\Teile\teil.txt"),
                              Act("FileInfo", "FilePath", "\baugruppe.txt", "Locked", "%LOCK%", "LockedByUser", "%USER%"),
                              Act("clsEPDM_CheckIn", "ID", "\baugruppe.txt"),
                              Act("clsEPDM_Get_FileReferences", "ID", "\baugruppe.txt", "Version", "0", "ResultTable", "%CHILDREN%"),
                              Act("clsEPDM_Get_FileReferences", "ID", "\Teile\teil.txt", "Version", "0", "Direction", 10, "ResultTable", "%PARENTS%"),
                              Act("clsEPDM_Get_File_BOM", "ID", "\baugruppe.txt", "BOMType", 20, "ResultTable", "%BOM%"),
                              Act("clsEPDM_Get_File_BOM", "ID", "\baugruppe.txt", "Format", 10, "ResultTable", "%CAD%"),
                              Act("clsEPDM_Get_File_Configurations2", "Path", "\Teile\teil.txt", "Configurations", "%CFG%", "HasConfigurations", "%HASCFG%"),
                              Act("clsEPDM_Get_LocalFileCopy", "Path", "\baugruppe.txt", "Version", "0", "TargetFolder", target))
        Assert.Null(run.Error)
        Assert.Equal(True, run.Var("%LOCK%"))
        Assert.Equal("anna", run.Var("%USER%"))
        Dim root As String = CStr(run.Var("%ROOT%"))
        Assert.Equal(Path.Combine(root, "Teile", "teil.txt"), CType(run.Var("%CHILDREN%"), DataTable).Rows.Cast(Of DataRow).Single()(0).ToString.Replace("\", "/"))
        Assert.Equal(Path.Combine(root, "baugruppe.txt"), CType(run.Var("%PARENTS%"), DataTable).Rows(0)(0).ToString.Replace("\", "/"))
        Dim bom = CType(run.Var("%BOM%"), DataTable)
        Assert.Equal({"Name", "Nummer"}, bom.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray)
        Assert.Equal({"teil.txt", "T-1"}, bom.Rows.Cast(Of DataRow).Single().ItemArray.Select(Function(x) CStr(x)).ToArray)
        Assert.Equal(0, CType(run.Var("%CAD%"), DataTable).Rows.Count)
        Assert.Equal({"@"}, CType(run.Var("%CFG%"), List(Of String)).ToArray)
        Assert.Equal(True, run.Var("%HASCFG%"))
        Assert.Equal("B", IO.File.ReadAllText(Path.Combine(target, "baugruppe.txt")))
        Assert.Equal("T", IO.File.ReadAllText(Path.Combine(target, "teil.txt")))
        ' bernd holds the parent: anna may not add a reference to it
        run = New JobRun(Login(vault, "bernd"), Act("clsEPDM_CheckOut", "ID", "\baugruppe.txt"))
        Assert.Null(run.Error)
        run = New JobRun(Login(vault), Act("clsEPDM_AddReference", "ParentPath", "\baugruppe.txt", "ChildPath", "\Teile\teil.txt"))
        Assert.Equal("Die übergeordnete Datei ist von einem anderen Benutzer oder auf einem anderen Computer ausgecheckt.", run.Error)
    End Sub

End Class
