Imports System.IO
Imports Xunit
Imports QuateTor.Actions.AutoDeskInventor.Tests.JobRun

Public Class InventorJobsTests

    ''' <summary>Runs SaveDoc steps with the Inventor application handed in under the variable INVENTOR.</summary>
    Private Shared Function RunWith(app As Inventor.Application, ParamArray paths As String()) As JobRun
        ' Each path becomes one silent SaveDoc step, in the order given; an empty path gives a
        ' step with an empty FilePath.
        Dim job = Load(paths.Select(Function(p) [Step]("QuateTor.Actions.AutoDeskInventor", "SaveDoc", {"FilePath", p, "Silent", "True"})).ToArray())
        ' Set before every action starts, so each step of the job finds the application under
        ' INVENTOR.
        AddHandler job.BeforeActionStart, Sub(s, e) job.RunContext.Variable.Set("INVENTOR", app)
        Return New JobRun(job)
    End Function

    <Fact>
    Public Sub SaveDocJob()
        Dim dir = TempDir(), part = Path.Combine(dir, "a.ipt"), copy = Path.Combine(dir, "b.ipt")
        File.WriteAllText(part, "part A")
        Dim app As New Inventor.ApplicationClass()
        app.Documents.Open(part)
        File.Delete(part)
        ' The first step saves to b.ipt, and the empty path makes the second step save to the
        ' document's own path, which writes back the deleted a.ipt.
        Dim run = RunWith(app, copy, "")
        Assert.Null(run.Error)
        Assert.Equal("part A", File.ReadAllText(copy))
        Assert.Equal("part A", File.ReadAllText(part))
        Assert.Equal(part, app.ActiveDocument.FullFileName)
        ' The steps run silently, yet SilentOperation must be False again afterwards.
        Assert.False(app.SilentOperation)
    End Sub

    <Fact>
    Public Sub NoDocumentOrNoInventorIsRefused()
        Assert.Contains("Es ist kein Dokument zum Bearbeiten geöffnet.", RunWith(New Inventor.ApplicationClass(), "").Error)
        ' A job with no INVENTOR variable at all must end with exactly this message.
        Assert.Equal("In der Variablen INVENTOR läuft kein Inventor.", New JobRun([Step]("QuateTor.Actions.AutoDeskInventor", "SaveDoc", {})).Error)
    End Sub

End Class
