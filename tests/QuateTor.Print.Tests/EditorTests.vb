Imports System.IO
Imports System.Reflection
Imports DevComponents.AdvTree
Imports QuateTor.Print
Imports Xunit

''' <summary>
''' The editor as the user drives it: open a .prtcfg, add items with the tree's New command, edit
''' them, save; the saved file holds what was edited.
''' </summary>
Public Class EditorTests

    ''' <summary>
    ''' Looks for a field first, then a property, of any visibility. Designer controls are fields,
    ''' other members may be properties. A name that is neither makes GetValue fail on Nothing.
    ''' </summary>
    Private Shared Function Member(f As Object, name As String) As Object
        Dim t = f.GetType()
        Dim fi = t.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        If fi IsNot Nothing Then Return fi.GetValue(f)
        Return t.GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(f)
    End Function

    Private Shared Function Invoke(f As Object, name As String, ParamArray args As Object()) As Object
        ' Only non-public instance methods are searched, which covers the form's event handlers
        ' and load and save methods used below.
        Return f.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, args)
    End Function

    ''' <summary>Selects a heading node and runs the context menu's New; returns the new item.</summary>
    Private Shared Function NewItem(form As AdminForm, heading As String) As Object
        ' The selected heading node decides what kind of item New creates. New then selects the
        ' created node, whose Tag is the item itself.
        Dim tree = DirectCast(Member(form, "atSources"), AdvTree)
        tree.SelectedNode = DirectCast(Member(form, heading), Node)
        Invoke(form, "tsmContextNew_Click", form, EventArgs.Empty)
        Return tree.SelectedNode.Tag
    End Function

    ''' <summary>An empty configuration saved in a new folder, which becomes the current one.</summary>
    Private Shared Function EmptyConfiguration() As String
        ' A fresh folder per call, so tests never share a configuration file.
        Dim dir = Path.Combine(Path.GetTempPath(), "prt-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Environment.CurrentDirectory = dir   ' the test runner's arguments are no file to open here
        Dim file = Path.Combine(dir, "rules.prtcfg")
        ' An empty configuration is saved first, so LoadPrintConfiguration has a valid file to
        ' open.
        Assert.True(New PrintConfiguration().Save(file))
        Return file
    End Function

    ''' <summary>
    ''' Each item is linked to the next by name, as the user would type it: the user names the
    ''' group, the group names the output group.
    ''' </summary>
    <Fact>
    Public Sub EditorOpensEditsAndSavesAConfiguration()
        Dim file = EmptyConfiguration()

        Using form As New AdminForm
            ' Show plus DoEvents lets the form's load handlers run as they do on screen before the
            ' test calls into it.
            form.Show()
            Application.DoEvents()
            Invoke(form, "LoadPrintConfiguration", file)
            Assert.Contains("rules.prtcfg", form.Text)

            Dim a4 = DirectCast(NewItem(form, "nodeInputFormats"), InputFormat)
            a4.Name = "A4" : a4.MinWidth = 200 : a4.MaxWidth = 220 : a4.MinHeight = 287 : a4.MaxHeight = 307
            Dim small = DirectCast(NewItem(form, "nodeOutputFormats"), OutputFormat)
            Dim grid = DirectCast(Member(form, "OutputFormatConfiguration1"), OutputFormatConfiguration)
            ' Creating an item also shows it in the matching editor's property grid.
            Assert.Same(small, grid.SelectedObject)
            small.Name = "Small" : small.Printer = "Office" : small.PaperSizeName = "US Letter"
            Dim og = DirectCast(NewItem(form, "nodeOutputGroups"), OutputGroup)
            og.Name = "Default"
            ' A new output group starts with one assignment per input format. With only A4
            ' existing, index 0 is A4's, which the check below the Using block confirms.
            og.Assignments(0).OutputFormat = small
            Dim staff = DirectCast(NewItem(form, "nodeGroups"), Group)
            staff.Name = "Staff" : staff.StandardOutputGroupName = "Default"
            Dim user = DirectCast(NewItem(form, "nodeUsers"), User)
            user.Name = "tester" : user.GroupName = "Staff"
            ' A caption ending in "*]" marks unsaved edits; after saving it ends with the file
            ' name again.
            Assert.EndsWith("*]", form.Text)

            Invoke(form, "SavePrintConfiguration", False, False)
            Assert.EndsWith(".prtcfg]", form.Text)
            form.Close()
        End Using

        ' A new PrintConfiguration reads the file from disk, so the checks see what was saved, not
        ' the editor's objects.
        Dim saved As New PrintConfiguration
        Assert.True(saved.Load(file))
        Assert.Equal("Office", saved.OutputFormats.Single().Printer)
        Assert.Equal("US Letter", saved.OutputFormats.Single().PaperSizeName)
        ' The assignment stores the chosen output format's name, "Small", which Load turns back
        ' into OutputFormatName.
        Assert.Equal("Small", saved.OutputGroups.Single().Assignments.Single(Function(a) a.InputFormat.Name = "A4").OutputFormatName)
        Assert.Equal("Default", saved.Groups.Single().StandardOutputGroupName)
        Assert.Equal("Staff", saved.Users.Single(Function(u) u.Name = "tester").GroupName)
    End Sub

    ''' <summary>Picks an item of a combo column as the user does: the cell is made current, the
    ''' drop-down's entry chosen; the edit ends when another cell is made current or on save.</summary>
    Private Shared Sub Pick(editor As UserControl, column As String, row As Integer, text As String)
        Dim grid = DirectCast(Member(editor, "dgvAssignments"), DataGridView)
        ' Making the cell current and opening its editor gives the grid a live ComboBox to choose
        ' from.
        grid.CurrentCell = grid.Rows(row).Cells(column)
        grid.BeginEdit(True)
        Dim combo = DirectCast(grid.EditingControl, ComboBox)
        ' The entry is found by its display text; First throws when no entry shows that text. The
        ' choice is committed only later, when another cell becomes current or on save.
        combo.SelectedIndex = Enumerable.Range(0, combo.Items.Count).First(Function(i) combo.GetItemText(combo.Items(i)) = text)
    End Sub

    Private Shared Function Shown(editor As UserControl, column As String, row As Integer) As String
        ' FormattedValue is the text the grid displays, so this checks what the user sees rather
        ' than the bound object.
        Return CStr(DirectCast(Member(editor, "dgvAssignments"), DataGridView).Rows(row).Cells(column).FormattedValue)
    End Function

    ''' <summary>
    ''' An output group's input-to-output assignment and a group's alternative input format are
    ''' picked in their grids, saved, and shown again after the file is reopened.
    ''' </summary>
    <Fact>
    Public Sub FormatsPickedInTheAssignmentGridsComeBackAfterReopening()
        Dim file = EmptyConfiguration()

        Using form As New AdminForm
            form.Show()
            Application.DoEvents()
            Invoke(form, "LoadPrintConfiguration", file)
            Dim a4 = DirectCast(NewItem(form, "nodeInputFormats"), InputFormat)
            a4.Name = "A4"
            DirectCast(NewItem(form, "nodeInputFormats"), InputFormat).Name = "A3"
            Dim small = DirectCast(NewItem(form, "nodeOutputFormats"), OutputFormat)
            small.Name = "Small" : small.Printer = "Office"
            Dim og = DirectCast(NewItem(form, "nodeOutputGroups"), OutputGroup)
            og.Name = "Default"
            ' The assignment's index in the list is used as its grid row.
            Dim row = og.Assignments.FindIndex(Function(a) a.InputFormat Is a4)
            Pick(DirectCast(Member(form, "OutputGroupConfiguration1"), UserControl), "colOutputFormat", row, "Small")
            Dim staff = DirectCast(NewItem(form, "nodeGroups"), Group)
            staff.Name = "Staff" : staff.StandardOutputGroupName = "Default"
            Dim groupRow = staff.Assignments.FindIndex(Function(a) a.InputFormat Is a4)
            Pick(DirectCast(Member(form, "GroupConfiguration1"), UserControl), "colAlternativeInputFormat", groupRow, "A3")
            Invoke(form, "SavePrintConfiguration", False, False)
            ' After saving, the pending pick has been committed: the assignment now refers to the
            ' very same OutputFormat object.
            Assert.Same(small, og.Assignments(row).OutputFormat)
            form.Close()
        End Using

        Using form As New AdminForm
            form.Show()
            Application.DoEvents()
            Invoke(form, "LoadPrintConfiguration", file)
            Dim tree = DirectCast(Member(form, "atSources"), AdvTree)
            ' Selecting the only child of the heading loads that output group into its editor, as
            ' a click would.
            tree.SelectedNode = DirectCast(Member(form, "nodeOutputGroups"), Node).Nodes.Cast(Of Node).Single()
            Dim og = DirectCast(tree.SelectedNode.Tag, OutputGroup)
            Dim outputGroupEditor = DirectCast(Member(form, "OutputGroupConfiguration1"), UserControl)
            ' After reopening, the objects are new, so the row is found by name instead of by
            ' reference.
            Dim smallRow = og.Assignments.FindIndex(Function(a) a.InputFormatName = "A4")
            Assert.Equal("Small", Shown(outputGroupEditor, "colOutputFormat", smallRow))
            ' the cell is entered and left without a pick: it keeps its format
            Dim grid = DirectCast(Member(outputGroupEditor, "dgvAssignments"), DataGridView)
            ' Entering the combo cell and leaving it without choosing must not clear the committed
            ' format.
            grid.CurrentCell = grid.Rows(smallRow).Cells("colOutputFormat")
            grid.CurrentCell = grid.Rows(smallRow).Cells("colInputFormat")
            Assert.Equal("Small", og.Assignments(smallRow).OutputFormatName)
            tree.SelectedNode = DirectCast(Member(form, "nodeGroups"), Node).Nodes.Cast(Of Node).Single()
            Dim staff = DirectCast(tree.SelectedNode.Tag, Group)
            Dim groupEditor = DirectCast(Member(form, "GroupConfiguration1"), UserControl)
            Assert.Equal("A3", Shown(groupEditor, "colAlternativeInputFormat", staff.Assignments.FindIndex(Function(a) a.InputFormatName = "A4")))
            form.Close()
        End Using
    End Sub

    ''' <summary>
    ''' An item renamed in the property grid to the name of another item: the message is shown and
    ''' the item keeps its previous name, in the grid, the tree and the saved file.
    ''' </summary>
    <Fact>
    Public Sub RenamingToAnExistingNameIsRefusedAndTheOldNameStays()
        Dim file = EmptyConfiguration()

        Dim notices As New List(Of String)
        Using form As New AdminForm
            form.Show()
            Application.DoEvents()
            Invoke(form, "LoadPrintConfiguration", file)
            DirectCast(NewItem(form, "nodeOutputGroups"), OutputGroup).Name = "Default"
            Dim og = DirectCast(NewItem(form, "nodeOutputGroups"), OutputGroup)
            Dim editor = DirectCast(Member(form, "OutputGroupConfiguration1"), UserControl)
            Dim grid = DirectCast(Member(editor, "SolrotiaPropertyGrid1"), PropertyGrid)
            ' closes the notice that a refused name shows
            Dim closer As New Timer With {.Interval = 200, .Enabled = True}
            AddHandler closer.Tick, Sub()
                                        For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x IsNot form).ToList()
                                            notices.Add(f.Text)
                                            f.Close()
                                        Next
                                    End Sub
            TypeInto(grid, "Name", "Office")
            Assert.Equal("Office", og.Name)
            Assert.Empty(notices)
            ' "default" differs from the existing "Default" only in case and is still refused, so
            ' the name check ignores case.
            TypeInto(grid, "Name", "default")
            closer.Dispose()
            Assert.Single(notices)
            Assert.Equal("Office", og.Name)
            ' The tree node keeps the old name too, not only the object.
            Assert.Equal("Office", DirectCast(Member(form, "atSources"), AdvTree).SelectedNode.Text)
            Invoke(form, "SavePrintConfiguration", False, False)
            form.Close()
        End Using
        Dim saved As New PrintConfiguration
        Assert.True(saved.Load(file))
        ' Both output groups are saved, the refused rename leaving "Office" in place.
        Assert.Equal({"Default", "Office"}, saved.OutputGroups.Select(Function(g) g.Name).ToArray())
    End Sub

    ''' <summary>
    ''' Closing with unsaved edits, answered Yes while a required value is empty: the notice is
    ''' shown and the editor stays open with its edits.
    ''' </summary>
    <Fact>
    Public Sub ClosingWithARequiredValueEmptyKeepsTheEditorOpen()
        Dim file = EmptyConfiguration()
        ' The timer reads answer on each tick, so changing it later changes which button the next
        ' first notice gets.
        Dim answer = "Yes", notices As New List(Of String)
        Using form As New AdminForm
            form.Show()
            Application.DoEvents()
            Invoke(form, "LoadPrintConfiguration", file)
            ' The new user is left with its required value empty, so saving while closing is
            ' refused.
            NewItem(form, "nodeUsers")
            ' answers the save question and closes the notice that follows it
            Dim closer As New Timer With {.Interval = 200, .Enabled = True}
            AddHandler closer.Tick, Sub()
                                        For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x IsNot form).ToList()
                                            notices.Add(f.Text)
                                            Dim button = f.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = answer)
                                            ' Only the first notice of a round is answered with a
                                            ' button; any later notice is just closed. The & of a
                                            ' mnemonic is removed before the button text is
                                            ' compared.
                                            If notices.Count = 1 AndAlso button IsNot Nothing Then button.PerformClick() Else f.Close()
                                        Next
                                    End Sub
            form.Close()
            ' Two notices appear: the save question, then the notice about the empty value, after
            ' which the close is called off.
            Assert.Equal(2, notices.Count)
            Assert.False(form.IsDisposed)
            Assert.EndsWith("*]", form.Text)
            notices.Clear()
            ' Answering No closes the form without saving, which ends the Using block normally.
            answer = "No"
            form.Close()
            closer.Dispose()
        End Using
    End Sub

    ''' <summary>Selects a property's row in the grid, types the text and presses Enter.</summary>
    Private Shared Sub TypeInto(grid As PropertyGrid, propertyName As String, text As String)
        ' Climbs to the grid's root, then flattens one level of categories, so a property is found
        ' whether or not the grid groups by category.
        Dim root = grid.SelectedGridItem
        While root.Parent IsNot Nothing : root = root.Parent : End While
        Dim items = root.GridItems.Cast(Of GridItem).SelectMany(Function(c) If(c.GridItemType = GridItemType.Category, c.GridItems.Cast(Of GridItem), {c}))
        items.Single(Function(i) i.PropertyDescriptor.Name = propertyName).Select()
        Application.DoEvents()
        ' The grid's own text box is reached through the private fields of the PropertyGrid
        ' implementation in use, so the value goes through the grid's editing path instead of
        ' being set on the object.
        Dim view = DirectCast(GetType(PropertyGrid).GetField("property_grid_view", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(grid), Control)
        Dim box = view.GetType().GetField("grid_textbox", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(view)
        ' DeclaredOnly takes the Text property declared on the box's own type.
        box.GetType().GetProperty("Text", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.DeclaredOnly).SetValue(box, text)
        ' Enter commits the text as a keystroke would, so the grid's checks, such as the
        ' duplicate-name notice, run.
        view.GetType().GetMethod("ProcessDialogKey", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(view, {Keys.Enter})
        Application.DoEvents()
    End Sub

    ''' <summary>Tools - Options: the chosen language goes to the options that AdminForm saves.</summary>
    <Fact>
    Public Sub OptionsFormSetsTheLanguage()
        ' Cleared first, so the asserted value can only come from the dialog.
        Options.Environment.General.Language = ""
        Using dlg As New OptionsForm
            ' closes the restart notice the OK button shows
            Dim closer As New Timer With {.Interval = 200, .Enabled = True}
            AddHandler closer.Tick, Sub()
                                        ' Closes any form other than the dialog, which here is the
                                        ' restart notice that OK brings up.
                                        For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x IsNot dlg).ToList()
                                            f.Close()
                                        Next
                                    End Sub
            ' The choice is made in Shown because ShowDialog blocks until the dialog closes.
            AddHandler dlg.Shown, Sub()
                                      Dim combo = DirectCast(Member(dlg, "cboLanguage"), ComboBox)
                                      ' The last language entry is the one that is expected to
                                      ' store "en-US", as the assertion below checks.
                                      combo.SelectedIndex = combo.Items.Count - 1
                                      DirectCast(Member(dlg, "cmdOK"), Button).PerformClick()
                                  End Sub
            Assert.Equal(DialogResult.OK, dlg.ShowDialog())
            closer.Dispose()
        End Using
        Assert.Equal("en-US", Options.Environment.General.Language)
    End Sub

End Class
