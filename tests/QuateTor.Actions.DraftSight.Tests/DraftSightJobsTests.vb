Imports System.IO
Imports Xunit
Imports QuateTor.Actions.DraftSight.Tests.JobRun

Public Class DraftSightJobsTests

    Private Shared Function DS(type As String, ParamArray props As Object()) As XElement
        Return [Step]("QuateTor.Actions.DraftSight", type, props)
    End Function

    <Fact>
    Public Sub DraftSightJob()
        Dim dir = TempDir(), drawing = Path.Combine(dir, "plan.dwg"), script = Path.Combine(dir, "s.scr"), pdf = Path.Combine(dir, "plan.pdf")
        File.WriteAllText(drawing, "SHEET Layout1" & vbCrLf & "SHEET Detail" & vbCrLf)
        File.WriteAllText(script, "LINE 0,0 400,250" & vbCrLf)
        File.WriteAllText(pdf, "old")
        Dim app As Global.DraftSight.Interop.dsAutomation.Application = Nothing
        Dim job = Load(DS("OpenDraftSight"), DS("OpenDraftSightDocument", "DocumentPath", drawing), DS("RunDraftSightScript", "ScriptPath", script),
                       DS("SaveDraftSightDocument", "DocumentPath", ""), DS("ExportDraftSightDocumentAsPDF", "DocumentPath", pdf, "Sheets", "Layout*", "PlotStyle", "mono.ctb"),
                       DS("SaveDraftSightDocument", "DocumentPath", Path.Combine(dir, "copy.dxf"), "SaveAsOption", "R2018_ASCII_DXF"),
                       DS("CloseDraftSightDocument", "File", "*"), DS("CloseDraftSight"))
        AddHandler job.AfterActionDone, Sub(s, e) app = If(app, TryCast(job.RunContext.Variable.Get("DraftSight"), Global.DraftSight.Interop.dsAutomation.Application))
        Dim run As New JobRun(job)
        Assert.Null(run.Error)
        Assert.Equal({"SHEET Layout1", "SHEET Detail", "LINE 0,0 400,250"}, File.ReadAllLines(drawing))
        Assert.Equal(File.ReadAllLines(drawing), File.ReadAllLines(Path.Combine(dir, "copy.dxf")))
        Dim printed = File.ReadAllText(pdf)
        Assert.Contains("Sheets: Layout1" & vbLf, printed)
        Assert.Contains("ISO_A3", printed)
        Assert.Contains("Landscape", printed)
        Assert.False(File.Exists(pdf & ".bak"))
        Assert.Equal({"LINE 0,0 400,250", ChrW(27)}, app.Commands)
        Assert.Empty(CType(app.GetDocuments(), Object()))
        Assert.True(app.Exited)
        Assert.Null(run.Var("DraftSight"))
    End Sub

    <Fact>
    Public Sub ExportWithoutMatchingSheetKeepsOldPdf()
        Dim dir = TempDir(), drawing = Path.Combine(dir, "plan.dwg"), pdf = Path.Combine(dir, "plan.pdf")
        File.WriteAllText(drawing, "SHEET Layout1")
        File.WriteAllText(pdf, "old")
        Dim run As New JobRun(DS("OpenDraftSight"), DS("OpenDraftSightDocument", "DocumentPath", drawing),
                              DS("ExportDraftSightDocumentAsPDF", "DocumentPath", pdf, "Sheets", "Blatt*", "PlotStyle", ""))
        Assert.Equal("Kein Blatt der Zeichnung passt zu den angegebenen Blättern.", run.Error)
        Assert.Equal("old", File.ReadAllText(pdf))
    End Sub

    <Fact>
    Public Sub ClosingANamedUnsavedDocumentWithoutUnsavedKeepsItOpen()
        Dim dir = TempDir(), drawing = Path.Combine(dir, "plan.dwg"), script = Path.Combine(dir, "s.scr")
        File.WriteAllText(drawing, "SHEET Layout1")
        File.WriteAllText(script, "LINE 0,0 400,250")
        Dim run As New JobRun(DS("OpenDraftSight"), DS("OpenDraftSightDocument", "DocumentPath", drawing), DS("RunDraftSightScript", "ScriptPath", script),
                              DS("CloseDraftSightDocument", "File", drawing, "IncludeUnsaved", False))
        Assert.Null(run.Error)
        Assert.Single(CType(CType(run.Var("DraftSight"), Global.DraftSight.Interop.dsAutomation.Application).GetDocuments(), Object()))
    End Sub

    <Fact>
    Public Sub GetOpenDraftSightNeedsRunningProgram()
        Assert.Equal("Es wurde kein laufendes DraftSight gefunden.", New JobRun(DS("GetOpenDraftSight")).Error)
        Dim exe = Path.Combine(TempDir(), "DraftSight")
        File.Copy("/bin/sleep", exe)
        Dim p = Process.Start(New ProcessStartInfo("/bin/chmod", "+x " & exe)) : p.WaitForExit()
        Dim running = Process.Start(exe, "30")
        Try
            Dim run As New JobRun(DS("GetOpenDraftSight"))
            Assert.Null(run.Error)
            Assert.IsType(Of Global.DraftSight.Interop.dsAutomation.Application)(run.Var("DraftSight"))
        Finally
            running.Kill()
        End Try
    End Sub

End Class
