Imports Xunit
Imports ViewBox

''' <summary>The editors of the admin's right side: property grid lists, columns, actions, members,
''' icon sizes, structured classes.</summary>
Public Class EditorTests

    ''' <summary>The grid's drop-downs list the datasource's views and the view's fields, the icons and
    ''' the actions; a pick lands in the object.</summary>
    <Fact>
    Public Sub PropertyGridListsViewsFieldsIconsAndActions()
        ViewBoxDb.Init()
        ' The icon and the action are stored in the database so the grid's drop-downs can list
        ' them; Finally deletes both again.
        Dim ico = IconList.NewIcon() : ico.Name = "Zahnrad" : ico.Icon = New Bitmap(16, 16) : IconList.SaveToDb(ico)
        Dim act = ActionList.NewAction() : act.Name = "Öffnen" : ActionList.SaveToDb(act)
        ' Dialogs that open during the test are answered No; the timer is stopped in Finally so it
        ' can't outlive the test.
        Dim t = Answer(New List(Of String), Function(d, text) False, DialogResult.No)
        Try
            Using form = Open()
                Dim grid = Field(Of PropertyGrid)(form, "PropertyGrid1")
                Dim cls = ClassList.GetClassByName("Parts")
                ' Select walks node texts from the root, so this reaches the datasource node under
                ' the class.
                [Select](form, "Klassen", "Parts", "Datenquelle")
                ' Pick chooses the view in the drop-down and returns its list; the next assert
                ' checks that the pick reached the class's datasource.
                Assert.Contains("vParts", DropDown.Pick(grid, "ViewWrite", "vParts").Items)
                Assert.Equal("vParts", cls.Datasource.ViewWrite)
                ' The preview list must be exactly the view's fields, in this order.
                Assert.Equal({"DPSGUID", "Name", "Material", "Weight"}, DropDown.Pick(grid, "Preview", "Name").Items)
                Assert.Equal("Name", cls.Datasource.Preview)
                ' Back on the class node, the Icon property appears in the grid.
                [Select](form, "Klassen", "Parts")
                Assert.Contains("Zahnrad", DropDown.Pick(grid, "Icon", "Zahnrad").Items)
                ' The icon is kept on the class by its Guid, not by its name.
                Assert.Equal(ico.Guid, cls.IconGuid)
                [Select](form, "Klassen", "Parts", "Ansicht", "Klassenbereich")
                Dim pd = GridItem(grid, "DoubleclickActionName").PropertyDescriptor
                ' The DropDown object serves as the converter's context, carrying the shown object
                ' and the property, so the standard values can be read without opening the list.
                Assert.Contains("Öffnen", pd.Converter.GetStandardValues(New DropDown With {.Instance = grid.SelectedObject, .PropertyDescriptor = pd}).Cast(Of String))
                SetProperty(grid, "DoubleclickActionName", "Öffnen")
                ' Setting the action's name stores the action on the class, checked by its Guid.
                Assert.Equal(act.Guid, cls.DoubleclickActionClassArea.Guid)
            End Using
        Finally
            t.Stop()
            IconList.DeleteFromDb(ico) : ActionList.DeleteFromDb(act)
            ' Settings are read again after the cleanup, so later tests don't see the deleted icon
            ' or action.
            ViewBoxSettings.Initialize()
        End Try
    End Sub

    ''' <summary>A column's alias edited in the column grid, the detail area switched to its own columns,
    ''' a user put into a group and the actions' icon size set: Save writes them all.</summary>
    <Fact>
    Public Sub ColumnsMembersAndIconSizeSaved()
        ViewBoxDb.Init()
        ' A user and a group are created so the members editor has something to join.
        Dim usr = UserList.NewUser() : usr.Name = "Anna" : UserList.SaveToDb(usr)
        Dim grp = GroupList.NewGroup() : grp.Name = "Konstruktion" : GroupList.SaveToDb(grp)
        Try
            Using form = Open()
                [Select](form, "Klassen", "Parts", "Ansicht", "Klassenbereich", "Spalten")
                Dim columns = Field(Of Control)(form, "ColumnsConfiguration1")
                Dim grid = Field(Of DataGridView)(columns, "dgvColumns")
                Assert.Equal({"DPSGUID", "Name", "Material", "Weight"}, grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("colName").Value))
                ' Row 2 is Material, so the alias turns up later at List(2) of the class area's
                ' columns.
                grid.Rows(2).Cells("colAlias").Value = "Werkstoff"
                [Select](form, "Klassen", "Parts", "Ansicht", "Detailbereich", "Spalten")
                ' The detail area still uses the standard columns, so its grid is read-only until
                ' the custom option is chosen.
                Assert.True(grid.ReadOnly)
                Field(Of RadioButton)(columns, "optCustom").Checked = True
                Assert.False(grid.ReadOnly)

                [Select](form, "Benutzer und Gruppen", "Benutzer", "Anna")
                Dim members = Field(Of Control)(Field(Of Control)(form, "MembersConfiguration1"), "Members1")
                ' Items in the list are keyed by the group's Guid as a string; the empty-string
                ' concatenation builds that key.
                Field(Of ListView)(members, "lstAll").Items("" & grp.Guid).Selected = True
                Field(Of Button)(members, "cmdAdd").PerformClick()

                ' Pumping messages after the selection lets the actions settings panel show before
                ' its width is set.
                Tree(form).SelectedNode = Field(Of DevComponents.AdvTree.Node)(form, "nodeActions")
                Application.DoEvents()
                Field(Of TrackBar)(Field(Of Control)(form, "ActionsSettingsConfiguration1"), "trbWidth").Value = 40
                ' Save returns True on success, and the changes below are checked only after this.
                Assert.True(CBool(Invoke(form, "Save")))
            End Using
            ' Settings are read again from the database, so the asserts see stored values and not
            ' objects left in memory.
            ViewBoxSettings.Initialize()
            Dim cls = ClassList.GetClassByName("Parts")
            Assert.Equal("Werkstoff", cls.ColumnsClassArea.List(2).AliasName)
            Assert.False(cls.ColumnsDetailArea.Standard)
            Assert.Equal({"Konstruktion"}, UserList.List.Single(Function(u) u.Name = "Anna").Groups.Select(Function(g) g.Name))
            Assert.Equal(40, ActionList.ActionsSettings.PictureWidth)
        Finally
            UserList.DeleteFromDb(usr) : GroupList.DeleteFromDb(grp)
            Dim cls = ClassList.GetClassByName("Parts")
            ' Alias and standard columns are put back so the shared class is as Init left it for
            ' other tests.
            cls.ColumnsClassArea.List(2).AliasName = "" : cls.ColumnsDetailArea.Standard = True
            cls.ConnectedClasses.ForEach(Sub(c) c.Class.GetType()) ' a link's columns need its class read first
            ClassList.SaveToDb(cls)
        End Try
    End Sub

    ''' <summary>A user renamed to the name of another user: the message tells it and the old name comes back.</summary>
    <Fact>
    Public Sub UserRenamedToATakenNameKeepsItsName()
        Dim seen As New List(Of String)
        ' Every dialog is recorded in seen and answered OK.
        Dim t = Answer(seen, Function(d, text) False, DialogResult.OK)
        ViewBoxDb.Init()
        Dim anna = UserList.NewUser() : anna.Name = "Anna" : UserList.SaveToDb(anna)
        Dim ben = UserList.NewUser() : ben.Name = "Ben" : UserList.SaveToDb(ben)
        Try
            Using form = Open()
                Dim node = [Select](form, "Benutzer und Gruppen", "Benutzer", "Ben")
                ' The second user is renamed to the first user's name through the members grid;
                ' one message is expected, and the node's tag and text must still hold the old
                ' name.
                SetProperty(Field(Of PropertyGrid)(Field(Of Control)(form, "MembersConfiguration1"), "SolrotiaPropertyGrid1"), "Name", "Anna")
                Assert.Single(seen)
                Assert.Equal("Ben", CType(node.Tag, User).Name)
                Assert.Equal("Ben", node.Text)
            End Using
        Finally
            t.Stop()
            UserList.DeleteFromDb(anna) : UserList.DeleteFromDb(ben)
        End Try
    End Sub

    ''' <summary>The structured class editor: a class added as a column through the class picker, the main
    ''' class's key field picked through the field picker; Save keeps the structure with its class.</summary>
    <Fact>
    Public Sub StructuredClassEdited()
        ' One callback serves both pickers: the class picker has an atSelection tree, the field
        ' picker a tree field. It selects the Parts class or the Name column, presses OK and
        ' returns True.
        Dim t = Answer(New List(Of String), Function(d, text)
                                                Dim tree = If(TryCast(d.Controls.Find("atSelection", True).FirstOrDefault(), DevComponents.AdvTree.AdvTree),
                                                              Field(Of DevComponents.AdvTree.AdvTree)(d, "atSelectionClassColumns"))
                                                tree.SelectedNode = tree.Nodes.Cast(Of DevComponents.AdvTree.Node).First(Function(n) n.Text = "Parts" OrElse TryCast(n.Tag, Column)?.Name = "Name")
                                                Field(Of Button)(d, "OK_Button").PerformClick()
                                                Return True
                                            End Function)
        Try
            Using form = Open()
                Dim cls = ClassList.GetClassByName("Parts")
                ' The structure gets a new Guid and has Parts as its main class; it is added only
                ' in memory until Save.
                Dim stc As New StructuredClass(Guid.NewGuid().ToString(), "Baugruppe", cls.Guid)
                cls.StructuredClasses.Add(stc)
                [Select](form, "Klassen", "Parts")
                Invoke(form, "ShowStructuredConfiguration", stc)
                Dim editor = Field(Of Control)(form, "StructuredConfiguration1")
                ' Adding a class opens the class picker, which the callback answers with Parts.
                Invoke(editor, "AddClass_Click", Nothing, EventArgs.Empty)
                Dim grid = Field(Of DataGridView)(editor, "DgvClasses1")
                ' The first column is skipped; the main class and the added class must follow, in
                ' this order.
                Assert.Equal({"Hauptklasse", "Parts"}, grid.Columns.Cast(Of DataGridViewColumn).Skip(1).Select(Function(c) c.HeaderText))
                ' Column 1 is the main class's column, so the field picked next becomes its key
                ' column.
                grid.CurrentCell = grid(1, 2)
                Invoke(editor, "cmsSelectField_Click", Nothing, EventArgs.Empty)
                Assert.Equal("Name", stc.MainClass.KeyColumn)
                Assert.True(CBool(Invoke(form, "Save")))
            End Using
            ' The structure is kept inside the class's stored data, so its name must be found in
            ' that XML.
            Dim xml = CStr(ViewBoxDb.Rows("SELECT Data FROM ViewBox_Classes WHERE Name='Parts'").Rows(0)(0))
            Assert.Contains("Baugruppe", xml)
        Finally
            t.Stop()
            Dim cls = ClassList.GetClassByName("Parts")
            ' The structure is removed and the class saved again, putting the shared class back
            ' for other tests.
            cls.StructuredClasses.Clear()
            cls.ConnectedClasses.ForEach(Sub(c) c.Class.GetType())
            ClassList.SaveToDb(cls)
        End Try
    End Sub

    ''' <summary>An object whose list of items is not assigned yet still shows in the grid, the list as Nothing.</summary>
    <Fact>
    Public Sub GridShowsAnUnassignedItemList()
        Using grid As New Global.ViewBox.Admin.SolrotiaPropertyGrid
            ' A new Folder's Subfolders is Nothing, which is the case this test covers.
            grid.SelectedObject = New Folder
            ' The shown object is read through the base PropertyGrid type, and its property is
            ' taken through TypeDescriptor, as the grid reads it.
            Dim shown = CType(grid, PropertyGrid).SelectedObject
            Assert.Null(ComponentModel.TypeDescriptor.GetProperties(shown, New Attribute() {})("Subfolders").GetValue(shown))
        End Using
    End Sub

    Public Class Folder
        Public Property Subfolders As List(Of Folder)
    End Class

End Class
