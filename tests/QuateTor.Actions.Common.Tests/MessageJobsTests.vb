Imports System.IO
Imports Xunit
Imports QuateTor.Actions.Common.Tests.JobRun

''' <summary>
''' The attachment lies in a new temporary folder, and its file name should appear in the mail data.
''' </summary>
Public Class MessageJobsTests

    <Fact>
    Public Sub SendMailJob()
        Dim attachment As String = Path.Combine(TempDir(), "anhang.txt")
        File.WriteAllText(attachment, "Anhang")
        ' The listener is started first, so its port is known when the step is built. Step turns
        ' the integer port into text.
        Dim smtp As New SmtpListener()
        Dim run As New JobRun(Act("SetVariable", "Name", "%A%", "Value", "42"),
                              Act("SendMail", "Receiver", "a@example.org,b@example.org", "CarbonCopy", "c@example.org", "Sender", "qt@example.org",
                                  "Subject", "Auftrag %A%", "Text", "Fertig", "Attachments", attachment, "Server", "127.0.0.1", "Port", smtp.Port, "UseSsl", False))
        ' Waiting for the session makes sure Recipients and Data are complete before they are
        ' checked.
        smtp.Wait()
        Assert.Null(run.Error)
        ' The two comma-separated receivers come first, then the carbon copy, each as its own
        ' recipient.
        Assert.Equal({"a@example.org", "b@example.org", "c@example.org"}, smtp.Recipients.ToArray())
        Assert.Contains("Subject: Auftrag 42", smtp.Data.ToString())
        Assert.Contains("anhang.txt", smtp.Data.ToString())
        Assert.Equal("Der Port ist keine ganze Zahl.", New JobRun(Act("SendMail", "Receiver", "a@example.org", "Sender", "qt@example.org", "Server", "127.0.0.1", "Port", "smtp")).Error)
    End Sub

End Class
