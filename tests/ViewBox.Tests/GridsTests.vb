Imports System.Windows.Forms
Imports Xunit

''' <summary>The grids of the older viewer on a form, showing the class "Parts" of the SQL Server stand-in.</summary>
Public Class GridsTests

    ''' <summary>The filter row's syntax: text prefix with * wildcards, "=" for empty, numeric comparisons, "<>" to exclude;
    ''' two rows selected stay selected when the data is loaded again.</summary>
    <Fact>
    Public Sub FilterGridFiltersTheClassRows()
        ViewBoxDb.Init()
        Using form As New Form With {.Width = 900, .Height = 500}, grid As New Global.ViewBox.FilterGrid With {.Dock = DockStyle.Fill}
            form.Controls.Add(grid)
            form.Show()
            Application.DoEvents()
            grid.Initialize(ViewBoxDb.Parts, "")
            Dim filter = CType(grid.Controls.Find("dgvFilter", True)(0), DataGridView)
            Dim rows = Function(column As String, value As String)
                           filter.CurrentCell = Nothing ' Mono's grid fails removing the row that holds the current cell
                           grid.ClearFilter()
                           filter.Rows(0).Cells(column).Value = value
                           Return grid.BindingSource.Cast(Of DataRowView).Select(Function(r) CStr(r("DPSGUID"))).OrderBy(Function(x) x).ToArray()
                       End Function
            Assert.Equal({"A", "B", "C", "D"}, rows("filterMaterial", ""))
            Assert.Equal({"A", "B"}, rows("filterMaterial", "st*l"))
            Assert.Equal({"D"}, rows("filterMaterial", "="))
            Assert.Equal({"A", "C"}, rows("filterWeight", ">=10"))
            Assert.Equal({"A", "C", "D"}, rows("filterName", "<>Nut"))
            rows("filterName", "")
            Dim data = CType(grid.Controls.Find("dgvData", True)(0), DataGridView)
            data.ClearSelection()
            For Each r As DataGridViewRow In data.Rows
                r.Selected = {"B", "C"}.Contains(CStr(CType(r.DataBoundItem, DataRowView)("DPSGUID")))
            Next
            grid.RefreshData()
            Assert.Equal({"B", "C"}, data.SelectedRows.Cast(Of DataGridViewRow).Select(Function(r) CStr(CType(r.DataBoundItem, DataRowView)("DPSGUID"))).OrderBy(Function(x) x))
        End Using
    End Sub

    ''' <summary>The link grid of A shows B, linked to A as its parent, on the parent tab, its cells
    ''' filled; a reload (as after an action) keeps B selected, and in the grid of D both links selected.</summary>
    <Fact>
    Public Sub ConnectedGridShowsTheLinksOfARecord()
        ViewBoxDb.Init()
        Dim g = ViewBoxDb.Parts.Guid
        ViewBoxDb.Sql($"INSERT INTO ViewBox_Connected (GUID, GUID_1, DPSGUID_1, GUID_2, DPSGUID_2, Equal) VALUES ('g1','{g}','B','{g}','A',0), ('g2','{g}','B','{g}','D',0), ('g3','{g}','C','{g}','D',0)")
        Using form As New Form With {.Width = 900, .Height = 500}, grid As New Global.ViewBox.ConnectedGrid(ViewBoxDb.Parts, ViewBoxDb.Parts.ConnectedClasses.Single(), "user") With {.Dock = DockStyle.Fill}
            form.Controls.Add(grid)
            form.Show()
            Application.DoEvents()
            grid.LoadData("A", True)
            Dim tabs = CType(grid.Controls.Find("TabConnector", True)(0), TabControl)
            Assert.EndsWith("(1)", tabs.TabPages("tabParent").Text)
            tabs.SelectedTab = tabs.TabPages("tabParent")
            Assert.Equal({"B"}, grid.BindingSource.Cast(Of DataRowView).Select(Function(r) r("DPSGUID")))
            Dim cells = CType(grid.Controls.Find("dgvConnected", True)(0), DataGridView).Rows(0).Cells
            Assert.Equal("Nut", cells("Name").FormattedValue)
            grid.LoadData("A", True)
            Assert.Equal({"B"}, grid.SelectedRows.Cast(Of DataGridViewRow).Select(Function(r) CType(r.DataBoundItem, DataRowView)("DPSGUID")))
            grid.LoadData("D", True)
            tabs.SelectedTab = tabs.TabPages("tabParent")
            CType(grid.Controls.Find("dgvConnected", True)(0), DataGridView).SelectAll()
            grid.LoadData("D", True)
            Assert.Equal({"B", "C"}, grid.SelectedRows.Cast(Of DataGridViewRow).Select(Function(r) CStr(CType(r.DataBoundItem, DataRowView)("DPSGUID"))).OrderBy(Function(x) x))
        End Using
    End Sub

End Class
