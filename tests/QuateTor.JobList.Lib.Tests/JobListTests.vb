Imports QuateTor.JobList
Imports Xunit

''' <summary>The job list's data layer on the SQL Server stand-in, as the admin tool and the client use it.</summary>
Public Class JobListTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test starts on an empty database.
    ''' </summary>
    Private ReadOnly _db As New JobListDatabase

    Public Sub Dispose() Implements IDisposable.Dispose
        _db.Dispose()
    End Sub

    ''' <summary>What the admin tool saves: a job with its parameters, a connection type, the columns.</summary>
    Private Shared Function SaveWeldJob() As Job
        ' Starts from the configuration written by the database object, as the admin tool does at
        ' start.
        Assert.Equal(JobListSettings.InitializeEnum.Ok, JobListSettings.Initialize())
        Dim job As New Job With {.Name = "Weld", .dt = "/jobs/Weld.dpsjob"}
        Dim p = Function(name As String) job.Parameters.First(Function(x) x.Name = name)
        ' The cell is given as "a1"; the Job parameter gets an export order but no alias.
        With p("FileName") : .Alias = "File" : .ExportOrder = 1 : .ControlType = Parameter.ControlTypeEnum.Standard : .Cell = "a1" : End With
        With p("FolderPath") : .Alias = "Folder" : .ExportOrder = 2 : .ControlType = Parameter.ControlTypeEnum.TextBox : .Required = True : .Cell = "A2" : End With
        With p("Job") : .ExportOrder = 3 : .ControlType = Parameter.ControlTypeEnum.nJobName : End With
        Assert.True(JobList.SaveJob(job))
        ' The type is saved as "sldprt" and read back after a restart as "SLDPRT".
        JobList.Connectiontypes.Add(New Connectiontype With {.Name = "sldprt", .StandardjobGuid = job.Guid, .JobGuids = New List(Of String) From {job.Guid}})
        Assert.True(JobList.SaveConnectiontypes())
        ' After the restart the columns are File and Folder, the aliased parameters; the Job
        ' parameter with order 3 is not among them.
        JobList.ColumnsAutorefersh = True
        Assert.True(JobList.SaveColumns())
        Return job
    End Function

    <Fact>
    Public Sub AdminConfigurationIsReadAgainByTheNextStart()
        Dim saved = SaveWeldJob()
        ' A second Initialize reads everything back from the database, as the next start of a
        ' program would.
        Assert.Equal(JobListSettings.InitializeEnum.Ok, JobListSettings.Initialize())
        Dim job = Assert.Single(JobList.Jobs)
        Assert.Equal(saved.Guid, job.Guid)
        Assert.Equal("Weld", job.dt)
        Dim folder = job.Parameters.First(Function(x) x.Name = "FolderPath")
        ' Every edited field of FolderPath survives the round trip; the values are compared as
        ' strings.
        Assert.Equal({"Folder", "2", "TextBox", "True", "A2"}, {folder.Alias, folder.ExportOrder.ToString, folder.ControlType.ToString, folder.Required.ToString, folder.Cell})
        Dim ct = Assert.Single(JobList.Connectiontypes)
        Assert.Equal("SLDPRT", ct.Name)
        Assert.Equal(job.Guid, Assert.Single(ct.JobGuids))
        Assert.Equal({"File", "Folder"}, JobList.Columns.OrderBy(Function(c) c.Order).Select(Function(c) c.Name))
        ' The vault variables to map are the columns of JobList_Files beyond the standard ones: none here.
        Assert.Empty(JobList.PropertiesToColumns)
    End Sub

    <Fact>
    Public Sub RowGetsTheStandardJobAndGoesToTheServerQueue()
        Dim job = SaveWeldJob()
        Dim ds = JobListSettings.Datasource
        Assert.Equal(1, ds.Execute("INSERT INTO JobList_Files ([GUID],[User],Connecttype,FileName,FolderPath,Priority) VALUES ('{A}','anna','SLDPRT','part.sldprt','/vault/parts',3)"))
        ' bert's row uses SLDASM, a connection type that has no configuration here.
        Assert.Equal(1, ds.Execute("INSERT INTO JobList_Files ([GUID],[User],Connecttype,FileName) VALUES ('{B}','bert','SLDASM','asm.sldasm')"))

        ' Only anna's row is read; although inserted without a job, it comes back with SLDPRT's
        ' standard job, and the File column carries its file name.
        Dim grid = JobList.ReadJobListWithColumns("anna")
        Dim row = CType(Assert.Single(grid.Rows.Cast(Of DataRow)).Item("Row"), DataRow)
        Assert.Equal(job.Guid, row("JobGuid"))
        Assert.Equal("Weld", row("Job"))
        Assert.Equal("part.sldprt", grid.Rows(0)("JobList_Column_Parameter_File"))
        Assert.True(JobList.WriteJobList(row.Table))

        ' A row whose job is unknown is not handed on.
        Dim other = CType(JobList.ReadJobListWithColumns("bert").Rows(0)("Row"), DataRow)
        other("JobGuid") = "{unknown}"
        ' A row whose job guid matches no job is refused with False.
        Assert.False(JobList.AddJobToQuateTorServer(other))

        Assert.True(JobList.AddJobToQuateTorServer(row))
        Dim queue = ds.Read("SELECT * FROM JOBLIST", True)
        Dim sent = Assert.Single(queue.Rows.Cast(Of DataRow))
        ' JOB_PARAMETER joins the parameter values, each wrapped in <: and :>, in export order 1,
        ' 2, 3: file, folder, job name. Priority 3 comes from the row, and the state starts at 0.
        Assert.Equal({"CUST", "Weld", "<:part.sldprt:><:/vault/parts:><:Weld:>", "anna", "3", "0"},
                     {sent("JOB_TYP"), sent("JOB_NAME"), sent("JOB_PARAMETER"), sent("JOB_FROMUSER"), sent("JOB_PRIORITY").ToString, sent("JOB_STATE").ToString})
        ' The file row records the queue entry's id in JobId and drops out of anna's list.
        Assert.Equal(sent("JOB_ID").ToString, ds.Read("SELECT JobId FROM JobList_Files WHERE [GUID]='{A}'", True).Rows(0)(0).ToString)
        Assert.Empty(JobList.ReadJobListWithColumns("anna").Rows)

        ' The outstanding list takes no user; it shows the job with its user and file.
        Dim outstanding = Assert.Single(JobList.ReadOutstandingJobListWithColumns().Rows.Cast(Of DataRow))
        Assert.Equal({"Weld", "anna", "part.sldprt"}, {outstanding("JobLlist_Job_Name"), outstanding("JobLlist_Job_From_User"), outstanding("JobList_Column_Parameter_File")})
        Assert.Empty(JobList.ReadCompletedJobListWithColumns("anna").Rows)

        ' State 2 with a return code makes the job completed: it leaves the outstanding list and
        ' appears in anna's completed list with code -1.
        ds.Execute("UPDATE JOBLIST SET JOB_STATE=2, JOB_RETCODE=-1")
        Assert.Empty(JobList.ReadOutstandingJobListWithColumns().Rows)
        Dim completed = Assert.Single(JobList.ReadCompletedJobListWithColumns("anna").Rows.Cast(Of DataRow))
        Assert.Equal("-1", completed("JobLlist_Job_RetCode").ToString)
        ' Deletion is by the file row's GUID, here {A}.
        JobList.DeleteJobs({"{A}"}.ToList)
        Assert.Empty(JobList.ReadCompletedJobListWithColumns("anna").Rows)
    End Sub

    <Fact>
    Public Sub PasswordWithUmlautsIsReadBackAsSet()
        JobListSettings.GlobalSettings.Password = "Pässwört"
        Assert.Equal("Pässwört", JobListSettings.GlobalSettings.Password)
    End Sub

    ''' <summary>
    ''' Plain list properties of each kind XmlUtils handles; Unset is left Nothing on purpose for
    ''' the round trip below.
    ''' </summary>
    Public Class WithLists
        Public Property Names As List(Of String)
        Public Property Columns As List(Of Column)
        Public Property Unset As List(Of String)
        Public Property Kinds As List(Of Parameter.ControlTypeEnum)
        Public Property Icons As List(Of System.Drawing.Bitmap)
    End Class

    <Fact>
    Public Sub ListPropertiesAreReadBackAsSaved()
        ' XmlUtils is not public, so it is reached by reflection through the assembly that holds
        ' Job.
        Dim utils = GetType(Job).Assembly.GetType("QuateTor.JobList.XmlUtils")
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static
        Dim saved As New WithLists With {.Names = New List(Of String) From {"a", "b"}, .Columns = New List(Of Column) From {New Column With {.Name = "File", .Order = 2}},
            .Kinds = New List(Of Parameter.ControlTypeEnum) From {Parameter.ControlTypeEnum.TextBox, Parameter.ControlTypeEnum.Path}, .Icons = New List(Of System.Drawing.Bitmap) From {New System.Drawing.Bitmap(3, 2)}}
        Dim doc As New Xml.XmlDocument
        Dim data = doc.CreateElement("Data")
        ' Writes each property of saved under the Data element, which is then read into a fresh
        ' object.
        utils.GetMethod("PropertiesFromItemInstaceToXml", flags).Invoke(Nothing, {saved, doc, data})
        Dim read As New WithLists
        utils.GetMethod("XmlToPropertiesFromItemInstace", flags).Invoke(Nothing, {read, data, "1"})
        Assert.Equal(saved.Names, read.Names)
        Assert.Equal({"File 2"}, read.Columns.Select(Function(c) c.Name & " " & c.Order))
        ' A list never set is still Nothing after reading, not an empty list.
        Assert.Null(read.Unset)
        Assert.Equal(saved.Kinds, read.Kinds)
        ' The bitmap survives the round trip with its width of 3.
        Assert.Equal(3, read.Icons.Single().Width)
    End Sub

End Class
