Imports System.IO
Imports System.Xml.Linq
Imports Microsoft.Win32
Imports QuateTor
Imports Xunit

Public Class TopsWorksJobTests

    ''' <summary>What the add-in's installer registers: its class id with the file of its assembly.</summary>
    Shared Sub New()
        ' Runs once before any test of the class. It registers the add-in's class id in the 64-bit
        ' registry view with a file URL to the add-in DLL beside the test assembly.
        Dim dll = Path.Combine(Path.GetDirectoryName(GetType(Global.TopsWorks.TopsWorksAddIn).Assembly.Location), "TopsWorks.AddIn.dll")
        Using key = RegistryKey.OpenBaseKey(RegistryHive.ClassesRoot, RegistryView.Registry64).CreateSubKey("CLSID\{5A9D1D67-E100-490E-AEE0-13FF4E1C59FD}\InprocServer32\1.0")
            key.SetValue("CodeBase", "file:///" & dll)
        End Using
    End Sub

    ''' <summary>
    ''' Writes the steps as a job file after an OpenSWX and an OpenDoc of part, runs it
    ''' synchronously, and returns the error that Completed reports, or Nothing when the job
    ''' succeeds.
    ''' </summary>
    Private Shared Function Run(part As String, ParamArray steps As (Assembly As String, Type As String, Props As String())()) As Exception
        Dim root As New XElement("SOLROTIAJob", New XAttribute("Version", "7"), New XAttribute("Culture", "en-US"))
        Dim all = {("QuateTor.Actions.SolidWorks", "OpenSWX", {"AddIns", "False"}), ("QuateTor.Actions.SolidWorks", "OpenDoc", {"FilePath", part})}.Concat(steps).ToArray()
        For i = 0 To all.Length - 1
            Dim p As New XElement("Properties")
            ' Props are name/value pairs read two at a time, so they need an even count.
            For j = 0 To all(i).Item3.Length - 1 Step 2
                p.Add(New XElement(all(i).Item3(j), all(i).Item3(j + 1)))
            Next
            ' IDs count from 0 in step order, and the Title repeats the action type.
            root.Add(New XElement("Action", New XElement("ID", i), New XElement("Parent", ""), New XElement("Title", all(i).Item2), New XElement("Enabled", "True"),
                                  New XElement("AssemblyName", all(i).Item1), New XElement("ActionType", all(i).Item2), p))
        Next
        ' The job file sits next to the part with the same base name.
        Dim file = Path.ChangeExtension(part, ".dpsjob")
        root.Save(file)
        Dim job = JobFile.Load(file, False)
        ' With Async False, Run returns only after Completed has set err.
        job.Async = False
        Dim err As Exception = Nothing
        AddHandler job.Completed, Sub(s, e) err = e.Error
        job.Run()
        Return err
    End Function

    Private Shared Function Part(sheetMetal As Boolean) As String
        Dim file = Path.Combine(Path.GetTempPath(), "tw-" & Guid.NewGuid().ToString("N") & ".SLDPRT")
        Dim xml = <Document Type="1"><Configuration Name="Default"/></Document>
        ' Only the sheet-metal variant gets this feature. The second check of the error test runs
        ' the geo export on a part without it.
        If sheetMetal Then xml.Add(<Feature Name="Sheet-Metal1" Type="SheetMetal"/>)
        xml.Save(file)
        Return file
    End Function

    Private Shared Function Tw(type As String, ParamArray props As String()) As (String, String, String())
        ' Every add-in step gets the Version property first, before its own properties.
        Return ("QuateTor.Actions.TopsWorks", type, {"Version", "TopsWorks2024"}.Concat(props).ToArray())
    End Function

    <Fact>
    Public Sub BendParametersTablesAndGeoExport()
        Dim file = Part(True)
        Dim geo = Path.ChangeExtension(file, ".geo")
        ' The bend steps run insert before update. SaveDoc comes last so the properties the
        ' inserts added are in the file read back below.
        Dim err = Run(file, Tw("InsertBendParameter"), Tw("UpdateBendParameter"), Tw("InsertBendTable"), Tw("UpdateBendTable"),
                      Tw("GeoExport", "FilePath", geo, "OutputPath", "%GEO%"), ("QuateTor.Actions.SolidWorks", "SaveDoc", {}))
        Assert.Null(err)
        Assert.True(IO.File.Exists(geo))
        Dim names = XElement.Load(file).Elements("Property").Select(Function(p) p.@Name).ToArray()
        Assert.Contains("TopsWorks BendParameter", names)
        Assert.Contains("TopsWorks BendTable", names)
    End Sub

    <Fact>
    Public Sub AddinErrorsEndTheJob()
        ' A bend table update without an earlier insert ends the job with an error. So does a geo
        ' export from a part without sheet metal and with an empty FilePath.
        Assert.NotNull(Run(Part(True), Tw("UpdateBendTable")))
        Assert.NotNull(Run(Part(False), Tw("GeoExport", "FilePath", "", "OutputPath", "%GEO%")))
    End Sub

End Class
