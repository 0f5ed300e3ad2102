Imports System.IO
Imports System.Reflection
Imports Xunit

''' <summary>
''' The admin tool's watchers, through its own menu handlers, from behind its licence check (which
''' needs a key or trial that the licence stand-in never grants): create, rename, save.
''' </summary>
Public Class AdminTests
    Implements IDisposable

    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "admin-tests-" & Guid.NewGuid().ToString("N"))

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(_dir, True)
        Catch
        End Try
    End Sub

    Private Shared Function Member(form As Object, name As String) As Object
        Dim flags = BindingFlags.NonPublic Or BindingFlags.Instance
        Dim p = form.GetType().GetProperty(name, flags)
        Return If(p IsNot Nothing, p.GetValue(form), form.GetType().GetField(name, flags).GetValue(form))
    End Function

    Private Shared Sub Run(form As Object, handler As String)
        form.GetType().GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {Nothing, EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub NewWatchersAreNumberedRenamedAndSaved()
        Dim file = Path.Combine(_dir, "watchers.xml")
        Using form As New Global.DirectoryWatcher.AdminForm()
            ' What AdminForm_Load does around its licence check: a new empty configuration, the title, the tree.
            form.GetType().GetField("_file", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(form, file)
            CType(Member(form, "_watcherServiceConfiguration"), Global.DirectoryWatcher.WatcherServiceConfiguration).Save(file)
            form.Text = $"Admin [{file}]"
            form.GetType().GetMethod("TreeShow", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, Nothing)

            Dim tree = CType(Member(form, "atSources"), DevComponents.AdvTree.AdvTree)
            Run(form, "tsmContextNew_Click")
            tree.SelectedNode = Nothing
            Run(form, "tsmContextNew_Click")
            Assert.Equal({"Neuer Dienst", "Neuer Dienst (1)"}, tree.Nodes.Cast(Of DevComponents.AdvTree.Node).Select(Function(n) n.Text))
            Assert.EndsWith("*]", form.Text)

            ' The second is selected: rename it in its name box.
            CType(Member(form, "txtName"), TextBox).Text = "Inbox"
            Assert.Equal("Inbox", tree.SelectedNode.Cells(0).Text)
            Run(form, "tsbSave_Click")
            Assert.EndsWith("]", form.Text)
            Assert.DoesNotContain("*]", form.Text)
        End Using

        Dim saved As New Global.DirectoryWatcher.WatcherServiceConfiguration
        saved.Load(file)
        Assert.Equal({"Inbox", "Neuer Dienst"}, saved.Services.Select(Function(s) s.Name))
    End Sub

End Class
