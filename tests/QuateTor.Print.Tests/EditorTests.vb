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

    Private Shared Function Member(f As Object, name As String) As Object
        Dim t = f.GetType()
        Dim fi = t.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        If fi IsNot Nothing Then Return fi.GetValue(f)
        Return t.GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(f)
    End Function

    Private Shared Function Invoke(f As Object, name As String, ParamArray args As Object()) As Object
        Return f.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, args)
    End Function

    ''' <summary>Selects a heading node and runs the context menu's New; returns the new item.</summary>
    Private Shared Function NewItem(form As AdminForm, heading As String) As Object
        Dim tree = DirectCast(Member(form, "atSources"), AdvTree)
        tree.SelectedNode = DirectCast(Member(form, heading), Node)
        Invoke(form, "tsmContextNew_Click", form, EventArgs.Empty)
        Return tree.SelectedNode.Tag
    End Function

    <Fact>
    Public Sub EditorOpensEditsAndSavesAConfiguration()
        Dim dir = Path.Combine(Path.GetTempPath(), "prt-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Environment.CurrentDirectory = dir   ' the test runner's arguments are no file to open here
        Dim file = Path.Combine(dir, "rules.prtcfg")
        Assert.True(New PrintConfiguration().Save(file))

        Using form As New AdminForm
            form.Show()
            Application.DoEvents()
            Invoke(form, "LoadPrintConfiguration", file)
            Assert.Contains("rules.prtcfg", form.Text)

            Dim a4 = DirectCast(NewItem(form, "nodeInputFormats"), InputFormat)
            a4.Name = "A4" : a4.MinWidth = 200 : a4.MaxWidth = 220 : a4.MinHeight = 287 : a4.MaxHeight = 307
            Dim small = DirectCast(NewItem(form, "nodeOutputFormats"), OutputFormat)
            Dim grid = DirectCast(Member(form, "OutputFormatConfiguration1"), OutputFormatConfiguration)
            Assert.Same(small, grid.SelectedObject)
            small.Name = "Small" : small.Printer = "Office" : small.PaperSizeName = "US Letter"
            Dim og = DirectCast(NewItem(form, "nodeOutputGroups"), OutputGroup)
            og.Name = "Default"
            og.Assignments(0).OutputFormat = small
            Dim staff = DirectCast(NewItem(form, "nodeGroups"), Group)
            staff.Name = "Staff" : staff.StandardOutputGroupName = "Default"
            Dim user = DirectCast(NewItem(form, "nodeUsers"), User)
            user.Name = "tester" : user.GroupName = "Staff"
            Assert.EndsWith("*]", form.Text)

            Invoke(form, "SavePrintConfiguration", False, False)
            Assert.EndsWith(".prtcfg]", form.Text)
            form.Close()
        End Using

        Dim saved As New PrintConfiguration
        Assert.True(saved.Load(file))
        Assert.Equal("Office", saved.OutputFormats.Single().Printer)
        Assert.Equal("US Letter", saved.OutputFormats.Single().PaperSizeName)
        Assert.Equal("Small", saved.OutputGroups.Single().Assignments.Single(Function(a) a.InputFormat.Name = "A4").OutputFormatName)
        Assert.Equal("Default", saved.Groups.Single().StandardOutputGroupName)
        Assert.Equal("Staff", saved.Users.Single(Function(u) u.Name = "tester").GroupName)
    End Sub

    ''' <summary>Tools - Options: the chosen language goes to the options that AdminForm saves.</summary>
    <Fact>
    Public Sub OptionsFormSetsTheLanguage()
        Options.Environment.General.Language = ""
        Using dlg As New OptionsForm
            ' closes the restart notice the OK button shows
            Dim closer As New Timer With {.Interval = 200, .Enabled = True}
            AddHandler closer.Tick, Sub()
                                        For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x IsNot dlg).ToList()
                                            f.Close()
                                        Next
                                    End Sub
            AddHandler dlg.Shown, Sub()
                                      Dim combo = DirectCast(Member(dlg, "cboLanguage"), ComboBox)
                                      combo.SelectedIndex = combo.Items.Count - 1
                                      DirectCast(Member(dlg, "cmdOK"), Button).PerformClick()
                                  End Sub
            Assert.Equal(DialogResult.OK, dlg.ShowDialog())
            closer.Dispose()
        End Using
        Assert.Equal("en-US", Options.Environment.General.Language)
    End Sub

End Class
