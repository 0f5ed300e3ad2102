Imports System.Reflection
Imports QuateTor.JobList
Imports Xunit

''' <summary>
''' The client's own form (FormJobList) for the user anna, driven as its menus and buttons drive it.
''' Its dialogs (the licence's trial notice, the message boxes) are answered as they open.
''' </summary>
Partial Public Class ClientTests

    ''' <summary>
    ''' Its ticks run on the UI thread's message loop, which a modal dialog keeps pumping, so a
    ''' started timer answers dialogs while the call that opened them is still blocked inside them;
    ''' Dispose disposes it with the rest of the fixture.
    ''' </summary>
    Private ReadOnly _closer As New Timer With {.Interval = 50}
    ''' <summary>
    ''' Text of each dialog the timer answered, in order; a test clears it before a step whose own
    ''' messages it checks.
    ''' </summary>
    Private ReadOnly _dialogs As New List(Of String)

    ''' <summary>
    ''' The answerer is started before the form is created, so a dialog opened while the form loads
    ''' or is shown is answered instead of blocking Show; the test then expects at least one
    ''' recorded dialog.
    ''' </summary>
    Private Function OpenClient() As FormJobList
        AddHandler _closer.Tick, Sub()
                                     For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToArray
                                         ' A modal form with a private msgbox_text field counts as
                                         ' a message box, is recorded by that field and answered
                                         ' Yes. Any other modal form is recorded by its labels'
                                         ' texts joined with spaces and answered OK. The ?. turns
                                         ' a missing field into Nothing, and setting DialogResult
                                         ' closes a modal form.
                                         Dim text = f.GetType.GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)?.GetValue(f)
                                         _dialogs.Add(If(text, String.Join(" ", f.Controls.OfType(Of Label).Select(Function(l) l.Text))).ToString)
                                         f.DialogResult = If(text Is Nothing, DialogResult.OK, DialogResult.Yes)
                                     Next
                                 End Sub
        _closer.Start()
        ' The user is set in the initializer, before Show, so whatever the form does on showing
        ' already has anna; every row the constructor inserts belongs to her.
        Dim client As New FormJobList With {.User = "anna"}
        client.Show()
        Application.DoEvents()
        Return client
    End Function

    ''' <summary>
    ''' Calls a private handler by name as the UI would. The sender is the form itself unless a
    ''' property name is given, in which case the control or menu item behind it is passed. This
    ''' matters because the transfer handler gives different results for its two senders below.
    ''' </summary>
    Private Shared Sub Click(o As Object, handler As String, Optional sender As String = Nothing)
        o.GetType.GetMethod(handler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(o, {If(sender Is Nothing, o, Member(Of Object)(o, sender)), EventArgs.Empty})
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Sorted, space-joined file names of the rows in the data grid, so asserts do not depend on
    ''' row order; the constructor's three rows give "part1.sldprt part2.sldprt plate.sldprt".
    ''' </summary>
    Private Shared Function Shown(grid As FilterGrid) As String
        Return String.Join(" ", Member(Of DataGridView)(grid, "dgvData").Rows.Cast(Of DataGridViewRow).Select(Function(r) FileName(r)).OrderBy(Function(s) s))
    End Function

    ''' <summary>
    ''' Leaves exactly one row selected; First throws when no row has that name, which fails the
    ''' test.
    ''' </summary>
    Private Shared Sub SelectRow(grid As FilterGrid, file As String)
        Dim data = Member(Of DataGridView)(grid, "dgvData")
        data.ClearSelection()
        data.Rows.Cast(Of DataGridViewRow).First(Function(r) FileName(r) = file).Selected = True
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub ClientFiltersUndoesRefreshesAndTransfers()
        ' Making FolderPath required means plate.sldprt, inserted with a NULL folder, is refused
        ' at transfer below.
        With _job.Parameters.First(Function(x) x.Name = "FolderPath") : .Required = True : End With
        JobList.SaveJob(_job)
        ' Only part1.sldprt is tied to the saved job, directly in the table rather than through
        ' the editor.
        JobListSettings.Datasource.Execute($"UPDATE JobList_Files SET JobGuid='{_job.Guid}', Job='Weld' WHERE FileName='part1.sldprt'")
        Dim client = OpenClient()
        Assert.NotEmpty(_dialogs) ' the trial notice
        Dim jobs = Member(Of FilterGrid)(client, "dgvJobs")
        Assert.Equal("part1.sldprt part2.sldprt plate.sldprt", Shown(jobs))

        ' The filter row, typed into: a prefix, * as wildcard, = < > <> compare, "=" alone is empty.
        Dim filter = Member(Of DataGridView)(jobs, "dgvFilter")
        ' Puts the filter cell of the column into edit mode, clears the previous filter text and
        ' types the new text with one AppendText per character, so every intermediate text is
        ' raised as a change, as typing would do. It returns the rows left afterwards.
        Dim type = Function(column As Integer, text As String) As String
                       filter.CurrentCell = filter.Rows(0).Cells(column)
                       If Not filter.IsCurrentCellInEditMode Then filter.BeginEdit(False)
                       CType(filter.EditingControl, TextBox).Clear()
                       For Each c In text
                           CType(filter.EditingControl, TextBox).AppendText(c)
                       Next
                       Return Shown(jobs)
                   End Function
        Assert.Equal("part1.sldprt part2.sldprt", type(0, "pa"))
        ' The leading * removes the prefix anchoring: part1.sldprt matches although its 1 is
        ' mid-name, while part2 and plate do not.
        Assert.Equal("part1.sldprt", type(0, "*1"))
        Assert.Equal("part2.sldprt", type(0, "=part2.sldprt"))
        Assert.Equal("part1.sldprt plate.sldprt", type(0, "<>part2.sldprt"))
        Assert.Equal("plate.sldprt", type(0, "pl"))
        ' Clears column 0 so that its "pl" filter no longer restricts the rows checked in column
        ' 1.
        type(0, "")
        ' "=" alone keeps rows whose value is empty: only plate.sldprt, the row inserted with a
        ' NULL folder.
        Assert.Equal("plate.sldprt", type(1, "="))
        Assert.Equal("part1.sldprt part2.sldprt plate.sldprt", type(1, ""))

        ' Undo puts the row's value back; a refresh first writes the edit and shows new rows.
        SelectRow(jobs, "part1.sldprt")
        Dim parameters = Member(Of ParameterGrid)(client, "ParameterGrid1")
        ' A function, so each use finds the box the panel holds at that moment rather than one
        ' held from before.
        Dim folder = Function() Member(Of Panel)(parameters, "Panel1").Controls.OfType(Of SolrotiaTextBox).Single
        Dim typeFolder = Sub(text As String)
                             Dim box = Member(Of TextBox)(folder(), "TextBox1")
                             ' Focus first, so the text is set as a user edit; the next assert
                             ' shows that it marks the editor changed.
                             box.Focus()
                             box.Text = text
                         End Sub
        typeFolder("/x")
        Assert.True(parameters.Changed)
        Click(client, "tsbUndo_Click")
        ' Undo restores /a, the folder part1.sldprt was inserted with.
        Assert.Equal("/a", folder().Text)
        typeFolder("/y")
        ' A row added directly in the table shows only after the refresh, which also writes the
        ' pending /y edit, read back below from the table itself.
        JobListSettings.Datasource.Execute("INSERT INTO JobList_Files ([GUID],[User],Connecttype,FileName) VALUES ('{N}','anna','SLDPRT','new.sldprt')")
        Click(client, "tsbUpdate_Click")
        Assert.Equal("new.sldprt part1.sldprt part2.sldprt plate.sldprt", Shown(jobs))
        Assert.Equal("/y", JobListSettings.Datasource.Read("SELECT FolderPath FROM JobList_Files WHERE FileName='part1.sldprt'", True).Rows(0)(0))

        ' A row without its required folder is not sent.
        _dialogs.Clear()
        SelectRow(jobs, "plate.sldprt")
        Click(client, "tsbTransferToQuateTor_Click", "tsbTransferToQuateTor")
        Assert.Contains(_dialogs, Function(d) d.Contains("FolderPath"))
        Assert.Equal(0, JobListSettings.Datasource.Count("JOBLIST"))

        ' Without delete a copy of the row is sent and the row stays; with delete the row is sent.
        SelectRow(jobs, "part1.sldprt")
        ' The without-delete item keeps part1.sldprt in the grid, while the button removes
        ' part2.sldprt. Both file rows then carry a JobId that the join finds in JOBLIST.
        Click(client, "tsbTransferToQuateTor_Click", "cmsTransferToQuateTorWithoutDelete")
        Assert.Equal("new.sldprt part1.sldprt part2.sldprt plate.sldprt", Shown(jobs))
        SelectRow(jobs, "part2.sldprt")
        Click(client, "tsbTransferToQuateTor_Click", "tsbTransferToQuateTor")
        Assert.Equal("new.sldprt part1.sldprt plate.sldprt", Shown(jobs))
        Dim sent = JobListSettings.Datasource.Read("SELECT f.FileName FROM JOBLIST j JOIN JobList_Files f ON f.JobId = j.JOB_ID ORDER BY f.FileName", True)
        Assert.Equal({"part1.sldprt", "part2.sldprt"}, sent.Rows.Cast(Of DataRow).Select(Function(r) r(0)))

        ' The server tab: outstanding jobs of all users, the user's completed ones, which he deletes.
        Member(Of TabControl)(client, "TabControl1").SelectedTab = Member(Of TabPage)(client, "tpQuateTorServer")
        ' Lets the server tab's grids fill before they are read.
        Application.DoEvents()
        Dim outstanding = Member(Of FilterGrid)(client, "dgvOutstandingJobs")
        Dim completed = Member(Of FilterGrid)(client, "dgvCompletedJobs")
        Assert.Equal("part1.sldprt part2.sldprt", Shown(outstanding))
        ' State 2 with a return code moves part2.sldprt's job from outstanding to completed once
        ' the client refreshes, as the next two asserts show.
        JobListSettings.Datasource.Execute("UPDATE JOBLIST SET JOB_STATE=2, JOB_RETCODE=-1 WHERE JOB_ID=(SELECT JobId FROM JobList_Files WHERE FileName='part2.sldprt')")
        Click(client, "tsbUpdate_Click")
        Assert.Equal("part1.sldprt", Shown(outstanding))
        Assert.Equal("part2.sldprt", Shown(completed))
        SelectRow(completed, "part2.sldprt")
        Click(client, "cmsDeleteCompleted_Click")
        Assert.Equal("", Shown(completed))
        ' Deleting the completed job removes its file row from the table as well, not only from
        ' the grid.
        Assert.Equal(0, JobListSettings.Datasource.Count("JobList_Files", "WHERE FileName='part2.sldprt'"))
        client.Close()
    End Sub

    ''' <summary>Without a reachable server the data source reports its failure values after its messages.</summary>
    <Fact>
    Public Sub UnreachableServerGivesFailureValues()
        ' "server,port" form of the address with port 1 on the loopback, where the connection
        ' attempts here fail.
        Dim ds As New DataSourceJobList With {.Server = "127.0.0.1,1"}
        ' Here the handler only closes dialogs, answering OK; xUnit makes a new instance for each
        ' test, so the handler added by OpenClient is not present.
        AddHandler _closer.Tick, Sub()
                                     For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToArray
                                         f.DialogResult = DialogResult.OK
                                     Next
                                 End Sub
        _closer.Start()
        ' The failure values: Nothing from Read, -2 from Execute and an empty field list.
        Assert.Null(ds.Read("SELECT * FROM JobList_Files", True))
        Assert.Equal(-2, ds.Execute("DELETE FROM JobList_Files"))
        Assert.Empty(ds.Fields("JobList_Files"))
    End Sub

End Class
