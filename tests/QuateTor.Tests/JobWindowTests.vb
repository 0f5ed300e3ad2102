Imports System.IO
Imports DevComponents.AdvTree
Imports Xunit

Public Class JobWindowTests

    Private Const SetVariable = "{E2154B8B-2549-4265-983C-70169E206BEF}"
    Private Const IfThenElse = "{D6E776B5-B162-47D4-8ECD-CAC609EB3DC0}"
    Private Const Statement = "{07A683C1-B731-46D2-8CA8-80947FCADED6}"

    ''' <summary>A job built in the editor is saved, opened again and run through the Run button's
    ''' runner; the licence nag is seen refusing, every step succeeds and the log file and the live
    ''' log show each step.</summary>
    <Fact>
    Public Sub BuiltJobIsSavedReopenedAndRunWithItsLog()
        Dim file = Path.Combine(Path.GetTempPath(), "qt-editor-" & Guid.NewGuid().ToString("N") & ".dpsjob")
        Dim dialogs As New List(Of String)
        Using AnswerDialogs(dialogs)
            Dim editor = NewJobForm()
            Dim a = AddStep(editor, SetVariable)
            CObj(a.ActionInstance).Name = "%A%"
            CObj(a.ActionInstance).Value = "Hello"
            Dim b = AddStep(editor, SetVariable)
            CObj(b.ActionInstance).Name = "%B%"
            CObj(b.ActionInstance).Value = "%A% World"
            editor.Job.JobFile = file
            Assert.Equal(JobForm.Save.Ok, editor.JobSave(False))
            editor.Close()

            Dim f = NewJobForm()
            Assert.True(f.JobLoad(file))
            Assert.Equal(2, Field(Of AdvTree)(f, "atJob").Nodes.Count)
            Dim ended = False
            AddHandler f.JobEnd, Sub() ended = True
            f.JobRunner = New JobRunner(JobRunner.JobRunType.Start, f.Job.SaveOptions)
            f.LogClear()
            f.JobRunner.Run()
            Assert.True(WaitFor(Function() ended))
            Assert.Contains(dialogs, Function(d) d.Contains("not licensed"))
            Assert.All(f.Job.ActionItems, Sub(i) Assert.True(i.Succeed, i.Message))
            Dim log = IO.File.ReadAllText(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SOLROTIA Software", "QuateTor", "Log", f.Job.LogFileId & ".dpslog"))
            Assert.Contains("Hello World", log)
            Assert.True(CInt(CObj(Field(Of Object)(f, "NlogViewer")).Count) > 0)
            f.Close()
        End Using
        IO.File.Delete(file)
    End Sub

    ''' <summary>An If/Then/Else step gets its True and False statements as children, a Select/Case step its
    ''' Case; an action dropped on a statement goes in as its first child.</summary>
    <Fact>
    Public Sub IfStepGetsStatementsAndTakesDroppedChild()
        Dim f = NewJobForm()
        Dim ifStep = AddStep(f, IfThenElse)
        Dim items = f.Job.ActionItems
        Assert.Equal(3, items.Count)
        Assert.All(items.Skip(1), Sub(s) Assert.Equal(ifStep.ID, s.Parent))
        Assert.Equal({"True", "False"}, items.Skip(1).Select(Function(s) CStr(CObj(s.ActionInstance).Wert)).ToArray())

        Dim tree = Field(Of AdvTree)(f, "atJob")
        Dim falseNode = AllNodes(tree.Nodes).First(Function(n) n.DataKey Is items(2))
        Dim catalogueNode = AllNodes(Field(Of AdvTree)(f, "atActions").Nodes).First(Function(n) TypeOf n.DataKey Is Action AndAlso CType(n.DataKey, Action).Guid = SetVariable)
        tree.DropNodes({catalogueNode}, falseNode, -1, False)
        Assert.Equal(4, items.Count)
        Assert.Equal(items(2).ID, items(3).Parent)
        Assert.Equal(SetVariable, items(3).Action.Guid)
        ' Select/Case gets its Case branch as child.
        Dim caseStep = AddStep(f, "{8E604B47-F479-47EF-80BE-92BBE0EDA7D9}")
        Assert.Equal("{C73B22D2-BCC7-4BEC-B0E9-B629CE5DC7BE}", items.Single(Function(s) s.Parent = caseStep.ID).Action.Guid)
        f.JobSaveEnabled = False
        f.Close()
    End Sub

    ''' <summary>Copy puts the selected steps on the clipboard as "QuateTor"; paste inserts them with new
    ''' IDs and the same shape; delete removes a step with its children.</summary>
    <Fact>
    Public Sub CopyPasteAndDeleteKeepTheTreeShape()
        Dim dialogs As New List(Of String)
        Using AnswerDialogs(dialogs, DialogResult.Yes)
            Dim f = NewJobForm()
            Dim ifStep = AddStep(f, IfThenElse)
            f.EditCopy()
            Assert.True(Clipboard.ContainsData("QuateTor"))
            Field(Of AdvTree)(f, "atJob").SelectedNodes.Clear()
            f.EditPaste()
            Dim items = f.Job.ActionItems
            Assert.Equal(6, items.Count)
            Dim pasted = items.Last(Function(i) i.Action.Guid = IfThenElse)
            Assert.NotEqual(ifStep.ID, pasted.ID)
            Assert.Equal(2, items.Where(Function(i) i.Parent = pasted.ID).Count())

            Field(Of AdvTree)(f, "atJob").SelectedNode = AllNodes(Field(Of AdvTree)(f, "atJob").Nodes).First(Function(n) n.DataKey Is ifStep)
            f.EditDelete()
            Assert.Equal(3, items.Count)
            Assert.DoesNotContain(items, Function(i) i.ID = ifStep.ID OrElse i.Parent = ifStep.ID)
            f.JobSaveEnabled = False
            f.Close()
        End Using
    End Sub

    ''' <summary>A child selected before its parent is copied once, so paste inserts each step once.</summary>
    <Fact>
    Public Sub CopyOfChildSelectedBeforeParentPastesEachStepOnce()
        Using AnswerDialogs(New List(Of String), DialogResult.Yes)
            Dim f = NewJobForm()
            Dim ifStep = AddStep(f, IfThenElse)
            Dim tree = Field(Of AdvTree)(f, "atJob")
            tree.SelectedNodes.Clear()
            tree.SelectedNodes.Add(AllNodes(tree.Nodes).First(Function(n) n.DataKey Is f.Job.ActionItems(1)))
            tree.SelectedNodes.Add(AllNodes(tree.Nodes).First(Function(n) n.DataKey Is ifStep))
            f.EditCopy()
            tree.SelectedNodes.Clear()
            f.EditPaste()
            Assert.Equal(6, f.Job.ActionItems.Count)
            f.JobSaveEnabled = False
            f.Close()
        End Using
    End Sub

    ''' <summary>A job file that does not parse is not reported as loaded.</summary>
    <Fact>
    Public Sub UnreadableJobFileIsNotLoaded()
        Dim file = Path.Combine(Path.GetTempPath(), "qt-broken-" & Guid.NewGuid().ToString("N") & ".dpsjob")
        IO.File.WriteAllText(file, "no job")
        Using AnswerDialogs(New List(Of String))
            Dim f = NewJobForm()
            Assert.False(f.JobLoad(file))
            f.Close()
        End Using
        IO.File.Delete(file)
    End Sub

    ''' <summary>Search selects the next step whose title matches, ignoring case unless asked.</summary>
    <Fact>
    Public Sub SearchSelectsMatchingStep()
        Dim dialogs As New List(Of String)
        Using AnswerDialogs(dialogs)
            Dim f = NewJobForm()
            AddStep(f, SetVariable)
            Dim greeting = AddStep(f, SetVariable)
            greeting.Title = "Greeting"
            Dim tree = Field(Of AdvTree)(f, "atJob")
            tree.SelectedNodes.Clear()
            f.JobSearch("greet", True)
            Assert.Null(tree.SelectedNode)
            f.JobSearch("greet", False)
            Assert.Same(greeting, tree.SelectedNode.DataKey)
            ' A step matching by title and description is left for the next match after both.
            greeting.Description = "Greeting"
            Dim later = AddStep(f, SetVariable)
            later.Title = "Greetings later"
            f.JobSearch()
            f.JobSearch()
            Assert.Same(later, tree.SelectedNode.DataKey)
            f.JobSaveEnabled = False
            f.Close()
        End Using
    End Sub

    ''' <summary>The filter box keeps the actions whose title matches and the categories above them.</summary>
    <Fact>
    Public Sub FilterBoxNarrowsTheCatalogue()
        Dim f = NewJobForm()
        Dim tree = Field(Of AdvTree)(f, "atActions")
        Dim all = AllNodes(tree.Nodes).Count()
        Dim title = CatalogueAction(SetVariable).Title
        Field(Of TextBox)(f, "txtFilterActions").Text = title
        Dim shown = AllNodes(tree.Nodes).Select(Function(n) CType(n.DataKey, Action)).ToList()
        Assert.True(shown.Count < all)
        Assert.Contains(shown, Function(a) a.Guid = SetVariable)
        Assert.All(shown.Where(Function(a) a.ActionType IsNot GetType(String)), Sub(a) Assert.Contains(title, a.Title & a.Description, StringComparison.OrdinalIgnoreCase))
        Assert.All(tree.Nodes.Cast(Of Node), Sub(n) Assert.True(n.HasChildNodes))
        f.Close()
    End Sub

    ''' <summary>Paste from file inserts a saved job's steps with their shape; the Enabled and Ignore
    ''' error check boxes write to the step (a disabled step greys its children); a step dragged to
    ''' the top moves there.</summary>
    <Fact>
    Public Sub PasteFromFileEnableIgnoreErrorAndMove()
        Dim file = Path.Combine(Path.GetTempPath(), "qt-paste-" & Guid.NewGuid().ToString("N") & ".dpsjob")
        Dim g = NewJobForm()
        AddStep(g, IfThenElse)
        g.Job.JobFile = file
        g.JobSave(False)
        g.Close()

        Dim f = NewJobForm()
        Dim a = AddStep(f, SetVariable)
        Dim b = AddStep(f, SetVariable)
        Dim tree = Field(Of AdvTree)(f, "atJob")
        tree.SelectedNodes.Clear()
        Using AnswerFileDialog(file)
            f.EditPasteFromFile()
        End Using
        Dim items = f.Job.ActionItems
        Assert.Equal(5, items.Count)
        Dim pasted = items.Single(Function(i) i.Action.Guid = IfThenElse)
        Assert.Equal(2, items.Where(Function(i) i.Parent = pasted.ID).Count())

        Dim node = Function(i As ActionItem) AllNodes(tree.Nodes).First(Function(n) n.DataKey Is i)
        Dim check = Sub(i As ActionItem, column As String) GetType(AdvTree).GetMethod("ToggleCheck", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(tree, {node(i).Cells(tree.Columns.IndexOf(column)), eTreeAction.Mouse})
        check(pasted, "colJobEnabled")
        Assert.False(pasted.Enabled)
        Assert.All(node(pasted).Nodes.Cast(Of Node), Sub(n) Assert.Same(node(pasted).Style, n.Style))
        check(b, "colJobIgnoreError")
        Assert.True(b.IgnoreError)

        tree.SelectedNode = node(b)
        tree.DropNodes({node(b)}, Nothing, -1, False)
        Assert.Same(b, items(0))
        Assert.Same(a, items(1))
        Assert.True(f.JobSaveEnabled)
        ' A read-only step leaves the cells of the steps after it enabled.
        check(a, "colJobReadOnlyForUser")
        f.RefreshJob()
        Assert.True(node(pasted).Cells(0).Enabled)
        f.JobSaveEnabled = False
        f.Close()
        IO.File.Delete(file)
    End Sub

End Class
