Imports System.IO
Imports Xunit

Public Class InteropTests

    ''' <summary>
    ''' A job file runs from code through QuateTor.Interop, which loads out/QuateTor.Lib.dll late-bound
    ''' (as 014, 022 and 041 do). The test plug-in in out/TestActions is named in an Actions\*.config file.
    ''' </summary>
    <Fact>
    Public Sub JobFile_RunsThroughInterop()
        ' Tests run from the out directory, which also holds the TestActions folder.
        Dim outDir = AppDomain.CurrentDomain.BaseDirectory
        ' The test plug-in is registered by a config file in the common application data Actions
        ' folder. Its Path setting points at out/TestActions, and Finally deletes the file.
        Dim config = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SOLROTIA Software", "QuateTor", "Actions", "QuateTor.Interop.Tests.config")
        Directory.CreateDirectory(Path.GetDirectoryName(config))
        File.WriteAllText(config, $"<configuration><appSettings><add key=""Path"" value=""{Path.Combine(outDir, "TestActions")}"" /></appSettings></configuration>")
        Try
            Dim file = Path.Combine(Path.GetTempPath(), "interop.dpsjob")
            ' Worked run: SetText puts "%TRIGGER% %U%" into %A%, and Fail raises "%A%?". With
            ' Trigger "T" and U "u1", %A% becomes "T u1" and the error "T u1?".
            IO.File.WriteAllText(file, "<SOLROTIAJob Version=""7"">" &
                "<Action><ID>1</ID><Parent></Parent><Title>Set</Title><AssemblyName>QuateTor.Actions.EngineTest</AssemblyName><ActionType>SetText</ActionType><Properties><Name>%A%</Name><Value>%TRIGGER% %U%</Value></Properties></Action>" &
                "<Action><ID>2</ID><Parent></Parent><Title>Fail</Title><AssemblyName>QuateTor.Actions.EngineTest</AssemblyName><ActionType>Fail</ActionType><Properties><Message>%A%?</Message></Properties></Action>" &
                "</SOLROTIAJob>")
            Assert.Contains(QuateTor.Interop.QuateTorLib.GetActions(True, outDir), Function(a) a.Title = "Set text")

            Using job As New QuateTor.Interop.Job(True, outDir)
                job.Load(file, False)
                Assert.False(job.HasNotLoadedActions())
                job.Trigger = "T"
                job.VariablesUser("U") = "u1"
                job.LogFileId = job.GetNewLogFileId(file)
                Dim result = job.Run()
                Assert.Equal("T u1", job.VariableGet("%A%"))
                ' A failing action ends the run with an error, not a cancellation.
                Assert.False(result.Cancelled)
                Assert.Equal("T u1?", result.Error.Message)
            End Using
        Finally
            File.Delete(config)
        End Try
    End Sub

    ''' <summary>The engine in out/ is the version QuateTor.Interop requires of it.</summary>
    <Fact>
    Public Sub EngineHasTheRequiredVersion()
        Dim required As Version = Nothing, actual As Version = Nothing
        ' Both versions come back ByRef and are used only in the failure message.
        Assert.True(QuateTor.Interop.QuateTorLib.CheckRequiredQuateTorLibVersion(AppDomain.CurrentDomain.BaseDirectory, required, actual), $"{actual} < {required}")
    End Sub
End Class
