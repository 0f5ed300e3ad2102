Imports Xunit
Imports QuateTor.Actions.Test.Tests.JobRun

Public Class TestJobsTests

    <Fact>
    Public Sub WriteLogJob()
        ' No trigger is set, so %TRIGGER% becomes empty text and the logged line has two spaces in
        ' a row.
        Dim run As New JobRun([Step]("QuateTor.Actions.Test", "WriteLog", {"Text", "Auftrag %TRIGGER% fertig", "LogLevel", "Warn"}))
        Assert.Null(run.Error)
        Assert.Contains("Auftrag  fertig", run.Log)
    End Sub

End Class
