Imports System.IO
Imports DevComponents.AdvTree
Imports Xunit

Public Class RunTests

    ''' <summary>
    ''' Catalogue GUID of the action every step in these tests is built from; AddStep finds the
    ''' catalogue node whose Action has this Guid, so an action with another Guid can't be added
    ''' through it.
    ''' </summary>
    Private Const SetVariable = "{E2154B8B-2549-4265-983C-70169E206BEF}"

    ''' <summary>
    ''' Gives the form a fresh runner of the given type that shares the job's SaveOptions, so
    ''' options edited during a manual run land in the job. It clears the log so LogLines sees only
    ''' this run's lines, and returns the runner so the caller can start it.
    ''' </summary>
    Private Shared Function NewRun(f As JobForm, type As JobRunner.JobRunType) As JobRunner
        f.JobRunner = New JobRunner(type, f.Job.SaveOptions)
        f.LogClear()
        Return f.JobRunner
    End Function

    Private Shared Function LogLines(f As JobForm) As String()
        ' The viewer is read by reflection as a ListBox and copied to an array, so later runs
        ' don't change lines already taken.
        Return CType(Field(Of Object)(f, "NlogViewer"), ListBox).Items.Cast(Of String).ToArray()
    End Function

    ''' <summary>A breakpoint set by clicking a step's H cell pauses the run before that step; single
    ''' step runs exactly that step, pause resumes it up to the next breakpoint, and stop (confirmed)
    ''' ends the run as aborted.</summary>
    <Fact>
    Public Sub BreakpointPauseSingleStepAndStop()
        Dim dialogs As New List(Of String)
        ' Every message box is answered Yes, which is what lets the confirmed stop below go
        ' through; dialogs records each one.
        Using AnswerDialogs(dialogs, DialogResult.Yes)
            Dim f = NewJobForm()
            ' Each AddStep selects the new step in the job tree and returns it, so the list holds
            ' the four steps in run order.
            Dim steps = Enumerable.Range(1, 4).Select(Function(i) AddStep(f, SetVariable)).ToList()
            For i = 0 To 3
                ' CObj makes these calls late-bound; each step gets its own variable name (%V0% to
                ' %V3%), so the four steps stay distinct.
                CObj(steps(i).ActionInstance).Name = "%V" & i & "%"
                CObj(steps(i).ActionInstance).Value = "x"
            Next
            ' Clicking the H cell sets a breakpoint on steps 1 and 3 only; the assert checks that
            ' step 2 between them stays clear, so the run must stop before 1 and again before 3.
            ClickCell(f, steps(1), "colJobHalt")
            ClickCell(f, steps(3), "colJobHalt")
            Assert.True(steps(1).Halt AndAlso steps(3).Halt AndAlso Not steps(2).Halt)

            Dim paused = False, ended = False
            ' A raised RunState with single step enabled is taken as "paused". Before each wait
            ' the flag is set back to False, so the wait needs a new pause rather than the earlier
            ' one.
            AddHandler f.RunState, Sub(s, e) paused = e.SingleStepEnable
            AddHandler f.JobEnd, Sub() ended = True
            Dim messages As New List(Of String)
            AddHandler f.Message, Sub(s, e) messages.Add(e.Message)
            ' WaitFor pumps messages while it polls, so the handlers above can see the run's
            ' events after Run returns.
            NewRun(f, JobRunner.JobRunType.Start).Run()

            Assert.True(WaitFor(Function() paused))
            ' Paused at the first breakpoint: only step 0 has run, and step 1 is held.
            Assert.Equal({True, False, False, False}, steps.Select(Function(s) s.Succeed).ToArray())
            paused = False
            ' A single step runs step 1 alone and pauses again, so step 2 must still be unrun.
            f.JobSingleStep()
            Assert.True(WaitFor(Function() paused AndAlso steps(1).Succeed))
            Assert.False(steps(2).Succeed)
            paused = False
            ' Pause here resumes the paused run: step 2 runs, and the breakpoint on step 3 stops
            ' it again.
            f.JobPause()
            Assert.True(WaitFor(Function() paused AndAlso steps(2).Succeed))
            Assert.False(steps(3).Succeed)
            ' Stop asks for confirmation, answered Yes by AnswerDialogs; the asserts then need the
            ' end event, at least one dialog and the aborted message.
            f.JobStop(True)
            Assert.True(WaitFor(Function() ended))
            Assert.NotEmpty(dialogs)
            Assert.Contains(Global.QuateTor.My.Resources.Language.JobForm_myJob_Aborted, messages)
            f.JobSaveEnabled = False
            f.Close()
        End Using
    End Sub

    ''' <summary>A run with a file list runs the job once per chosen file, with trigger "Datei" and the
    ''' file, folder, name and extension as parameters, and then ends the runner.</summary>
    <Fact>
    Public Sub FileListRunsOncePerFile()
        ' A GUID in the folder name gives each test run its own folder; it is deleted with its
        ' files at the end.
        Dim dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "qt-list-" & Guid.NewGuid().ToString("N")))
        ' Two files with different extensions, so each one's parameter 3 (name without extension,
        ' for example "a" for a.txt) can be told apart from its full path in parameter 1.
        Dim files = {"a.txt", "b.csv"}.Select(Function(n) Path.Combine(dir.FullName, n)).ToArray()
        For Each file In files
            IO.File.WriteAllText(file, "x")
        Next
        Dim dialogs As New List(Of String)
        ' d1 answers message boxes with No and leaves the file dialog to d2, which types both
        ' paths quoted; End Using disposes both timers.
        Using d1 = AnswerDialogs(dialogs), d2 = AnswerFileDialog(files)
            Dim f = NewJobForm()
            CObj(AddStep(f, SetVariable).ActionInstance).Name = "%A%"
            Dim runs = 0
            AddHandler f.JobEnd, Sub() runs += 1
            NewRun(f, JobRunner.JobRunType.Filelist).Run()
            ' The runner is set back to Nothing only when the whole list is done, so this waits
            ' for the last file's run and not the first one.
            Assert.True(WaitFor(Function() f.JobRunner Is Nothing))
            Assert.Equal(2, runs)
            Dim log = LogLines(f)
            ' The counter line for the second of two files shows that the list ran to its end.
            Assert.Contains(log, Function(l) l.Contains("Datei 2 / 2"))
            For Each file In files
                ' EndsWith is used because a log line can carry text before the parameter.
                Assert.Contains(log, Function(l) l.EndsWith("Parameter 1: " & file))
                Assert.Contains(log, Function(l) l.EndsWith("Parameter 3: " & Path.GetFileNameWithoutExtension(file)))
            Next
            Assert.Contains(log, Function(l) l.EndsWith("Trigger: Datei"))
            f.JobSaveEnabled = False
            f.Close()
        End Using
        dir.Delete(True)
    End Sub

    ''' <summary>A run with manual parameters opens the parameter dialog with the saved trigger and
    ''' parameters; a value added in its tree and the edited trigger go to the run and are kept in
    ''' the job's options.</summary>
    <Fact>
    Public Sub ManualParametersFromTheDialogReachTheRun()
        ' No AnswerDialogs here: the timer below answers both the other modal dialog and the
        ' parameter dialog.
        Dim f = NewJobForm()
        CObj(AddStep(f, SetVariable).ActionInstance).Name = "%A%"
        ' The saved trigger and single parameter are what the dialog must show at first; the
        ' asserts inside the tick check both.
        f.Job.SaveOptions.ManualTrigger = "T0"
        f.Job.SaveOptions.ManualParameter.Add("a")
        Dim nags = 0
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               ' Any modal form other than ParameterForm is answered No and
                               ' counted; exactly one such dialog is expected.
                               Dim nag = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Modal AndAlso TypeOf x IsNot ParameterForm)
                               If nag IsNot Nothing Then
                                   nags += 1
                                   nag.DialogResult = DialogResult.No
                               End If
                               Dim dlg = Application.OpenForms.OfType(Of ParameterForm)().FirstOrDefault()
                               ' The tick waits until the dialog is shown. Once the handler has
                               ' set the trigger to T1, later ticks return here, so the edits
                               ' happen only once.
                               If dlg Is Nothing OrElse Not dlg.Visible OrElse dlg.Trigger = "T1" Then Return
                               Dim ptree = Field(Of ParameterTree)(dlg, "ParameterTree1")
                               Dim tree = Field(Of AdvTree)(ptree, "atParameter")
                               ' Cell 3 of the root's first child holds the value loaded from the
                               ' saved "a".
                               Assert.Equal("a", tree.Nodes(0).Nodes(0).Cells(3).Text)
                               ' The root is selected so the new-value command adds its value as
                               ' the root's second child.
                               tree.SelectedNode = tree.Nodes(0)
                               Invoke(ptree, "tsmNewValue_Click", ptree, EventArgs.Empty)
                               tree.EditCell(tree.Nodes(0).Nodes(1).Cells(3), eTreeAction.Mouse)
                               ' While a cell is being edited, the inline editor is the visible
                               ' TextBox among the tree's controls.
                               AllControls(tree).OfType(Of TextBox)().First(Function(x) x.Visible).Text = "b"
                               ' Ending the edit puts "b" into the node; the run's parameter 2 and
                               ' the saved options both need that value.
                               tree.EndCellEditing(False)
                               Assert.Equal("T0", dlg.Trigger)
                               dlg.Trigger = "T1"
                               ' The run button hands the edited trigger and parameters to the
                               ' run.
                               Invoke(dlg, "cmdRun_Click", dlg, EventArgs.Empty)
                           End Sub
        t.Start()
        NewRun(f, JobRunner.JobRunType.Manual).Run()
        Assert.True(WaitFor(Function() f.JobRunner Is Nothing))
        ' The timer is stopped only after the run has ended, because the dialog is answered inside
        ' its ticks.
        t.Stop()
        Assert.Equal(1, nags)
        Dim log = LogLines(f)
        Assert.Contains(log, Function(l) l.EndsWith("Trigger: T1"))
        Assert.Contains(log, Function(l) l.EndsWith("Parameter 2: b"))
        ' The run writes the dialog's values back to the job's options: the old "a", the added "b"
        ' and the new trigger.
        Assert.Equal({"a", "b"}, f.Job.SaveOptions.ManualParameter.Cast(Of String).ToArray())
        Assert.Equal("T1", f.Job.SaveOptions.ManualTrigger)
        f.JobSaveEnabled = False
        f.Close()
    End Sub

    ''' <summary>Clicks the cell of the step's node in the named column, as the mouse does.</summary>
    Friend Shared Sub ClickCell(f As JobForm, item As ActionItem, column As String)
        Dim tree = Field(Of AdvTree)(f, "atJob")
        ' The step's node is found by DataKey anywhere in the tree, including nested nodes.
        Dim node = AllNodes(tree.Nodes).First(Function(n) n.DataKey Is item)
        Dim cell = node.Cells(tree.Columns.IndexOf(column))
        ' The visible tree is scanned in 4-pixel steps for a point that lies in the cell, so the
        ' click event carries coordinates inside it, as a mouse click would.
        For y = 0 To tree.Height - 1 Step 4
            For x = 0 To tree.Width - 1 Step 4
                If tree.GetCellAt(x, y) Is cell Then
                    Invoke(f, "AtJob_NodeClick", tree, New TreeNodeMouseEventArgs(node, MouseButtons.Left, 1, x, y))
                    Return
                End If
            Next
        Next
        ' No sampled point hit the cell, so it isn't on screen, for example because the column is
        ' hidden.
        Throw New InvalidOperationException(column & " not shown")
    End Sub

End Class
