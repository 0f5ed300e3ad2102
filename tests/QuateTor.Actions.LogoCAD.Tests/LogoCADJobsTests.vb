Imports System.IO
Imports Xunit
Imports QuateTor.Actions.LogoCAD.Tests.JobRun

''' <summary>
''' Tests of the LogoCAD job steps, run through JobRun against the GaldaBex.clsLogoCAD class, and of
''' that class when it is called directly.
''' </summary>
Public Class LogoCADJobsTests

    ''' <summary>
    ''' Builds a step of the QuateTor.Actions.LogoCAD actions; props are passed on to [Step] as
    ''' alternating property names and values.
    ''' </summary>
    Private Shared Function LC(type As String, ParamArray props As Object()) As XElement
        Return [Step]("QuateTor.Actions.LogoCAD", type, props)
    End Function

    ''' <summary>Runs the steps with the drawing open in LogoCAD from the first step after CreateInstance on.</summary>
    Private Shared Function RunWithOpen(drawing As String, ParamArray steps As XElement()) As JobRun
        Dim job = Load(steps)
        ' The lambda captures the drawing parameter, so setting it to Nothing after the first
        ' OpenDoc stops every later step from opening the drawing again.
        AddHandler job.BeforeActionStart, Sub(s, e)
                                              Dim lc = TryCast(job.RunContext.Variable.Get("LogoCAD"), GaldaBex.clsLogoCAD)
                                              If lc IsNot Nothing AndAlso drawing IsNot Nothing Then lc.OpenDoc(drawing, 0) : drawing = Nothing
                                          End Sub
        Return New JobRun(job)
    End Function

    <Fact>
    Public Sub LogoCADJob()
        ' target ends in .x; each SaveFileAs puts the format name in place of that extension,
        ' which is what the ChangeExtension check below looks for.
        Dim dir = TempDir(), drawing = Path.Combine(dir, "plan.zei"), target = Path.Combine(dir, "out", "plan.x")
        ' The drawing holds one block property line; WriteProperty with BlockName TITLE,
        ' Eigenschaft NR and Value 42 must turn it into TITLE..NR=42.
        File.WriteAllText(drawing, "TITLE..NR=1")
        Dim run = RunWithOpen(drawing, LC("clsLOGOCAD_CreateInstance"),
                              LC("clsLOGOCAD_WriteProperty", "FilePath", drawing, "BlockName", "TITLE", "Eigenschaft", "NR", "Value", "42"),
                              LC("clsLOGOCAD_SaveFileAs", "TargetPath", target, "Format", "TIF"),
                              LC("clsLOGOCAD_SaveFileAs", "TargetPath", target, "Format", "DXF"),
                              LC("clsLOGOCAD_SaveFileAs", "TargetPath", target, "Format", "DWG"),
                              LC("clsLOGOCAD_SaveFileAs", "TargetPath", target, "Format", "PDF"),
                              LC("clsLOGOCAD_SaveFile", "FilePath", drawing),
                              LC("clsLOGOCAD_CloseFile", "FilePath", drawing, "SaveFiles", "True"))
        Assert.Null(run.Error)
        Assert.Equal({"TITLE..NR=42"}, File.ReadAllLines(drawing))
        ' The PDF export is looked for under a lower-case extension, the other formats under the
        ' format name as given.
        For Each ext In {"TIF", "DXF", "DWG", "pdf"}
            Assert.True(File.Exists(Path.ChangeExtension(target, ext)), ext)
        Next
        ' The LogoCAD variable still holds the instance after CloseFile.
        Assert.IsType(Of GaldaBex.clsLogoCAD)(run.Var("LogoCAD"))
    End Sub

    <Fact>
    Public Sub ClosedOrMissingDrawingIsRefused()
        Dim dir = TempDir(), drawing = Path.Combine(dir, "plan.zei")
        ' The handler opens this empty drawing, then CloseAllFiles closes it, so WriteProperty
        ' finds it no longer open.
        File.WriteAllText(drawing, "")
        Dim run = RunWithOpen(drawing, LC("clsLOGOCAD_CreateInstance"), LC("clsLOGOCAD_CloseAllFiles"),
                              LC("clsLOGOCAD_WriteProperty", "FilePath", drawing, "BlockName", "B", "Eigenschaft", "A", "Value", "1"))
        Assert.Equal("clsLogoCAD.WriteProperty: File not open: " & drawing, run.Error)
        ' With no CreateInstance step the LogoCAD variable holds no object, so SaveFile fails
        ' before it looks at the path.
        run = New JobRun(LC("clsLOGOCAD_SaveFile", "FilePath", Path.Combine(dir, "fehlt.zei")))
        Assert.Equal("Die Variable enthält kein LogoCAD-Objekt.", run.Error)
        run = New JobRun(LC("clsLOGOCAD_CreateInstance"), LC("clsLOGOCAD_SaveFile", "FilePath", Path.Combine(dir, "fehlt.zei")))
        ' Only the start of the message is checked.
        Assert.StartsWith("Die Datei wurde nicht gefunden.", run.Error)
    End Sub

    <Fact>
    Public Sub SaveAsExportsTheNamedDrawing()
        Dim dir = TempDir(), a = Path.Combine(dir, "a.zei"), b = Path.Combine(dir, "b.zei")
        File.WriteAllText(a, "") : File.WriteAllText(b, "")
        Dim lc As New GaldaBex.clsLogoCAD()
        ' b is opened last, yet the export text names a: SaveAs exports the drawing named by its
        ' first argument.
        lc.OpenDoc(a, 0) : lc.OpenDoc(b, 0)
        lc.SaveAs(a, Path.Combine(dir, "a.x"), GaldaBex.clsLogoCAD.eOutPutFormat.DXF)
        Assert.Equal("DXF export of " & a, File.ReadAllText(Path.Combine(dir, "a.DXF")))
    End Sub

    <Fact>
    Public Sub SecondQuitLeavesOtherLogoCADRunning()
        Dim lc As New GaldaBex.clsLogoCAD()
        ' Quit(True) comes first, so the Quit(False) below is a second quit on the same instance.
        lc.Quit(True)
        ' Instances of other tests started their LogoCAD: collected, they quit it and end every lcwine.
        GC.Collect() : GC.WaitForPendingFinalizers()
        Dim other = Path.Combine(TempDir(), "lcwine")
        ' The copy of /bin/sleep runs under the name lcwine for 30 seconds.
        File.Copy("/bin/sleep", other)
        Using p = Process.Start(other, "30")
            lc.Quit(False)
            ' WaitForExit(500) returns False while the process still runs half a second after
            ' Quit(False); Kill then ends it.
            Assert.False(p.WaitForExit(500))
            p.Kill()
        End Using
    End Sub

End Class
