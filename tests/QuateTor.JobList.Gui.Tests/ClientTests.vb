Imports System.ComponentModel
Imports System.Reflection
Imports QuateTor.JobList
Imports Xunit

''' <summary>
''' The client's job grid and parameter editor on the job list of the SQL Server stand-in
''' (under xvfb). The client's form itself first shows the trial notice of the licence, which the
''' licence stand-in always refuses; these are the controls it shows behind it.
''' </summary>
Partial Public Class ClientTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own server, configuration
    ''' and rows.
    ''' </summary>
    Private ReadOnly _db As New JobListDatabase
    Private ReadOnly _form As New Form With {.Width = 900, .Height = 600}
    Private ReadOnly _grid As New FilterGrid With {.Dock = DockStyle.Top, .Height = 250}
    Private ReadOnly _parameters As New ParameterGrid With {.Dock = DockStyle.Fill}
    ''' <summary>
    ''' Weld is the standard job of SLDPRT and Paint its alternative; the tests switch rows between
    ''' them.
    ''' </summary>
    Private _job, _paint As Job

    Public Sub New()
        ' Loads the configuration the database object wrote, before jobs are added to it.
        Assert.Equal(JobListSettings.InitializeEnum.Ok, JobListSettings.Initialize())
        _job = New Job With {.Name = "Weld", .dt = "Weld.dpsjob"}
        With _job.Parameters.First(Function(x) x.Name = "FileName") : .Alias = "File" : .ExportOrder = 1 : .Cell = "A1" : End With
        With _job.Parameters.First(Function(x) x.Name = "FolderPath") : .Alias = "Folder" : .ExportOrder = 2 : .ControlType = Parameter.ControlTypeEnum.TextBox : .Cell = "A2" : End With
        JobList.SaveJob(_job)
        _paint = New Job With {.Name = "Paint", .dt = "Paint.dpsjob"}
        With _paint.Parameters.First(Function(x) x.Name = "FolderPath") : .ExportOrder = 1 : .ControlType = Parameter.ControlTypeEnum.TextBox : .Cell = "A1" : End With
        JobList.SaveJob(_paint)
        ' SLDPRT offers both jobs with Weld as standard, so the job box later lists Weld then
        ' Paint with Weld selected.
        JobList.Connectiontypes.Add(New Connectiontype With {.Name = "SLDPRT", .StandardjobGuid = _job.Guid, .JobGuids = New List(Of String) From {_job.Guid, _paint.Guid}})
        JobList.SaveConnectiontypes()
        JobList.ColumnsAutorefersh = True
        JobList.SaveColumns()
        ' Each entry is "file;folder". An empty folder is inserted as SQL NULL, so plate.sldprt
        ' has none. The doubled braces put literal braces around the new Guid.
        For Each f In {"part1.sldprt;/a", "part2.sldprt;/b", "plate.sldprt;"}
            Dim v = f.Split(";"c)
            JobListSettings.Datasource.Execute($"INSERT INTO JobList_Files ([GUID],[User],Connecttype,FileName,FolderPath) VALUES ('{{{Guid.NewGuid}}}','anna','SLDPRT','{v(0)}',{If(v(1) = "", "NULL", "'" & v(1) & "'")})")
        Next
        _form.Controls.AddRange({_parameters, _grid})
        _form.Show()
        Application.DoEvents()
        Reload()
    End Sub

    ''' <summary>
    ''' The timer belongs to the other file of this partial class and is disposed here with the
    ''' rest.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _closer.Dispose()
        _form.Close()
        _db.Dispose()
    End Sub

    Private Sub Reload()
        ' Rebuilds the grid from anna's rows as read now, so it shows what earlier writes left in
        ' the table.
        _grid.Initialize(JobList.Columns, JobList.ColumnsQuateTorServer, JobList.ReadJobListWithColumns("anna"), FilterGrid.DataType.JobList, "anna")
    End Sub

    ''' <summary>
    ''' Finds the property public or not; for a missing name GetProperty gives Nothing and GetValue
    ''' throws, failing the test.
    ''' </summary>
    Private Shared Function Member(Of T)(o As Object, name As String) As T
        Return CType(o.GetType.GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(o), T)
    End Function

    Private ReadOnly Property Data As DataGridView
        Get
            Return Member(Of DataGridView)(_grid, "dgvData")
        End Get
    End Property

    Private Function Files() As String()
        Return Data.Rows.Cast(Of DataGridViewRow).Select(Function(r) FileName(r)).OrderBy(Function(s) s).ToArray
    End Function

    Private Shared Function FileName(row As DataGridViewRow) As String
        ' Each grid row is bound to a DataRowView whose "Row" column holds the underlying file
        ' row, and the name is taken from that row, not from a displayed cell.
        Return CStr(CType(CType(row.DataBoundItem, DataRowView).Row("Row"), DataRow)("FileName"))
    End Function

    ''' <summary>
    ''' Selects every grid row whose file is named and returns their bound rows, the form in which
    ''' ParameterGrid takes its selection.
    ''' </summary>
    Private Function Select_(ParamArray files As String()) As BindingList(Of DataRow)
        Data.ClearSelection()
        Dim rows As New BindingList(Of DataRow)
        For Each r As DataGridViewRow In Data.Rows
            If files.Contains(FileName(r)) Then r.Selected = True : rows.Add(CType(r.DataBoundItem, DataRowView).Row)
        Next
        Return rows
    End Function

    <Fact>
    Public Sub PickJobEditParametersAndWriteThem()
        ' One row: the jobs of its connection type, the job's controls, the edit written to the database.
        _parameters.SelectedObjects = Select_("part1.sldprt")
        Dim jobs = Member(Of ComboBox)(_parameters, "cboJob")
        Assert.Equal({"Weld", "Paint"}, jobs.Items.Cast(Of Job).Select(Function(j) j.Name))
        Assert.Equal("Weld", CType(jobs.SelectedItem, Job).Name)
        jobs.SelectedItem = _paint
        Assert.True(_parameters.Changed)
        Dim folder = Member(Of Panel)(_parameters, "Panel1").Controls.OfType(Of SolrotiaTextBox).Single
        folder.Text = "/new"
        ' Writes job guid, job name and folder of the selected row to the table, checked just
        ' below.
        _parameters.AcceptChanges()
        Dim row = JobListSettings.Datasource.Read("SELECT * FROM JobList_Files WHERE FileName='part1.sldprt'", True).Rows(0)
        Assert.Equal({_paint.Guid, "Paint", "/new"}, {row("JobGuid"), row("Job"), row("FolderPath")})

        ' Two rows with different folders: the box shows that they differ; a value typed goes into both.
        Reload()
        _parameters.SelectedObjects = Select_("part1.sldprt", "part2.sldprt")
        Member(Of ComboBox)(_parameters, "cboJob").SelectedItem = _paint
        folder = Member(Of Panel)(_parameters, "Panel1").Controls.OfType(Of SolrotiaTextBox).Single
        ' part1.sldprt now has /new and part2.sldprt /b, so the box reports differing values.
        Assert.True(folder.MultipleValues)
        folder.Text = "/both"
        folder.MultipleValues = False
        _parameters.AcceptChanges()
        ' Both selected rows get /both. ORDER BY FileName puts plate.sldprt last, and its NULL
        ' folder reads as "".
        Assert.Equal({"/both", "/both", ""}, JobListSettings.Datasource.Read("SELECT FolderPath FROM JobList_Files ORDER BY FileName", True).Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString))

        ' Duplicate and delete.
        Reload()
        Select_("plate.sldprt")
        ' One selected row gives one duplicate, which shows only after Reload: plate.sldprt twice.
        Assert.Single(_grid.DuplicateSelected())
        Reload()
        Assert.Equal("part1.sldprt part2.sldprt plate.sldprt plate.sldprt", String.Join(" ", Files))
        ' Both plate.sldprt rows match the name and are selected, so deleting them leaves 4 - 2 =
        ' 2 rows.
        Select_("plate.sldprt")
        _grid.DeleteSelected()
        Assert.Equal(2, JobListSettings.Datasource.Count("JobList_Files"))
    End Sub

End Class
