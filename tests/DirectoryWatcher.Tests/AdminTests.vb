Imports System.IO
Imports System.Reflection
Imports Xunit

''' <summary>
''' The admin tool's watchers, through its own menu handlers, from behind its licence check (which
''' needs a key or trial that the licence stand-in never grants): create, rename, save.
''' </summary>
Public Class AdminTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own uniquely named temp
    ''' folder.
    ''' </summary>
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "admin-tests-" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' xUnit calls this after each test; the empty Catch ignores any error, such as a folder that
    ''' was never created.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(_dir, True)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Reads a non-public instance member by name, trying a property first and then a field; a name
    ''' that is neither ends in a NullReferenceException.
    ''' </summary>
    Private Shared Function Member(form As Object, name As String) As Object
        Dim flags = BindingFlags.NonPublic Or BindingFlags.Instance
        Dim p = form.GetType().GetProperty(name, flags)
        Return If(p IsNot Nothing, p.GetValue(form), form.GetType().GetField(name, flags).GetValue(form))
    End Function

    ''' <summary>
    ''' Calls a non-public handler as a click would, with a Nothing sender and EventArgs.Empty; an
    ''' exception thrown inside reaches the test wrapped in a TargetInvocationException.
    ''' </summary>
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
            ' Both watchers sit at the top level of the tree; the second gets " (1)" because the
            ' default name is already taken, and the trailing "*]" marks unsaved changes in the
            ' title.
            Assert.Equal({"Neuer Dienst", "Neuer Dienst (1)"}, tree.Nodes.Cast(Of DevComponents.AdvTree.Node).Select(Function(n) n.Text))
            Assert.EndsWith("*]", form.Text)

            ' The second is selected: rename it in its name box.
            CType(Member(form, "txtName"), TextBox).Text = "Inbox"
            ' Only the text box is set, so the name box must pass its text on to the selected node
            ' without any further step.
            Assert.Equal("Inbox", tree.SelectedNode.Cells(0).Text)
            Run(form, "tsbSave_Click")
            ' After saving, the title still ends in "]" but no longer carries the unsaved-changes
            ' asterisk.
            Assert.EndsWith("]", form.Text)
            Assert.DoesNotContain("*]", form.Text)
        End Using

        Dim saved As New Global.DirectoryWatcher.WatcherServiceConfiguration
        saved.Load(file)
        ' The renamed watcher comes first in the saved file, so the file is not in creation order.
        Assert.Equal({"Inbox", "Neuer Dienst"}, saved.Services.Select(Function(s) s.Name))
    End Sub

    ''' <summary>
    ''' List properties of three element kinds (strings, objects, an enum); Unset is left Nothing to
    ''' check that a list never set comes back as Nothing.
    ''' </summary>
    Public Class WithLists
        Public Property Filters As List(Of String)
        Public Property Services As List(Of Global.DirectoryWatcher.WatcherService)
        Public Property Unset As List(Of String)
        Public Property Notify As List(Of IO.NotifyFilters)
    End Class

    <Fact>
    Public Sub ListPropertiesAreReadBackAsSaved()
        ' XmlUtils is not public, so it is found by name in the assembly that holds
        ' WatcherService, and its Shared non-public methods are called through reflection.
        Dim utils = GetType(Global.DirectoryWatcher.WatcherService).Assembly.GetType("DirectoryWatcher.XmlUtils")
        Dim flags = BindingFlags.NonPublic Or BindingFlags.Static
        Dim saved As New WithLists With {.Filters = New List(Of String) From {"*.pdf", "*.dxf"}, .Services = New List(Of Global.DirectoryWatcher.WatcherService) From {New Global.DirectoryWatcher.WatcherService With {.Name = "Inbox"}},
            .Notify = New List(Of IO.NotifyFilters) From {IO.NotifyFilters.FileName, IO.NotifyFilters.LastWrite}}
        Dim doc As New Xml.XmlDocument
        Dim record = doc.CreateElement("WatcherService")
        utils.GetMethod("PropertiesFromItemInstaceToXml", flags).Invoke(Nothing, {saved, doc, record})
        Dim read As New WithLists
        utils.GetMethod("XmlToPropertiesFromItemInstace", flags).Invoke(Nothing, {read, record, "1"})
        Assert.Equal(saved.Filters, read.Filters)
        Assert.Equal({"Inbox"}, read.Services.Select(Function(s) s.Name))
        ' Nothing was saved for Unset, and it must stay Nothing after reading rather than become
        ' an empty list.
        Assert.Null(read.Unset)
        Assert.Equal(saved.Notify, read.Notify)
    End Sub

End Class
