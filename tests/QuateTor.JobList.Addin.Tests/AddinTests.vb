Imports System.IO
Imports EPDM.Interop.epdm
Imports QuateTor.JobList
Imports QuateTor.JobList.Addin
Imports Xunit

''' <summary>
''' The job list's vault add-in, hosted as the vault client hosts it (the vault stand-in on a
''' temporary vault), writing to the job list on the SQL Server stand-in.
''' </summary>
Public Class AddinTests
    Implements IDisposable

    Private ReadOnly _db As New JobListDatabase
    Private ReadOnly _vault As New EdmVault5

    Public Sub New()
        Dim vaults = Path.Combine(_db.Folder, "vaults")
        Directory.CreateDirectory(Path.Combine(vaults, "Test"))
        Environment.SetEnvironmentVariable("PDM_VAULTS", vaults)
        _vault.Login("anna", "", "Test")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _db.Dispose()
    End Sub

    ''' <summary>Adds a file with a card value to the vault's root folder; returns it.</summary>
    Private Function AddFile(name As String, description As String) As IEdmFile5
        Dim source = Path.Combine(_db.Folder, name)
        File.WriteAllText(source, name)
        Dim root = _vault.RootFolder
        root.AddFile(0, source)
        Dim f = root.GetFile(name)
        f.LockFile(root.ID, 0)
        f.GetEnumeratorVariable().SetVar("Description", "@", CObj(description))
        f.UnlockFile(0, "card")
        Return f
    End Function

    <Fact>
    Public Sub AddFileWritesTheFileAndItsReferencesWithTheirVariables()
        ' The host loads the add-in: its three commands.
        Dim addin As IEdmAddIn5 = New Global.QuateTor.JobList.Addin.Addin
        Dim info As New EdmAddInInfo
        Dim commands As New EdmCmdMgr
        addin.GetAddInInfo(info, _vault, commands)
        Assert.Equal("QuateTor.JobList.Addin", info.mbsAddInName)
        Assert.Equal({1130, 1140, 1150}, commands.Commands.Select(Function(c) c.Item1))

        ' The administrator: a column for the vault variable and its mapping, the file types.
        Dim ds = JobListSettings.Datasource
        Assert.NotEqual(-2, ds.Execute("ALTER TABLE JobList_Files ADD [Title] nvarchar(255) NULL"))
        Assert.Equal(JobListSettings.InitializeEnum.Ok, JobListSettings.Initialize())
        Dim title = Assert.Single(JobList.PropertiesToColumns)
        title.Property = "Description"
        JobList.Connectiontypes.AddRange({New Connectiontype With {.Name = "SLDASM"}, New Connectiontype With {.Name = "SLDPRT"}})
        Assert.True(JobList.SavePropertiesToColumns() And JobList.SaveConnectiontypes())

        ' An assembly referencing a part.
        Dim part = AddFile("bolt.sldprt", "Bolt M8")
        Dim asm = AddFile("frame.sldasm", "Frame")
        asm.LockFile(1, 0)
        Dim refs = CType(_vault.CreateUtility(EdmUtility.EdmUtil_AddCustomRefs), IEdmAddCustomRefs)
        refs.AddReferencesID(asm.ID, {New EdmSelItem With {.mlDocID = part.ID, .mlProjID = 1}})
        refs.CreateReferences()
        asm.UnlockFile(0, "references")

        ' Add file, as OnCmd 1130 does after its options window (WPF) with all levels as built (the local versions).
        Assert.Equal(JobListSettings.InitializeEnum.Ok, JobListSettings.Initialize())
        Dim options As New AddOptions(JobList.ConnectiontypeNames, _db.Folder, "anna") With {.TopOnly = EPDMstructure.AllLevel, .LastVersion = EPDMVersion.AsBuilt}
        options.SelectedExtensions.AddRange({"SLDASM", "SLDPRT"})
        Dim epdm As New EpdmLib(_vault, options, ds.Read("select * from JobList_Files where 1 = 0", True), ds)
        Dim documents As New References(epdm)
        documents.AddDocumentWithReferences(asm.GetLocalPath(1))
        ds.Write(documents.JobFileList, "JobList_Files", {"GUID"}.ToList, True)

        Dim rows = ds.Read("SELECT * FROM JobList_Files ORDER BY FileName", True).Rows.Cast(Of DataRow).ToList
        Assert.Equal({"bolt.sldprt", "frame.sldasm"}, rows.Select(Function(r) r("FileName")))
        Assert.Equal({"SLDPRT", "SLDASM"}, rows.Select(Function(r) r("Connecttype")))
        Assert.Equal({"Bolt M8", "Frame"}, rows.Select(Function(r) r("Title")))
        Assert.Equal({part.ID, asm.ID}, rows.Select(Function(r) CInt(r("FileID"))))
        Assert.All(rows, Sub(r) Assert.Equal("anna", r("User")))
        ' The client lists them for the vault user.
        Assert.Equal(2, JobList.ReadJobListWithColumns("anna").Rows.Count)
    End Sub

    ''' <summary>
    ''' The vault menu's commands as the vault client runs them, with the program folder set on this
    ''' computer (stand-in programs that wait) and the global configuration in the vault dictionary.
    ''' Add file runs up to its options window, a WPF window, which cannot open here.
    ''' </summary>
    <Fact>
    Public Sub MenuCommandsStartTheJobListProgramsOfTheProgramFolder()
        Dim addin As IEdmAddIn5 = New Global.QuateTor.JobList.Addin.Addin
        addin.GetAddInInfo(New EdmAddInInfo, _vault, New EdmCmdMgr)
        Dim programs = Directory.CreateDirectory(Path.Combine(_db.Folder, "programs")).FullName
        For Each exe In {"QuateTor.JobList.Gui.exe", "QuateTor.JobList.Admin.exe"}
            File.WriteAllText(Path.Combine(programs, exe), "#!/bin/sh" & vbLf & "sleep 20" & vbLf)
            Process.Start("chmod", "+x " & Path.Combine(programs, exe)).WaitForExit()
        Next
        JobListSettings.PathToProgram = programs
        JobListSettings.Save()
        _vault.GetDictionary("QuateTor.JobList", True).StringSetAt("JobListGlobalConfigPath", _db.Folder)
        JobListSettings.PathToConfig = ""
        JobListSettings.Save()
        Dim part = AddFile("bolt.sldprt", "Bolt M8")
        Dim started As New List(Of Process)
        Dim messages As New List(Of String)
        Dim closer As New Timer With {.Interval = 100}
        AddHandler closer.Tick, Sub()
                                    For Each box In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType.Name.Contains("MessageBox")).ToList
                                        messages.Add(CStr(box.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)))
                                        box.Close()
                                    Next
                                End Sub
        closer.Start()
        Try
            For Each cmd In {1130, 1140, 1150}
                addin.OnCmd(New EdmCmd With {.mpoVault = _vault, .meCmdType = EdmCmdType.EdmCmd_Menu, .mlCmdID = cmd},
                            {New EdmCmdData With {.mlObjectID1 = part.ID, .mlObjectID3 = _vault.RootFolder.ID, .mbsStrData1 = part.Name}})
            Next
            ' The dictionary's configuration is this computer's now.
            Assert.Equal(_db.Folder, JobListSettings.PathToConfig)
            ' Add file: the database and the program are there; the options window is not.
            Assert.Contains("PresentationFramework", Assert.Single(messages))
            For Each args In {"QuateTor.JobList.Gui.exe" & vbNullChar & "anna", "QuateTor.JobList.Admin.exe" & vbNullChar & "/Vault" & vbNullChar & "Test"}
                Dim commandLine = programs & Path.DirectorySeparatorChar & args & vbNullChar
                Dim p As Process = Nothing
                For i = 1 To 100
                    p = Process.GetProcesses().FirstOrDefault(Function(x) AddinTests.CommandLine(x).EndsWith(commandLine))
                    If p IsNot Nothing Then Exit For
                    Threading.Thread.Sleep(100)
                Next
                Assert.NotNull(p)
                started.Add(p)
            Next
        Finally
            closer.Stop()
            started.ForEach(Sub(p) p.Kill())
        End Try
    End Sub

    <Fact>
    Public Sub JobListProgramGetsAUserNameWithASpaceAsOneArgument()
        Dim gui = Path.Combine(_db.Folder, "QuateTor.JobList.Gui.exe")
        File.WriteAllText(gui, "#!/bin/sh" & vbLf & "sleep 20" & vbLf)
        Process.Start("chmod", "+x " & gui).WaitForExit()
        Call New AddOptions(New List(Of String), _db.Folder, "Anna Maier").RunJobListExe()
        Dim p As Process = Nothing
        For i = 1 To 100
            p = Process.GetProcesses().FirstOrDefault(Function(x) CommandLine(x).EndsWith(gui & vbNullChar & "Anna Maier" & vbNullChar))
            If p IsNot Nothing Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.NotNull(p)
        p.Kill()
    End Sub

    Private Shared Function CommandLine(p As Process) As String
        Try
            Return File.ReadAllText($"/proc/{p.Id}/cmdline")
        Catch
            Return ""
        End Try
    End Function

End Class
