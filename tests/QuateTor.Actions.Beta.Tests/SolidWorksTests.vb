Imports System.IO
Imports Xunit
Imports QuateTor.Actions.Beta.Tests.BetaJob

''' <summary>The CAD actions on files of the host stand-in, opened and saved by the SolidWorks plug-in's steps.</summary>
Public Class SolidWorksTests

    ''' <summary>
    ''' Lists every file below dir as a path relative to it. The ordinal sort puts uppercase before
    ''' lowercase, so P_Cabinet_1 precedes parts and .SLDPRT precedes .slddrw, which fixes the
    ''' expected order below.
    ''' </summary>
    Private Shared Function Files(dir As String) As String()
        Return Directory.GetFiles(dir, "*", SearchOption.AllDirectories).Select(Function(f) f.Substring(dir.Length + 1)).OrderBy(Function(f) f, StringComparer.Ordinal).ToArray
    End Function

    <Fact>
    Public Sub PackAndGoCopiesAssemblyPartsAndDrawings()
        Dim dir = TempDir()
        Directory.CreateDirectory(Path.Combine(dir, "parts"))
        Dim part = Path.Combine(dir, "parts", "Side.SLDPRT")
        ' The drawing shares the part's folder and base name, and IncludeDrawings takes it along
        ' with the part.
        Call <Document Type="1"><Configuration Name="Default"/></Document>.Save(part)
        Call <Document Type="3"><Sheet Name="Sheet1"/></Document>.Save(Path.ChangeExtension(part, ".slddrw"))
        Dim asm = Path.Combine(dir, "Cabinet.SLDASM")
        ' The assembly points at the part by its full path through a Component, and PackAndGo
        ' follows that link.
        Call <Document Type="2"><Configuration Name="Default"/><Component Name="Side-1" Path=<%= part %>/></Document>.Save(asm)
        Dim target = Path.Combine(TempDir(), "pack")
        ' OpenDoc makes the assembly the document PackAndGo works on. Prefix and suffix wrap each
        ' base name, and FlattenToSingleFolder False keeps the parts subfolder.
        Dim run As New BetaJob(Sw("OpenSWX", "AddIns", "False"), Sw("OpenDoc", "FilePath", asm),
                               Act("PackAndGo", "SaveDirectoryOrZip", target, "AddPrefix", "P_", "AddSuffix", "_1", "IncludeDrawings", True, "FlattenToSingleFolder", False))
        Assert.Null(run.Error)
        Assert.Equal({"P_Cabinet_1.SLDASM", Path.Combine("parts", "P_Side_1.SLDPRT"), Path.Combine("parts", "P_Side_1.slddrw")}, Files(target))
    End Sub

    ''' <summary>Each sheet gets the format of its paper size; a sheet already on it goes over the shipped dummy format first;
    ''' a size with no format stays; a format file that is missing fails the step.</summary>
    <Fact>
    Public Sub ReplaceSheetFormatBySize()
        Dim dir = TempDir()
        ' Empty files are enough, because the format files only have to exist.
        Dim a4 = Path.Combine(dir, "a4.slddrt"), a3 = Path.Combine(dir, "a3.slddrt")
        File.WriteAllText(a4, "") : File.WriteAllText(a3, "")
        Dim drw = Path.Combine(dir, "Cabinet.SLDDRW")
        ' By the expected result, S1's size takes FormatA4q, S2 already carries the A3 format, and
        ' no format is given for S3's size, so S3 keeps free.slddrt.
        Call <Document Type="3">
                 <Sheet Name="S1" PaperSize="6" Template="old.slddrt"/>
                 <Sheet Name="S2" PaperSize="8" Template=<%= a3 %>/>
                 <Sheet Name="S3" PaperSize="12" Template="free.slddrt"/>
             </Document>.Save(drw)
        ' Only the A4 format varies between the two runs. SaveDoc writes the sheets back so the
        ' file can be checked.
        Dim replace = Function(formatA4 As String) New BetaJob(Sw("OpenSWX", "AddIns", "False"), Sw("OpenDoc", "FilePath", drw),
                                                              Act("ReplaceSheetFormat", "FormatA4q", formatA4, "FormatA3", a3), Sw("SaveDoc"))
        Dim run = replace(a4)
        Assert.Null(run.Error)
        Assert.Equal({a4, a3, "free.slddrt"}, XElement.Load(drw).Elements("Sheet").Select(Function(s) s.@Template))

        ' This run opens the drawing the first run saved. A missing format file fails the step,
        ' and the file still holds what the first run wrote.
        run = replace(Path.Combine(dir, "missing.slddrt"))
        Assert.NotNull(run.Error)
        Assert.Equal(a4, XElement.Load(drw).Elements("Sheet").First.@Template)
    End Sub

    ''' <summary>All configurations, then the active one only.</summary>
    <Fact>
    Public Sub SetMaterialOnAllOrActiveConfiguration()
        Dim part = Path.Combine(TempDir(), "Board.SLDPRT")
        ' The part has two configurations, and Default is active when the part is opened.
        Call <Document Type="1" ActiveConfiguration="Default"><Configuration Name="Default"/><Configuration Name="Long"/></Document>.Save(part)
        ' With AllConfigs, Oak goes to both configurations. After the switch to Long, the second
        ' SetMaterial writes Steel to Long only, so Default keeps Oak.
        Dim run As New BetaJob(Sw("OpenSWX", "AddIns", "False"), Sw("OpenDoc", "FilePath", part),
                               Act("SetMaterial", "MaterialName", "Oak", "MaterialDataBaseName", "Woods", "AllConfigs", True),
                               Sw("SwitchConfiguration", "Configuration", "Long"),
                               Act("SetMaterial", "MaterialName", "Steel", "MaterialDataBaseName", "Metals.SLDMAT", "AllConfigs", False),
                               Sw("SaveDoc"))
        Assert.Null(run.Error)
        ' The database name gains .sldmat when it has no extension (Woods becomes Woods.sldmat),
        ' while Metals.SLDMAT is kept as given.
        Assert.Equal({"Default:Oak:Woods.sldmat", "Long:Steel:Metals.SLDMAT"},
                     XElement.Load(part).Elements("Configuration").Select(Function(c) $"{c.@Name}:{c.@Material}:{c.@MaterialDatabase}"))
    End Sub

End Class
