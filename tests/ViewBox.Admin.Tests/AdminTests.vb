Imports System.Windows.Forms
Imports DevComponents.AdvTree
Imports Xunit

''' <summary>The admin on the ViewBox database of the SQL Server stand-in.</summary>
Public Class AdminTests

    ''' <summary>The tree shows the configuration of the database; a renamed class is saved back to it.</summary>
    <Fact>
    Public Sub TreeShowsAndSavesTheConfiguration()
        ' The database is reset first so the tree's content, with its single class, is known.
        ViewBoxDb.Init()
        Using form As New Global.ViewBox.Admin.AdminForm
            form.Show()
            Application.DoEvents()
            Dim tree = CType(form.Controls.Find("atSources", True)(0), AdvTree)
            Dim classes = tree.Nodes(0).Nodes.Cast(Of Node)
            ' Single fails unless exactly one child of the first root is tagged as a class.
            Dim parts = classes.Single(Function(n) TypeOf n.Tag Is Global.ViewBox.Class)
            Assert.Equal("Parts", parts.Text)
            ' The second root lists the datasource names; exactly one is expected.
            Assert.Equal({"Local"}, tree.Nodes(1).Nodes.Cast(Of Node).Select(Function(n) n.Text))
            ' Selecting the node and pumping messages lets the form show the class's editor before
            ' it is changed.
            tree.SelectedNode = parts
            Application.DoEvents()
            Dim cls = CType(parts.Tag, Global.ViewBox.Class)
            cls.Description = "Parts of the try"
            GetType(Global.ViewBox.Admin.AdminForm).GetMethod("AddList", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, {cls, 0})
            Assert.True(CBool(GetType(Global.ViewBox.Admin.AdminForm).GetMethod("Save", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, Nothing)))
            ' The description is read back from the table, so the check covers the saved row and
            ' not only the object in memory.
            Assert.Equal("Parts of the try", ViewBoxDb.Rows("SELECT Description FROM ViewBox_Classes WHERE Name='Parts'").Rows(0)(0))
        End Using
    End Sub

End Class
