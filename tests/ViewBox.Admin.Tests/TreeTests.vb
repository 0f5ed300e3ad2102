Imports DevComponents.AdvTree
Imports Xunit
Imports ViewBox

''' <summary>The tree of classes, datasources, actions, icons, users and groups: new, edit, delete and copy.</summary>
Public Class TreeTests

    ''' <summary>New icon, action, group and user from the context menu; an icon, action, group or datasource
    ''' that a class uses is not deleted, a user is; Save writes it all.</summary>
    <Fact>
    Public Sub NewAndDeleteWithUsedInChecks()
        ' Each modal window the timer sees adds "title: text" here; the list is cleared before the
        ' delete loop so that only the five delete messages reach the check on their openings.
        Dim seen As New List(Of String)
        ' The handler answers only a SelectionTreeForm, by picking the node "Neue Aktion" and
        ' clicking OK; for every other modal window it returns False, so Answer closes it with the
        ' default Yes.
        Dim t = Answer(seen, Function(d, text)
                                 If TypeOf d IsNot Global.ViewBox.Admin.SelectionTreeForm Then Return False
                                 Dim tree = Field(Of AdvTree)(d, "atSelection")
                                 ' Single throws unless exactly one node in the selection tree has
                                 ' this text, so the action made by the New loop must be the only
                                 ' one of that name.
                                 tree.SelectedNode = tree.Nodes.Cast(Of Node).Single(Function(n) n.Text = "Neue Aktion")
                                 Field(Of Button)(d, "OK_Button").PerformClick()
                                 Return True
                             End Function)
        Try
            Using form = Open()
                ' Each New adds a node under the selected root and selects it, so after the loop
                ' the node made under the last root, nodeUsers, is the selected one.
                For Each root In {"nodeIcons", "nodeActions", "nodeGroups", "nodeUsers"}
                    Tree(form).SelectedNode = Field(Of Node)(form, root)
                    Invoke(form, "tsmContextNew_Click", Nothing, EventArgs.Empty)
                Next
                Assert.Equal("Neuer Benutzer", Tree(form).SelectedNode.Text)
                ' Selecting the class shows it in PropertyGrid1; SetProperty writes Icon by name
                ' and raises PropertyValueChanged as a user's edit would, so Parts now uses the
                ' new icon.
                [Select](form, "Klassen", "Parts")
                SetProperty(Field(Of PropertyGrid)(form, "PropertyGrid1"), "Icon", "Neues Symbol")
                Assert.Equal("Neues Symbol", ClassList.GetClassByName("Parts").Icon)
                [Select](form, "Klassen", "Parts", "Ansicht", "Klassenbereich", "Aktionen")
                Dim actions = Field(Of Control)(form, "ActionsConfiguration1")
                ' New here adds a row to dgvActions and opens the selection tree, which the
                ' handler answers with the new action.
                Invoke(actions, "tsmContextNew_Click", Nothing, EventArgs.Empty)
                Dim grid = Field(Of DataGridView)(actions, "dgvActions")
                ' Ticking the column named after the new group assigns that group to the action
                ' item; Single on ActionsClassArea then requires that exactly one item was added.
                grid.Rows(0).Cells("Neue Gruppe").Value = True
                Dim item = ClassList.GetClassByName("Parts").ActionsClassArea.Single()
                Assert.Equal({"Neue Gruppe"}, item.Groups.Select(Function(g) g.Name))

                seen.Clear()
                ' The first four entries are used by Parts, through its icon, its action item,
                ' that item's group and its datasource, so each delete is expected to be refused;
                ' the user is used by no class and is deleted.
                For Each path In {"Symbole/Neues Symbol", "Aktionen/Neue Aktion", "Benutzer und Gruppen/Gruppen/Neue Gruppe", "Datenquellen/Local", "Benutzer und Gruppen/Benutzer/Neuer Benutzer"}
                    [Select](form, path.Split("/"c))
                    Invoke(form, "tsmContextDelete_Click", Nothing, EventArgs.Empty)
                Next
                ' Split(":")(1) takes the message text after the window title up to the next
                ' colon, and its first 10 characters tell which message came; Substring throws if
                ' a text is shorter.
                Assert.Equal({"Das Symbol", "Die Aktion", "Die Gruppe", "Die Datenq", "Benutzer l"}, seen.Select(Function(s) s.Split(":"c)(1).Trim().Substring(0, 10)))
                Assert.True(CBool(Invoke(form, "Save")))
            End Using
            ' Read after the form is disposed: the stored XML of Parts still holds the Guid of the
            ' action whose delete was refused.
            Dim xml = CStr(ViewBoxDb.Rows("SELECT Data FROM ViewBox_Classes WHERE Name='Parts'").Rows(0)(0))
            Assert.Contains(ActionList.List.Single(Function(a) a.Name = "Neue Aktion").Guid, xml)
            Assert.Equal(1, ViewBoxDb.Rows("SELECT * FROM ViewBox_Icons WHERE Name='Neues Symbol'").Rows.Count)
            Assert.Equal(0, ViewBoxDb.Rows("SELECT * FROM ViewBox_Users").Rows.Count)
        Finally
            ' Stopping the timer first keeps its handler from answering windows of later tests;
            ' the resets below undo this test's changes to the saved row of Parts.
            t.Stop()
            ClassList.GetClassByName("Parts").IconGuid = ""
            ClassList.GetClassByName("Parts").ActionsClassArea.Clear()
            ClassList.SaveToDb(ClassList.GetClassByName("Parts"))
        End Try
    End Sub

    ''' <summary>A copy of a class is a new class with the same view; without a full licence a third class
    ''' is refused, copied or new; the copy is deleted again.</summary>
    <Fact>
    Public Sub CopyUpToTheLicenceLimitAndDelete()
        Dim seen As New List(Of String)
        ' A handler that always returns False records every modal window and answers it Yes.
        Dim t = Answer(seen, Function(d, text) False)
        Try
            Using form = Open()
                [Select](form, "Klassen", "Parts")
                ' Copy selects the new class, named after its source with a suffix, and its
                ' datasource still reads the view vParts.
                Invoke(form, "tsmContextCopy_Click", Nothing, EventArgs.Empty)
                Assert.Equal("Parts - Kopie von", Tree(form).SelectedNode.Text)
                Assert.Equal("vParts", CType(Tree(form).SelectedNode.Tag, [Class]).Datasource.ViewRead)
                ' The second copy and the New under the class root would each make a third class,
                ' so both are refused and give the two messages counted below.
                Invoke(form, "tsmContextCopy_Click", Nothing, EventArgs.Empty)
                Tree(form).SelectedNode = Field(Of Node)(form, "nodeClasses")
                Invoke(form, "tsmContextNew_Click", Nothing, EventArgs.Empty)
                Assert.Equal(2, seen.Count)
                ' Trim drops trailing blanks left by joining label texts and string fields into
                ' one message.
                Assert.All(seen, Sub(s) Assert.EndsWith("Testlizenz: höchstens 2 Klassen.", s.Trim()))
                Assert.True(CBool(Invoke(form, "Save")))
                ' Two rows are expected: Parts and the single copy.
                Assert.Equal(2, ViewBoxDb.Rows("SELECT * FROM ViewBox_Classes").Rows.Count)
                [Select](form, "Klassen", "Parts - Kopie von")
                Invoke(form, "tsmContextDelete_Click", Nothing, EventArgs.Empty)
                Assert.True(CBool(Invoke(form, "Save")))
            End Using
            Assert.Equal({"Parts"}, ViewBoxDb.Rows("SELECT Name FROM ViewBox_Classes").Rows.Cast(Of DataRow).Select(Function(r) r(0)))
        Finally
            t.Stop()
        End Try
    End Sub

    ''' <summary>An action kept in a folder shows in the tree under its folder nodes.</summary>
    <Fact>
    Public Sub ActionsShownInTheirFolders()
        ViewBoxDb.Init()
        Dim act = ActionList.NewAction()
        ' Folder is a backslash-separated path; each part becomes a folder node, so the action is
        ' found as Aktionen, Werkzeuge, Ausgabe, Export.
        act.Name = "Export" : act.Folder = "Werkzeuge\Ausgabe"
        ActionList.SaveToDb(act)
        Try
            Using form = Open()
                Dim node = [Select](form, "Aktionen", "Werkzeuge", "Ausgabe", "Export")
                ' A folder node carries the string "Folder" as Tag, an action node the Action
                ' itself.
                Assert.Equal("Folder", node.Parent.Tag)
                Assert.Equal(act.Guid, CType(node.Tag, Global.ViewBox.Action).Guid)
            End Using
        Finally
            ' The entry deleted is the one found in ActionList.List by Guid.
            ActionList.DeleteFromDb(ActionList.List.Single(Function(a) a.Guid = act.Guid))
        End Try
    End Sub

    ''' <summary>A datasource made by Neu shows its server and database in the grid at once; typed in there,
    ''' they are saved.</summary>
    <Fact>
    Public Sub NewDatasourceGetsServerAndDatabase()
        Using form = Open()
            ' New with the datasource root selected creates a DatabaseSql and selects its node, so
            ' its Tag is read right after.
            Tree(form).SelectedNode = Field(Of Node)(form, "nodeDatasources")
            Invoke(form, "tsmContextNew_Click", Nothing, EventArgs.Empty)
            Dim ds = CType(Tree(form).SelectedNode.Tag, DatabaseSql)
            Try
                Dim grid = Field(Of PropertyGrid)(form, "PropertyGrid1")
                SetProperty(grid, "Server", ViewBoxSettings.Server)
                SetProperty(grid, "Database", "Other")
                Assert.True(CBool(Invoke(form, "Save")))
                ' The Data column holds the datasource as markup; ">Other<" shows the typed
                ' database name was saved, and Single requires one row with this datasource's
                ' name.
                Assert.Contains(">Other<", ViewBoxDb.Rows("SELECT Name, Data FROM ViewBox_Datasources").Rows.Cast(Of DataRow).Single(Function(r) CStr(r(0)) = ds.Name)(1).ToString())
            Finally
                DatasourceList.DeleteFromDb(ds)
            End Try
        End Using
    End Sub

    ''' <summary>A datasource's password typed in the grid and saved is the datasource's password again
    ''' when the admin starts anew.</summary>
    <Fact>
    Public Sub DatasourcePasswordKeptOverARestart()
        Dim name As String
        Using form = Open()
            Tree(form).SelectedNode = Field(Of Node)(form, "nodeDatasources")
            Invoke(form, "tsmContextNew_Click", Nothing, EventArgs.Empty)
            ' The name is kept to find the same datasource in a newly opened form.
            name = CType(Tree(form).SelectedNode.Tag, DatabaseSql).Name
            SetProperty(Field(Of PropertyGrid)(form, "PropertyGrid1"), "Password", "Geheim")
            Assert.True(CBool(Invoke(form, "Save")))
        End Using
        ' A second form builds its tree again after Open calls ViewBoxDb.Init, so the password
        ' checked here is the one read back after Save.
        Using form = Open()
            Dim ds = CType([Select](form, "Datenquellen", name).Tag, DatabaseSql)
            Try
                Assert.Equal("Geheim", ds.Password)
            Finally
                DatasourceList.DeleteFromDb(ds)
            End Try
        End Using
    End Sub

End Class
