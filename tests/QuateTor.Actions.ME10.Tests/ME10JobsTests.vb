Imports System.IO
Imports Xunit
Imports QuateTor.Actions.ME10.Tests.JobRun

''' <summary>
''' Tests of the ME10 steps against an ME10Server registered inside the test, which records the
''' files loaded, the commands sent and the properties written.
''' </summary>
Public Class ME10JobsTests

    Private Shared Function M(type As String, ParamArray props As Object()) As XElement
        Return [Step]("QuateTor.Actions.ME10", type, props)
    End Function

    <Fact>
    Public Sub ME10Job()
        Dim dir = TempDir(), drawing = Path.Combine(dir, "welle.mi"), border = Path.Combine(dir, "a3.mi")
        File.WriteAllText(drawing, "") : File.WriteAllText(border, "")
        ' The server lives only inside this Using block; the checks after it show how the steps
        ' fail when no server answers.
        Using server As New Global.ME10.ME10Server()
            server.Register()
            ' SendCommand takes its command text from SaveFilePath; WaitForJobsDone stores the
            ' time it waited in the variable WAITED.
            Dim run As New JobRun(M("clsME10Loadfile", "FilePath", drawing), M("clsME10LoadDrawingborderCentered", "BorderFilePath", border),
                                  M("clsME10ModelFreistellen"), M("clsME10SendCommand", "SaveFilePath", "WINDOW FIT"),
                                  M("clsME10SheetScaleToProperty", "PropertyName", "Massstab"), M("clsME10WriteProperty", "PropertyName", "Benennung", "PropertyValue", "Welle"),
                                  M("clsME10SaveAsDXF", "DXFPath", Path.Combine(dir, "w.dxf")), M("clsME10SaveAsPDF", "PDFPath", Path.Combine(dir, "w.pdf"), "WithColors", "False"),
                                  M("clsME10SaveAsBMP", "BMPPath", Path.Combine(dir, "w.bmp")), M("clsME10SaveAsTif", "TIFPath", Path.Combine(dir, "w.tif")),
                                  M("clSME10WaitForJobsDone", "MinWait", "200", "MaxWait", "2000", "WAITTIME", "%WAITED%"))
            Assert.Null(run.Error)
            Assert.IsType(Of NDde.Client.DdeClient)(run.Var("ME10"))
            Assert.Equal({drawing, border}, server.Loaded)
            Assert.Contains("LOAD '" & border & "' Rahmen_ref_Mitte", server.Commands)
            Assert.Contains("WINDOW FIT", server.Commands)
            ' SaveAsPDF with WithColors False is expected to send Plot_black_and_white.
            Assert.Contains("Plot_black_and_white", server.Commands)
            Assert.Equal("Welle", server.Properties("Benennung"))
            Assert.Equal("mastab", server.Properties("Massstab"))
            For Each f In {"w.dxf", "w.pdf", "w.bmp", "w.tif"}
                Assert.True(File.Exists(Path.Combine(dir, f)), f)
            Next
            ' The time waited must lie between MinWait 200 and MaxWait 2000.
            Assert.InRange(CDbl(run.Var("WAITED")), 200, 2000)
            Dim missing = Path.Combine(dir, "fehlt.mi")
            ' For a missing file the server does not process the LOAD command, and the error
            ' quotes that command.
            Assert.Equal("The server did not process the command: LOAD '" & missing & "'", New JobRun(M("clsME10Loadfile", "FilePath", missing)).Error)
        End Using
        ' Once the server is disposed, the client can no longer connect to the ME10 service on
        ' topic System.
        Assert.Equal("The client failed to connect to ME10|System.", New JobRun(M("clsME10Loadfile", "FilePath", drawing)).Error)
        ' An empty ME10 property names no connection variable and is refused.
        Assert.Equal("Es ist keine Variable für die ME10-Verbindung angegeben.", New JobRun(M("clsME10Loadfile", "ME10", "", "FilePath", drawing)).Error)
    End Sub

End Class
