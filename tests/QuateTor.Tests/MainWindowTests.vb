Imports System.IO
Imports Xunit

Public Class MainWindowTests

    Private Const SetVariable = "{E2154B8B-2549-4265-983C-70169E206BEF}"

    Private Shared Sub Click(mdi As QuateTorMdi, item As String)
        Invoke(mdi, "Menü_Click", Field(Of Object)(mdi, item), EventArgs.Empty)
    End Sub

    ''' <summary>Save As writes the active job under the name chosen in the file dialog and puts it at
    ''' the top of the recent files list; after New, its entry in that list loads it again.</summary>
    <Fact>
    Public Sub SaveAsFillsRecentFilesWhichReopen()
        Dim file = Path.Combine(Path.GetTempPath(), "qt-recent-" & Guid.NewGuid().ToString("N") & ".dpsjob")
        Dim dialogs As New List(Of String)
        Using mdi As New QuateTorMdi, d1 = AnswerDialogs(dialogs)
            mdi.Show()
            Dim forms = Field(Of List(Of JobForm))(mdi, "_jobForms")
            Assert.True(WaitFor(Function() forms.Count = 1 AndAlso mdi.ActiveMdiChild Is forms(0)))
            AddStep(forms(0), SetVariable).Title = "Saved step"
            Using AnswerFileDialog(file)
                Click(mdi, "tsmSaveAs")
            End Using
            Assert.True(IO.File.Exists(file))
            Assert.False(forms(0).JobSaveEnabled)

            Click(mdi, "tsmNew")
            Assert.Empty(forms(0).Job.ActionItems)
            Dim recent = Field(Of ToolStripMenuItem)(mdi, "tsmRecentFiles")
            Invoke(mdi, "tsmLastUsedFiles_DropDownOpening", recent, EventArgs.Empty)
            Dim entry = recent.DropDownItems.Cast(Of ToolStripItem)().First(Function(i) i.Tag IsNot Nothing)
            Assert.Equal("1  " & file, entry.Text)
            entry.PerformClick()
            Assert.Equal("Saved step", forms(0).Job.ActionItems.Single().Title)
            Assert.Equal(Path.GetFileName(file), forms(0).Text)
            mdi.Close()
        End Using
        IO.File.Delete(file)
    End Sub

    ''' <summary>A term typed into the toolbar's search box (shown at its width) and Enter select the
    ''' step whose title matches.</summary>
    <Fact>
    Public Sub SearchBoxFindsStep()
        Dim dialogs As New List(Of String)
        Using mdi As New QuateTorMdi, d1 = AnswerDialogs(dialogs)
            mdi.Show()
            Dim forms = Field(Of List(Of JobForm))(mdi, "_jobForms")
            Assert.True(WaitFor(Function() forms.Count = 1 AndAlso mdi.ActiveMdiChild Is forms(0)))
            Dim greeting = AddStep(forms(0), SetVariable)
            greeting.Title = "Greeting"
            AddStep(forms(0), SetVariable)
            Dim box = Field(Of ToolStripTextBox)(mdi, "tstSearch")
            Assert.Equal(200, box.Width)
            box.Text = "greet"
            Invoke(mdi, "tstSreach_KeyDown", box, New KeyEventArgs(Keys.Enter))
            Assert.Same(greeting, Field(Of DevComponents.AdvTree.AdvTree)(forms(0), "atJob").SelectedNode.DataKey)
            forms(0).JobSaveEnabled = False
            mdi.Close()
        End Using
    End Sub

    ''' <summary>Types the key into the first input box that opens and presses OK; every other
    ''' dialog is closed with OK and its title kept.</summary>
    Private Shared Function AnswerKey(key As String, seen As List(Of String)) As Timer
        Dim typed = False
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each d In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                                   Dim box = AllControls(d).OfType(Of TextBox).FirstOrDefault()
                                   If box IsNot Nothing AndAlso Not typed Then
                                       typed = True
                                       box.Text = key
                                       CType(d.AcceptButton, Button).PerformClick()
                                   Else
                                       seen.Add(d.Text)
                                       d.DialogResult = DialogResult.OK
                                   End If
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

    ''' <summary>Register asks for a key for this computer and the licence stand-in refuses it, so
    ''' nothing is stored; the licence window lists each plug-in that carries a licence (here the
    ''' engine's test plug-in, named in an Actions config file as an installation does) and its
    ''' online registration is refused the same way.</summary>
    <Fact>
    Public Sub RegisterAndLicenceWindowRefuseKeys()
        Dim seen As New List(Of String)
        Using mdi As New QuateTorMdi
            mdi.Show()
            Dim before = QuateTorSettings.License(QuateTorSettings.ApplicationId)
            Using AnswerKey("KEY-1234", seen)
                Click(mdi, "tsmRegister")
            End Using
            Assert.Equal({"Register"}, seen)
            Assert.Equal(before, QuateTorSettings.License(QuateTorSettings.ApplicationId))
            mdi.Close()
        End Using

        Dim config = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SOLROTIA Software", "QuateTor", "Actions", "QuateTor.Tests.config")
        Directory.CreateDirectory(Path.GetDirectoryName(config))
        IO.File.WriteAllText(config, $"<configuration><appSettings><add key=""Path"" value=""{Path.Combine(QuateTorConfiguration.BinDirectory, "TestActions")}"" /></appSettings></configuration>")
        QuateTorConfiguration.ActionList = Nothing
        Assert.NotEmpty(QuateTorConfiguration.ActionList.Actions)
        IO.File.Delete(config)
        seen.Clear()
        Try
            Using dlg As New FormLicense
                dlg.Show()
                Dim grid = Field(Of DataGridView)(dlg, "dgvLicense")
                Assert.Equal({"DPS QuateTor.Actions.EngineTestLicensed 1.0"}, grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)).ToArray())
                Using AnswerKey("KEY-1234", seen)
                    Invoke(dlg, "dgvLicense_CellContentClick", grid, New DataGridViewCellEventArgs(Field(Of DataGridViewColumn)(dlg, "colRegisterOnline").Index, 0))
                End Using
                Assert.Equal({"Register"}, seen)
                Assert.Equal("", CStr(grid.Rows(0).Cells(Field(Of DataGridViewColumn)(dlg, "colLicense").Index).Value))
            End Using
        Finally
            QuateTorConfiguration.ActionList = Nothing
        End Try
    End Sub

    ''' <summary>Open log folder starts the shell's explorer.exe (the stand-in in out/, found on PATH)
    ''' with the log folder as one argument.</summary>
    <Fact>
    Public Sub OpenLogFolderStartsExplorerWithTheFolder()
        Dim path0 = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", AppDomain.CurrentDomain.BaseDirectory & IO.Path.PathSeparator & path0)
        Dim folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SOLROTIA Software", "QuateTor", "Log")
        Dim explorer As Process = Nothing
        Try
            Using mdi As New QuateTorMdi
                mdi.Show()
                Invoke(mdi, "tsmOpenLogDirectory_Click", mdi, EventArgs.Empty)
                mdi.Close()
            End Using
            Assert.True(WaitFor(Function()
                                    explorer = Process.GetProcesses().FirstOrDefault(Function(p) CommandLine(p).EndsWith("explorer.exe" & vbNullChar & folder & vbNullChar))
                                    Return explorer IsNot Nothing
                                End Function, 10))
        Finally
            Environment.SetEnvironmentVariable("PATH", path0)
            explorer?.Kill()
        End Try
    End Sub

    Private Shared Function CommandLine(p As Process) As String
        Try
            Return IO.File.ReadAllText($"/proc/{p.Id}/cmdline")
        Catch
            Return ""
        End Try
    End Function

End Class
