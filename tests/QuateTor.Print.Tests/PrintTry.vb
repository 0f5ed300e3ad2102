Imports System.IO
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports QuateTor.Print

''' <summary>
''' What the print tests share: a PDF with pages of given sizes, and a print configuration that
''' routes DIN A4 to the printer "Office" (paper "US Letter") and A3 to "Plotter" ("Tabloid"); A2 has
''' no output format of its own. The printers are the test printers of printers.sh.
''' </summary>
Friend Module PrintTry

    Public Function MakePdf(file As String, ParamArray sizesMm As Double()()) As String
        Using doc As New PdfDocument()
            For Each s In sizesMm
                Dim page = doc.AddPage()
                page.Width = PdfSharp.Drawing.XUnit.FromMillimeter(s(0))
                page.Height = PdfSharp.Drawing.XUnit.FromMillimeter(s(1))
            Next
            doc.Save(file)
        End Using
        Return file
    End Function

    Public Function NewInputFormat(name As String, w As Double, h As Double) As InputFormat
        Return New InputFormat With {.Name = name, .MinWidth = w - 10, .MaxWidth = w + 10, .MinHeight = h - 10, .MaxHeight = h + 10}
    End Function

    Public Function NewOutputFormat(name As String, printer As String, paper As String) As OutputFormat
        Dim f As New OutputFormat With {.Name = name, .Printer = printer}
        f.PaperSizeName = paper
        Return f
    End Function

    ''' <summary>User "tester" of group "Staff", whose standard output group "Default" assigns A4 and A3.</summary>
    Public Function MakeConfiguration() As PrintConfiguration
        Dim cfg As New PrintConfiguration
        cfg.InputFormats.AddRange({NewInputFormat("A4", 210, 297), NewInputFormat("A3", 297, 420), NewInputFormat("A2", 420, 594)})
        cfg.OutputFormats.AddRange({NewOutputFormat("Small", "Office", "US Letter"), NewOutputFormat("Large", "Plotter", "Tabloid")})
        Dim og As New OutputGroup(cfg) With {.Name = "Default"}
        cfg.OutputGroups.Add(og)
        og.Assignments.First(Function(a) a.InputFormat.Name = "A4").OutputFormat = cfg.OutputFormats(0)
        og.Assignments.First(Function(a) a.InputFormat.Name = "A3").OutputFormat = cfg.OutputFormats(1)
        Dim g As New Group(cfg) With {.Name = "Staff", .StandardOutputGroup = og}
        cfg.Groups.Add(g)
        cfg.Users.Add(New User(cfg) With {.Name = "tester", .Group = g})
        Return cfg
    End Function

End Module
