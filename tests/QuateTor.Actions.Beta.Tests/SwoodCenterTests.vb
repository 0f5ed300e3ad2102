Imports System.IO
Imports System.Runtime.InteropServices
Imports Xunit
Imports EFICAD.SWOOD.SWOODCenter.SharedInterfaces
Imports QuateTor.Actions.Beta.Tests.BetaJob
Imports SolidWorks.Interop.sldworks

''' <summary>The SWOOD design add-in as the host loads it (by its ProgId): the start step only asks whether it is there.</summary>
<ComVisible(True), Guid("5E0B1E4A-27C1-4C4B-9D0D-2F4C1C7E8A10"), ProgId("EFIBOISSWCAD.EFIBOISSWCADAddIn")>
Public Class SwoodDesignAddin
End Class

''' <summary>SwoodCenterStart starts the SWOOD Center (stand-in, 127.0.0.1:9000); SwoodCenterRun sends it a task's articles.</summary>
Public Class SwoodCenterTests

    <Fact>
    Public Sub StartCenterThenRunSendsArticlesOfTask()
        ' a host without the SWOOD add-in (none registered, so none loads on demand): refused before the server starts
        Microsoft.Win32.Registry.ClassesRoot.DeleteSubKeyTree("EFIBOISSWCAD.EFIBOISSWCADAddIn", False)
        Dim run As New BetaJob(Load(Act("SwoodCenterStart")), New Dictionary(Of String, Object) From {{"SOLIDWORKS", New SldWorksClass()}})
        Assert.NotNull(run.Error)

        Dim task = Guid.NewGuid.ToString
        For Each row In {({"CAB-1", "Width", "600"}), ({"CAB-1", "Height", "720"}), ({"CAB-2", "Width", "400"})}
            Sql("INSERT INTO MetaData (GUID, DPSGUID, Attribute01, Attribute02, Attribute03) VALUES (@p0, @p1, @p2, @p3, @p4)", task, Guid.NewGuid.ToString, row(0), row(1), row(2))
        Next
        Dim sw As New SldWorksClass()
        sw.LoadAddIn(GetType(SwoodDesignAddin).Assembly.Location)
        Dim job = Load(Act("SwoodCenterStart"), DatasourceStep(),
                       Act("SwoodCenterRun", "DpsTaskId", task, "Datasource", "%DS%", "ARTICLECOPY", True, "ARTICLECOPY_PATH", "/tmp/%TRIGGER%"))
        job.Trigger = "copies"
        job.LogFileId = job.GetNewLogFileId()
        run = New BetaJob(job, New Dictionary(Of String, Object) From {{"SOLIDWORKS", sw}})
        Assert.Null(run.Error)

        Dim sent = SWOODCenterServer.Received.Where(Function(q) q.m_JobData.m_ClientJobID = task).ToList
        Assert.Equal({"CAB-1:Height=720,Width=600", "CAB-2:Width=400"},
                     sent.Select(Function(q) q.m_JobData.m_SCJobArtCode & ":" & String.Join(",", q.m_JobData.m_Variables.Select(Function(v) $"{v.Item1}={v.Item2}").OrderBy(Function(s) s))).OrderBy(Function(s) s))
        Assert.All(sent, Sub(q) Assert.Equal({QueryType_e.QT_CreatePartsJob, True, "/tmp/copies"}, {q.QueryType, q.m_QueryProperties("ARTICLECOPY"), q.m_QueryProperties("ARTICLECOPY_PATH")}))
        ' the status the center gave back is logged
        Dim log = Directory.GetFiles(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SOLROTIA Software", "QuateTor", "Log"), job.LogFileId & "*.dpslog").Single
        Assert.Contains("SWOOD Center Status: Created", File.ReadAllText(log))

        ' a task whose article has no code: the center refuses the queries, and the step fails
        Dim refused = Guid.NewGuid.ToString
        Sql("INSERT INTO MetaData (GUID, DPSGUID, Attribute01, Attribute02, Attribute03) VALUES (@p0, @p1, @p2, @p3, @p4)", refused, Guid.NewGuid.ToString, "", "Width", "500")
        Assert.NotNull(New BetaJob(DatasourceStep(), Act("SwoodCenterRun", "DpsTaskId", refused, "Datasource", "%DS%")).Error)
    End Sub

End Class
