Imports System.IO
Imports System.Reflection
Imports QuateTor.JobList
Imports Xunit

''' <summary>
''' The admin form shown and driven as its user drives it, its dialogs answered as they open: the first
''' start without a global configuration, the menus behind the licence, and the editors of the tree.
''' </summary>
Partial Public Class AdminTests

    ''' <summary>
    ''' This holds the text of each dialog closed by Answering, in order. Tests clear it before the
    ''' steps whose dialogs they check.
    ''' </summary>
    Private ReadOnly _dialogs As New List(Of String)
    ''' <summary>The answer to each modal dialog (message boxes: Yes).</summary>
    Private _answer As Func(Of Form, DialogResult) = Function(f) DialogResult.Yes

    ''' <summary>
    ''' Field looks up a non-public or public property first, then a field. A name that is neither
    ''' makes GetField return Nothing and the call throw. CType requires the member's value to fit
    ''' T.
    ''' </summary>
    Private Shared Function Field(Of T)(o As Object, name As String) As T
        Dim flags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim p = o.GetType.GetProperty(name, flags)
        Return CType(If(p IsNot Nothing, p.GetValue(o), o.GetType.GetField(name, flags).GetValue(o)), T)
    End Function

    ''' <summary>
    ''' A WinForms Timer ticks on the UI thread, so it runs only while messages are pumped, by
    ''' DoEvents or by a modal loop. That is how it reaches dialogs opened by the code under test.
    ''' The Using that receives it disposes it.
    ''' </summary>
    Private Function Answering() As Timer
        Dim closer As New Timer With {.Interval = 50}
        AddHandler closer.Tick, Sub()
                                    For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToArray
                                        ' A message box's text is read from its non-public
                                        ' msgbox_text field. For any other form ?. yields Nothing,
                                        ' and the form is recorded as its title plus its label
                                        ' texts.
                                        Dim text = f.GetType.GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)?.GetValue(f)
                                        _dialogs.Add(If(text, f.Text & ": " & String.Join(" ", f.Controls.OfType(Of Label).Select(Function(l) l.Text))).ToString)
                                        ' Setting DialogResult on a modal form closes it with that
                                        ' result.
                                        f.DialogResult = _answer(f)
                                    Next
                                End Sub
        closer.Start()
        Return closer
    End Function

    ''' <summary>Types into a cell as the user does and leaves it for another.</summary>
    Private Shared Sub Edit(grid As DataGridView, row As Integer, column As Integer, value As Object, Optional nextColumn As Integer = 0)
        ' Setting CurrentCell and calling BeginEdit creates the editing control, so the value
        ' takes the same path as typed input.
        grid.CurrentCell = grid.Rows(row).Cells(column)
        grid.BeginEdit(False)
        Select Case True
            Case TypeOf grid.EditingControl Is ComboBox
                Dim combo = CType(grid.EditingControl, ComboBox)
                ' The item is chosen by its displayed text. If no item matches, First throws.
                combo.SelectedIndex = Enumerable.Range(0, combo.Items.Count).First(Function(i) combo.GetItemText(combo.Items(i)) = CStr(value))
            Case TypeOf grid.EditingControl Is TextBox
                grid.EditingControl.Text = CStr(value)
            ' The cases are tried in order, so this one is reached only by check-box cells. Space
            ' flips the box, so it is pressed only when the value differs.
            Case CBool(grid.CurrentCell.Value) <> CBool(value) ' a check box: the space key
                grid.GetType.GetMethod("ProcessSpaceKey", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(grid, {Keys.Space})
        End Select
        ' Leaving the cell commits the edit and raises the grid's validation and change events.
        ' DoEvents then lets the queued handlers run.
        grid.CurrentCell = grid.Rows(row).Cells(nextColumn)
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub FirstStartCreatesTheGlobalConfigurationAndTheLicenceStaysRefused()
        ' The server is read before the configuration is reset, so the options dialog can be
        ' filled with it.
        Dim server = JobListSettings.GlobalSettings.Server
        Dim file = Path.Combine(JobListSettings.StandardConfigPath, "JobListGlobal.config")
        ' An existing global configuration is kept to be written back in Finally. If there was
        ' none, the file is deleted there.
        Dim before = If(IO.File.Exists(file), IO.File.ReadAllText(file), Nothing)
        ' An empty PathToConfig is the first-start state.
        JobListSettings.PathToConfig = ""
        JobListSettings.Save()
        ' "No": a local configuration, its database given in the options.
        _answer = Function(f)
                      If TypeOf f IsNot OptionsForm Then Return DialogResult.No
                      Field(Of TextBox)(f, "_server").Text = server
                      Field(Of TextBox)(f, "_password").Text = "x"
                      Field(Of ComboBox)(f, "_database").Text = "JobList"
                      Return DialogResult.OK
                  End Function
        Try
            Using closer = Answering(), form As New AdminForm
                ' The constructor alone runs the first-start dialogs. Afterwards the path is the
                ' standard one and the written file names the server.
                Assert.Equal(JobListSettings.StandardConfigPath, JobListSettings.PathToConfig)
                Assert.Contains(server, IO.File.ReadAllText(file))
                form.Show()
                Application.DoEvents()
                ' Without a licence, a dialog mentioning the trial is shown at start.
                Assert.Contains(_dialogs, Function(d) d.Contains("trial"))

                ' Register: a key is asked for and refused; Info tells of the trial; Options cancelled changes nothing.
                _dialogs.Clear()
                _answer = Function(f)
                              ' Any dialog with a text box gets "KEY-1234". OptionsForm is
                              ' cancelled, and every other dialog is confirmed.
                              f.Controls.OfType(Of TextBox).FirstOrDefault?.AppendText("KEY-1234")
                              Return If(TypeOf f Is OptionsForm, DialogResult.Cancel, DialogResult.OK)
                          End Function
                Invoke(form, "tsmRegister_Click")
                Assert.Contains(_dialogs, Function(d) d.Contains("not valid"))
                ' The refused key leaves the licence empty.
                Assert.Equal("", JobListSettings.GlobalSettings.License)
                Invoke(form, "tsmInfo_Click")
                Assert.Contains("trial", _dialogs.Last)
                Invoke(form, "tsmOptions_Click")
                Assert.Contains(server, IO.File.ReadAllText(file))
                form.Close()
            End Using
        Finally
            ' This puts the global configuration back as it was before the test.
            If before Is Nothing Then IO.File.Delete(file) Else IO.File.WriteAllText(file, before)
        End Try
    End Sub

    <Fact>
    Public Sub TreeEditorsFilterDeleteAndSave()
        ' Both jobs are saved before the form opens. The tree lists them sorted, "Old" before
        ' "Weld".
        Dim weld As New Job With {.Name = "Weld", .dt = "Weld"}
        Dim old As New Job With {.Name = "Old", .dt = "Old"}
        JobList.SaveJob(weld)
        JobList.SaveJob(old)
        JobList.Connectiontypes.Add(New Connectiontype With {.Name = "sldprt"})
        JobList.SaveConnectiontypes()
        Assert.Equal(JobListSettings.InitializeEnum.Ok, JobListSettings.Initialize())
        Using closer = Answering(), form As New AdminForm
            form.Show()
            Application.DoEvents()
            Dim tree = Member(Of DevComponents.AdvTree.AdvTree)(form, "atSources")
            Dim nodeJobs = Member(Of DevComponents.AdvTree.Node)(form, "nodeJobs")
            Assert.Equal({"Old", "Weld"}, nodeJobs.Nodes.Cast(Of DevComponents.AdvTree.Node).Select(Function(n) n.Text))
            Assert.False(Member(Of DevComponents.AdvTree.Node)(form, "nodeConnectorPdm").Visible)

            ' The filter selects the first node whose text holds it, which opens the job's editor.
            Field(Of TextBox)(form, "txtFilter").Text = "eld"
            Application.DoEvents()
            ' Only "Weld" contains "eld". The selected node's Tag is the Job object the editor
            ' works on, so weld is replaced by it.
            Dim node = tree.SelectedNode
            Assert.Equal("Weld", node.Text)
            weld = CType(node.Tag, Job)

            ' Properties: a name of another job is refused, another name renames the node.
            Dim editor = Field(Of JobConfiguration)(form, "JobConfiguration1")
            Dim properties = Field(Of PropertyGrid)(editor, "SolrotiaPropertyGrid1")
            ' rename climbs to the root grid item and finds the Name property among its
            ' categories' children. It sets the value on the job, then raises
            ' OnPropertyValueChanged with the old value, as the grid does after a user edit.
            Dim rename = Sub(name As String)
                             Dim item = properties.SelectedGridItem
                             While item.Parent IsNot Nothing : item = item.Parent : End While
                             item = item.GridItems.Cast(Of GridItem).SelectMany(Function(c) c.GridItems.Cast(Of GridItem)).First(Function(g) g.PropertyDescriptor?.Name = "Name")
                             Dim oldValue = weld.Name
                             item.PropertyDescriptor.SetValue(weld, name)
                             properties.GetType.GetMethod("OnPropertyValueChanged", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(properties, {New PropertyValueChangedEventArgs(item, oldValue)})
                         End Sub
            ' "old" differs from the other job's "Old" only in case and is still refused, so the
            ' name stays "Weld".
            rename("old")
            Assert.Equal("Weld", weld.Name)
            rename("Weld 2")
            Assert.Equal("Weld 2", node.Text)

            ' Parameters: an alias; export orders stay 1..n (a second 1 moves the first to 2); a cell
            ' is one letter and digits (kept upper-case), "7B" is refused.
            Dim parameters = Field(Of DataGridView)(editor, "dgvParameters")
            ' A parameter's grid row is taken to be its index in weld.Parameters, so the grid must
            ' list them in the same order.
            Dim row = Function(name As String) weld.Parameters.FindIndex(Function(p) p.Name = name)
            Dim param = Function(name As String) weld.Parameters(row(name))
            Edit(parameters, row("FileName"), 1, "File")
            Edit(parameters, row("FolderPath"), 1, "Folder")
            ' Worked case: FileName gets 1, then FolderPath also gets 1, which pushes FileName to
            ' 2 and gives {2, 1}.
            Edit(parameters, row("FileName"), 2, "1")
            Edit(parameters, row("FolderPath"), 2, "1")
            Assert.Equal({2, 1}, {param("FileName").ExportOrder, param("FolderPath").ExportOrder})
            Edit(parameters, row("FolderPath"), 3, "Path")
            Assert.Equal(Parameter.ControlTypeEnum.Path, param("FolderPath").ControlType)
            Edit(parameters, row("FileName"), 7, "b7")
            Assert.Equal("B7", param("FileName").Cell)
            _dialogs.Clear()
            ' The cell is not left here, so EndEdit(True) on the editor does the validation. It
            ' returns False and shows a dialog, and CancelEdit then drops the refused text.
            parameters.CurrentCell = parameters.Rows(row("FolderPath")).Cells(7)
            parameters.BeginEdit(False)
            parameters.EditingControl.Text = "7B"
            Assert.False(editor.EndEdit(True))
            Assert.NotEmpty(_dialogs)
            parameters.CancelEdit()

            ' Columns: one per alias; hidden, and moved down with Alt+Down.
            tree.SelectedNode = nodeJobs
            Application.DoEvents()
            Dim columns = Field(Of DataGridView)(Field(Of ColumnConfiguration)(form, "ColumnConfiguration1"), "dgvColumns")
            ' The columns are named by the aliases in export order: Folder (1) before File (2).
            Assert.Equal({"File", "Folder"}, JobList.Columns.Select(Function(c) c.Name))
            ' Row 0 (File) is hidden. Alt+Down then moves it below Folder, which the final check
            ' reads as "Folder:True", "File:False".
            Edit(columns, 0, 1, False)
            columns.CurrentCell = columns.Rows(0).Cells(0)
            columns.GetType.GetMethod("OnKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(columns, {New KeyEventArgs(Keys.Alt Or Keys.Down)})

            ' Connection types: the standard job and the jobs it may get.
            tree.SelectedNode = Member(Of DevComponents.AdvTree.Node)(form, "nodeConnecttypes")
            Application.DoEvents()
            Dim types = Field(Of DataGridView)(Field(Of ConnectiontypeConfiguration)(form, "ConnectiontypeConfiguration1"), "dgvConnectiontypes")
            ' Column 1 takes the standard job. The column headed with the job's name marks it as a
            ' job the type may get.
            Edit(types, 0, 1, "Weld 2")
            Edit(types, 0, types.Columns.Cast(Of DataGridViewColumn).First(Function(c) c.HeaderText = "Weld 2").Index, True)

            ' Delete (answered Yes), then Save; a fresh start reads it all back.
            tree.SelectedNode = nodeJobs.Nodes(0)
            ' Nodes(0) is "Old". The delete confirmation is answered Yes by the default answer.
            Invoke(form, "tsmContextDelete_Click")
            Assert.Equal({"Weld 2"}, nodeJobs.Nodes.Cast(Of DevComponents.AdvTree.Node).Select(Function(n) n.Text))
            Invoke(form, "tsbSave_Click")
            form.Close()
        End Using
        ' Initialize reads everything back from the database, so the checks below see the saved
        ' state.
        Assert.Equal(JobListSettings.InitializeEnum.Ok, JobListSettings.Initialize())
        Dim saved = JobList.Jobs.Single
        Assert.Equal("Weld 2", saved.Name)
        With saved.Parameters.First(Function(p) p.Name = "FileName")
            Assert.Equal({"File", "2", "B7"}, { .Alias, .ExportOrder.ToString, .Cell})
        End With
        Assert.Equal(Parameter.ControlTypeEnum.Path, saved.Parameters.First(Function(p) p.Name = "FolderPath").ControlType)
        Assert.Equal({"Folder:True", "File:False"}, JobList.Columns.OrderBy(Function(c) c.Order).Select(Function(c) c.Name & ":" & c.Visible))
        ' The saved job's Guid must be both the standard job and the only allowed job of the one
        ' connection type.
        Assert.Equal(saved.Guid, JobList.Connectiontypes.Single.StandardjobGuid)
        Assert.Equal({saved.Guid}, JobList.Connectiontypes.Single.JobGuids)
    End Sub

    ''' <summary>Selects the first job in the form's tree and types the export orders 1, 2, 3 into its first three parameters.</summary>
    Private Function NumberFirstThreeParameters(form As AdminForm) As DataGridView
        Member(Of DevComponents.AdvTree.AdvTree)(form, "atSources").SelectedNode = Member(Of DevComponents.AdvTree.Node)(form, "nodeJobs").Nodes(0)
        Application.DoEvents()
        Dim parameters = Field(Of DataGridView)(Field(Of JobConfiguration)(form, "JobConfiguration1"), "dgvParameters")
        ' Column 2 holds the export order, so rows 0, 1 and 2 get "1", "2" and "3".
        For i = 1 To 3
            Edit(parameters, i - 1, 2, i.ToString)
        Next
        Return parameters
    End Function

    <Fact>
    Public Sub NewConnectiontypeAndExportOrdersOneTwoThreeAreSaved()
        JobList.SaveJob(New Job With {.Name = "Weld", .dt = "Weld"})
        Assert.Equal(JobListSettings.InitializeEnum.Ok, JobListSettings.Initialize())
        Using closer = Answering(), form As New AdminForm
            form.Show()
            Application.DoEvents()
            NumberFirstThreeParameters(form)

            ' Connection types on a fresh install: typed into the grid's new row, Enter, and the next typed
            ' where Enter left the current cell.
            Member(Of DevComponents.AdvTree.AdvTree)(form, "atSources").SelectedNode = Member(Of DevComponents.AdvTree.Node)(form, "nodeConnecttypes")
            Application.DoEvents()
            Dim types = Field(Of DataGridView)(Field(Of ConnectiontypeConfiguration)(form, "ConnectiontypeConfiguration1"), "dgvConnectiontypes")
            types.Focus()
            ' Typing starts in the grid's new row. Enter commits it and moves down to the next new
            ' row, where "pdf" is typed.
            types.CurrentCell = types.Rows(types.NewRowIndex).Cells(0)
            For Each typed In {"dwg", "pdf"}
                types.BeginEdit(False)
                types.EditingControl.Text = typed
                ' ProcessDialogKey handles Enter as the grid would when the key is pressed.
                types.GetType.GetMethod("ProcessDialogKey", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(types, {Keys.Enter})
                Application.DoEvents()
            Next
            Invoke(form, "tsbSave_Click")
            form.Close()
        End Using
        Assert.Equal(JobListSettings.InitializeEnum.Ok, JobListSettings.Initialize())
        Assert.Equal({1, 2, 3}, JobList.Jobs.Single.Parameters.Take(3).Select(Function(p) p.ExportOrder))
        ' Names are stored upper-case, so "dwg" is saved as "DWG".
        Assert.Equal({"DWG", "PDF"}, JobList.Connectiontypes.Select(Function(c) c.Name))
    End Sub

    <Fact>
    Public Sub ExportOrderMovedToALaterPositionStays()
        JobList.SaveJob(New Job With {.Name = "Weld", .dt = "Weld"})
        Assert.Equal(JobListSettings.InitializeEnum.Ok, JobListSettings.Initialize())
        Using closer = Answering(), form As New AdminForm
            form.Show()
            Application.DoEvents()
            ' Worked case: orders start as 1, 2, 3. Giving the first parameter 2 hands the freed 1
            ' to the one that held 2, which yields {2, 1, 3}.
            Edit(NumberFirstThreeParameters(form), 0, 2, "2")
            ' This is read from JobList.Jobs without Save, so the edit reaches the job objects at
            ' once.
            Assert.Equal({2, 1, 3}, JobList.Jobs.Single.Parameters.Take(3).Select(Function(p) p.ExportOrder))
            form.Close()
        End Using
    End Sub

End Class
