Imports System.IO
Imports QuateTor.JobList
Imports SOLROTIA.FrameWork.Common.SOLROTIATools

''' <summary>
''' A job list database for a test: the SQL Server stand-in in-process on a free port, a global
''' configuration in a temporary folder pointing at it, the QuateTor server's tables (JOBLIST) as the
''' server creates them and the job list's own tables as the admin tool's database check creates them.
''' </summary>
Public Class JobListDatabase
    Implements IDisposable

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "joblist-tests-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly _server As New Global.SqlServer.TdsServer(0, Path.Combine(Folder, "data"))

    Public Sub New()
        _server.Start()
        Directory.CreateDirectory(Folder)
        JobListSettings.PathToConfig = Folder
        JobListSettings.Save()
        Dim settings = JobListSettings.GlobalSettings
        settings.Server = "127.0.0.1," & _server.Port
        settings.Database = "JobList"
        settings.Password = "x"
        settings.Save()
        Dim ex As Exception = Nothing
        If Database.Create(settings.Server, "JobList", False, "sa", "x", Database.SolrotiaTool.Server, ex) <> Database.Result.OK Then Throw ex
        If Not JobListSettings.Datasource.DbCheckOrCreate(DataSourceJobList.DbCheck.CheckAndCreateWithMessage) Then Throw New InvalidOperationException("No job list tables.")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _server.Stop()
        SqlClient.SqlConnection.ClearAllPools()
    End Sub

End Class
