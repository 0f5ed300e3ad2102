Imports System.Reflection
Imports QuateTor.JobList
Imports Xunit

''' <summary>
''' The admin tool on the job list of the SQL Server stand-in (under xvfb): its start on an existing
''' global configuration, the tree, a new job and a copy, each edited in the job editor, saved to the database. Its form first shows
''' the trial notice of the licence (the licence stand-in refuses every key); these are the commands
''' behind it, called as its menu calls them.
''' </summary>
Partial Public Class AdminTests
    Implements IDisposable

    Private ReadOnly _db As New JobListDatabase

    Public Sub Dispose() Implements IDisposable.Dispose
        _db.Dispose()
    End Sub

    Private Shared Function Member(Of T)(o As Object, name As String) As T
        Return CType(o.GetType.GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(o), T)
    End Function

    Private Shared Sub Invoke(o As Object, name As String)
        o.GetType.GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(o, {o, EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub NewJobAndCopyAreSaved()
        Using form As New AdminForm
            Dim tree = Member(Of DevComponents.AdvTree.AdvTree)(form, "atSources")
            form.GetType.GetMethod("TreeShow", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(form, Nothing)
            tree.SelectedNode = Member(Of DevComponents.AdvTree.Node)(form, "nodeJobs")
            Invoke(form, "tsmContextNew_Click")
            Dim job = CType(tree.SelectedNode.Tag, Job)
            job.dt = "Weld.dpsjob"
            Invoke(form, "JobConfiguration1_Changed")
            Invoke(form, "tsmContextCopy_Click")
            Invoke(form, "JobConfiguration1_Changed")
            Assert.Equal({"New job", "New job - Copy"}, JobList.Jobs.Select(Function(j) j.Name))
            Invoke(form, "tsbSave_Click")
        End Using
        Assert.Equal(JobListSettings.InitializeEnum.Ok, JobListSettings.Initialize())
        Assert.Equal({"New job", "New job - Copy"}, JobList.Jobs.Select(Function(j) j.Name).OrderBy(Function(n) n))
        Assert.All(JobList.Jobs, Sub(j) Assert.Equal("Weld", j.dt))
    End Sub

    <Fact>
    Public Sub CopySavedWithoutEditing()
        JobList.SaveJob(New Job With {.Name = "Weld", .dt = "Weld"})
        Assert.Equal(JobListSettings.InitializeEnum.Ok, JobListSettings.Initialize())
        Using form As New AdminForm
            Dim tree = Member(Of DevComponents.AdvTree.AdvTree)(form, "atSources")
            form.GetType.GetMethod("TreeShow", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(form, Nothing)
            tree.SelectedNode = Member(Of DevComponents.AdvTree.Node)(form, "nodeJobs").Nodes(0)
            Invoke(form, "tsmContextCopy_Click")
            Invoke(form, "tsbSave_Click")
        End Using
        Assert.Equal(JobListSettings.InitializeEnum.Ok, JobListSettings.Initialize())
        Assert.Equal({"Weld", "Weld - Copy"}, JobList.Jobs.Select(Function(j) j.Name).OrderBy(Function(n) n))
    End Sub

End Class
