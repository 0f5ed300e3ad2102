Imports Xunit
Imports QuateTor.Actions.Common.Tests.JobRun

Public Class OtherJobsTests

    <Fact>
    Public Sub FormulaJob()
        ' SUM(4,2) is 6, and 6 * 2.5 gives 15. The result is stored as a Double.
        Dim run As New JobRun(Act("SetVariable", "Name", "%A%", "Value", "4"), Act("Formula", "Formula", "SUM(%A%,2)*2.5", "Result", "%R%"))
        Assert.Null(run.Error)
        Assert.Equal(15.0, run.Var("%R%"))
        ' An evaluation error appends its error code to the message. A formula that cannot be
        ' parsed gives the message alone.
        Assert.Equal("Fehler in der Formel: #Div0?", New JobRun(Act("Formula", "Formula", "=1/0", "Result", "%R%")).Error)
        Assert.Equal("Fehler in der Formel", New JobRun(Act("Formula", "Formula", "=SUM(1,", "Result", "%R%")).Error)
    End Sub

    <Fact>
    Public Sub GetProcessMemoryJob()
        Dim self = Process.GetCurrentProcess()
        ' The three lookups use the PID in bytes, the process name in MByte, and a name no process
        ' has.
        Dim run As New JobRun(Act("GetProcessMemory", "Programm", self.Id, "TypeOfProgramm", "PID", "Size", "Byte", "Variable", "%M%"),
                              Act("GetProcessMemory", "Programm", self.ProcessName, "Size", "MByte", "Variable", "%MB%"),
                              Act("GetProcessMemory", "Programm", "kein-solcher-prozess", "Variable", "%none%"))
        Assert.Null(run.Error)
        Assert.True(CLng(run.Var("%M%")) > 1024 * 1024)
        ' The MByte value must be at least 1 and may exceed the byte reading, converted to MB, by
        ' at most 64.
        Assert.InRange(CLng(run.Var("%MB%")), 1L, CLng(run.Var("%M%")) \ 1024 \ 1024 + 64)
        ' An unknown process yields 0 as a Long rather than an error.
        Assert.Equal(0L, run.Var("%none%"))
        Assert.Equal("Es wurde kein Programm angegeben.", New JobRun(Act("GetProcessMemory", "Variable", "%M%")).Error)
    End Sub

End Class
