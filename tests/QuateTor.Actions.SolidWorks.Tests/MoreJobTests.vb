Imports System.IO
Imports System.Xml.Linq
Imports Xunit

Public Class MoreJobTests

    ''' <summary>
    ''' Each call makes its own folder under the temp path, so files with the same name from
    ''' different tests never collide. The returned path is the given name inside that folder.
    ''' </summary>
    Private Shared Function Temp(name As String, xml As XElement) As String
        Dim dir = Path.Combine(Path.GetTempPath(), "sw-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim file = Path.Combine(dir, name)
        ' When xml is Nothing, no file is written and only the path comes back. The macro test
        ' uses this for a file that does not exist, and the picture test uses it for a fresh
        ' folder for its images.
        xml?.Save(file)
        Return file
    End Function

    <Fact>
    Public Sub AssemblyComponentsAndLayers()
        ' The assembly holds three Component elements, one nested under Plate-1. The count of
        ' three checked below relies on this.
        Dim asm = Temp("Assem.SLDASM", <Document Type="2">
                                           <Configuration Name="Default"/>
                                           <Component Name="Plate-1" Path="Plate.SLDPRT"><Component Name="Bolt-1" Path="Bolt.SLDPRT"/></Component>
                                           <Component Name="Plate-2" Path="Plate.SLDPRT"/>
                                           <Layer Name="Dims" Visible="true"/>
                                       </Document>)
        ' GetComponents with TopLevelOnly False also reaches the nested Bolt-1, giving a row each
        ' for Plate-1, Bolt-1 and Plate-2 in COMPS. The component to suppress is addressed as its
        ' instance name joined by @ to the assembly's file name without extension.
        Dim run As New JobRun(JobRun.Sw("OpenSWX", "AddIns", "True"), JobRun.Sw("OpenDoc", "FilePath", asm),
                              JobRun.Sw("GetComponents", "TopLevelOnly", "False", "Components", "%COMPS%"),
                              JobRun.Sw("SuppressComponent", "Component", "Bolt-1@Assem", "SuppressionState", "Suppressed"),
                              JobRun.Sw("ChangeLayerVisibleState", "Name", "Dims", "Show", "False"),
                              JobRun.Sw("SaveDoc"), JobRun.Sw("CloseSWX", "StopAllSolidWorks", "True"))
        Assert.Null(run.Completed?.Error)
        Assert.Equal(3, CType(run.Var("COMPS"), DataTable).Rows.Count)
        ' SaveDoc without a path wrote back to the opened file, so the checks load the same path
        ' again.
        Dim saved = XElement.Load(asm)
        ' Single searches all descendants and finds the nested Bolt-1, so this also proves the
        ' suppression reached a child component and not only a top-level one.
        Assert.Equal("0", saved.Descendants("Component").Single(Function(c) c.@Name = "Bolt-1").@Suppression)
        ' The layer's visibility is written back in lowercase.
        Assert.Equal("false", saved.Element("Layer").@Visible)
    End Sub

    <Fact>
    Public Sub RenameAndDeleteProperties()
        Dim part = Temp("P.SLDPRT", <Document Type="1">
                                        <Property Name="Old" Type="30" Value="x"/><Property Name="TmpA" Type="30" Value="1"/><Property Name="TmpB" Type="30" Value="2"/><Property Name="Keep" Type="30" Value="3"/>
                                        <Configuration Name="Default"/>
                                    </Document>)
        ' Rename runs before delete so that the exclusion New protects the renamed property. Name
        ' "*" selects every other property, so TmpA, TmpB and Keep are removed and only New is
        ' left.
        Dim run As New JobRun(JobRun.Sw("OpenSWX", "AddIns", "False"), JobRun.Sw("OpenDoc", "FilePath", part),
                              JobRun.Sw("RenameProperty", "Name", "Old", "NewName", "New"),
                              JobRun.Sw("DeleteProperty", "Name", "*", "Exclusion", "New"),
                              JobRun.Sw("SaveDoc"), JobRun.Sw("CloseSWX", "StopAllSolidWorks", "True"))
        Assert.Null(run.Completed?.Error)
        Dim names = XElement.Load(part).Elements("Property").Select(Function(p) p.@Name).ToArray()
        Assert.Equal({"New"}, names)
        ' An exclusion is a Like pattern that the property names are matched against.
        part = Temp("W.SLDPRT", <Document Type="1"><Property Name="TmpA" Type="30" Value="1"/><Property Name="Keep" Type="30" Value="3"/><Configuration Name="Default"/></Document>)
        ' Here the exclusion Ke* spares Keep while the wildcard removes TmpA.
        run = New JobRun(JobRun.Sw("OpenSWX", "AddIns", "False"), JobRun.Sw("OpenDoc", "FilePath", part),
                         JobRun.Sw("DeleteProperty", "Name", "*", "Exclusion", "Ke*"), JobRun.Sw("SaveDoc"), JobRun.Sw("CloseSWX", "StopAllSolidWorks", "True"))
        Assert.Equal({"Keep"}, XElement.Load(part).Elements("Property").Select(Function(p) p.@Name).ToArray())
    End Sub

    <Fact>
    Public Sub ApplicationCheckAndProcess()
        ' GetOpenSwx stores the running application object in OTHER. CheckSWX is handed that same
        ' object and reports its state in OK.
        Dim run As New JobRun(JobRun.Sw("OpenSWX", "AddIns", "False"), JobRun.Sw("GetOpenSwx", "SolidWorks", "%OTHER%"),
                              JobRun.Sw("CheckSWX", "SolidWorks", "%OTHER%", "OK", "%OK%"),
                              JobRun.Sw("GetPIDFromSWX", "Variable", "%PID%"), JobRun.Sw("CloseSWX", "StopAllSolidWorks", "True"))
        Assert.Null(run.Completed?.Error)
        Assert.IsAssignableFrom(Of Global.SolidWorks.Interop.sldworks.SldWorks)(run.Var("OTHER"))
        Assert.Equal(True, CBool(run.Var("OK")))
        ' The application answering here runs inside the test's own process, so its process id
        ' equals the test's.
        Assert.Equal(Process.GetCurrentProcess().Id, CInt(run.Var("PID")))
    End Sub

    <Fact>
    Public Sub ExportsWithTheirOptions()
        ' The drawing has two sheets, which gives the two TIFF files counted below, one per sheet.
        Dim drw = Temp("D.SLDDRW", <Document Type="3"><Sheet Name="S1"/><Sheet Name="S2"/></Document>)
        Dim dir = Path.GetDirectoryName(drw)
        ' The STEP file written is opened again (imported with the host's STEP import options).
        Dim run As New JobRun(JobRun.Sw("OpenSWX", "AddIns", "False"), JobRun.Sw("OpenDoc", "FilePath", drw),
                              JobRun.Sw("CreateTiff", "SolidWorks", "SOLIDWORKS", "Folder", dir),
                              JobRun.Sw("PDFExportOptions", "SolidWorks", "SOLIDWORKS", "GeometryDpi", "Dpi300"),
                              JobRun.Sw("SaveDoc", "FilePath", Path.Combine(dir, "D.pdf")),
                              JobRun.Sw("StepExportoptions"), JobRun.Sw("SaveDoc", "FilePath", Path.Combine(dir, "D.step")),
                              JobRun.Sw("OpenDoc", "FilePath", Path.Combine(dir, "D.step")), JobRun.Sw("CloseSWX", "StopAllSolidWorks", "True"))
        ' SaveDoc with a path writes a new file whose format follows the extension. The files'
        ' first bytes show a PDF header for D.pdf and the ISO 10303-21 header for D.step.
        Assert.Null(run.Completed?.Error)
        Assert.Equal(2, Directory.GetFiles(dir, "*.tif").Length)
        Assert.StartsWith("%PDF-", File.ReadAllText(Path.Combine(dir, "D.pdf")))
        Assert.StartsWith("ISO-10303-21;", File.ReadAllText(Path.Combine(dir, "D.step")))
    End Sub

    <Fact>
    Public Sub MacroAndRebuildErrorsEndTheJob()
        ' The feature marked with an error is what makes the Rebuild step below fail.
        Dim part = Temp("R.SLDPRT", <Document Type="1"><Configuration Name="Default"/><Feature Name="Cut1" Type="Cut" Error="1"/></Document>)
        ' No file is written, so the macro path points at a missing file and RunMacro ends the job
        ' with an error.
        Dim macro = Temp("m.swp", Nothing)
        Dim run As New JobRun(JobRun.Sw("OpenSWX", "AddIns", "False"), JobRun.Sw("OpenDoc", "FilePath", part),
                              JobRun.Sw("RunMacro", "FilePath", macro, "MacroModule", "m", "MacroSub", "main"))
        Assert.NotNull(run.Completed?.Error)
        Dim rebuild As New JobRun(JobRun.Sw("OpenSWX", "AddIns", "False"), JobRun.Sw("OpenDoc", "FilePath", part), JobRun.Sw("Rebuild"))
        Assert.NotNull(rebuild.Completed?.Error)
    End Sub

    <Fact>
    Public Sub ComparePicturesCountsDifferences()
        Dim a = Temp("a.png", Nothing), b = Path.Combine(Path.GetDirectoryName(a), "b.png"), result = Path.Combine(Path.GetDirectoryName(a), "diff.png")
        ' All pixels of a new bitmap start the same, so a and b differ only in the two pixels set
        ' red after a was saved.
        Using bmp As New Drawing.Bitmap(20, 10)
            bmp.Save(a, Drawing.Imaging.ImageFormat.Png)
            bmp.SetPixel(3, 3, Drawing.Color.Red)
            bmp.SetPixel(4, 3, Drawing.Color.Red)
            bmp.Save(b, Drawing.Imaging.ImageFormat.Png)
        End Using
        ' Both comparisons write to the same result path, and the count checked below stays 2. A
        ' repeated comparison therefore replaces the earlier count rather than adding to it.
        Dim run As New JobRun(JobRun.Sw("ComparePicture", "Picture1", a, "Picture2", b, "ResultPicture", result),
                              JobRun.Sw("ComparePicture", "Picture1", a, "Picture2", b, "ResultPicture", result))
        Assert.Null(run.Completed?.Error)
        Assert.True(File.Exists(result))
        ' The RunInfo entry maps each result picture's path to its count of differences. The
        ' pixels at (3,3) and (4,3) give 2.0.
        Assert.Equal(2.0, CType(run.Job.RunContext.RunInfo("Zeichnungsfehler"), Dictionary(Of String, Double))(result))
    End Sub

End Class
