Imports QuateTor.Print
Imports Xunit

''' <summary>PrintPreparations picks the output format of each page by the configuration's rules.</summary>
Public Class ResolverTests

    ''' <summary>A document of pages with sizes in mm that keeps the pages it is asked to print.</summary>
    Private Class Document
        Implements IPrintDocument
        Public ReadOnly Printed As New List(Of IPrintDocument.PrintDocumentPage)
        Public ReadOnly Property Pages As New List(Of IPrintDocument.PrintDocumentPage) Implements IPrintDocument.Pages
        Public Sub New(ParamArray sizes As Double()())
            For i = 0 To sizes.Length - 1
                Pages.Add(New IPrintDocument.PrintDocumentPage With {.Page = i + 1, .Width = sizes(i)(0), .Height = sizes(i)(1)})
            Next
        End Sub
        Public Sub Load(file As String) Implements IPrintDocument.Load
        End Sub
        Public Sub Close() Implements IPrintDocument.Close
        End Sub
        Public Sub PrintPage(page As IPrintDocument.PrintDocumentPage) Implements IPrintDocument.PrintPage
            Printed.Add(page)
        End Sub
    End Class

    Private Shared Function Run(control As String, page As String, copies As Short, ParamArray sizes As Double()()) As Document
        Dim file = IO.Path.GetTempFileName()
        Dim cfg = MakeConfiguration()
        ' group "Staff" converts A2 pages to A3 where no output format is assigned
        cfg.Groups(0).Assignments.First(Function(a) a.InputFormat.Name = "A2").AlternativeInputFormat = cfg.InputFormats(1)
        cfg.Save(file)
        Dim prep As New PrintPreparations With {.User = "tester", .OutputControl = control, .Page = page, .Copies = copies}
        Assert.True(prep.Load(file))
        Dim doc As New Document(sizes)
        prep.Run(doc)
        Return doc
    End Function

    Private Shared Function Formats(doc As Document) As String()
        Return doc.Printed.Select(Function(p) $"{p.Page}:{p.OutputFormat.Name}:{p.Copies}").ToArray()
    End Function

    <Fact>
    Public Sub PagesAreRoutedBySizeAssignmentAndNextSmallerFormat()
        ' A4 and A3 by the output group's assignments, the unassigned A2 by its group's alternative (A3)
        Assert.Equal({"1:Small:3", "2:Large:3", "3:Large:3"}, Formats(Run("", "", 3, {205, 300}, {297, 420}, {420, 594})))
        ' zero copies print once; Page prints only that page
        Assert.Equal({"2:Large:1"}, Formats(Run("", "2", 0, {210, 297}, {297, 420})))
    End Sub

    <Fact>
    Public Sub OutputControlChoosesTheFormat()
        ' an output format name is used for every page
        Assert.Equal({"1:Large:1", "2:Large:1"}, Formats(Run("large", "", 1, {210, 297}, {297, 420})))
        ' an input format name is used instead of the page size
        Assert.Equal({"1:Small:1"}, Formats(Run("A4", "", 1, {420, 594})))
        ' "Alternative" converts by the group's alternative first
        Assert.Equal({"1:Large:1"}, Formats(Run("Alternative", "", 1, {420, 594})))
    End Sub

    ''' <summary>A named output group (any case) replaces the user's standard one; an unknown name fails.</summary>
    <Fact>
    Public Sub NamedOutputGroupIsUsed()
        Dim cfg = MakeConfiguration()
        Dim og As New OutputGroup(cfg) With {.Name = "Plot"}
        cfg.OutputGroups.Add(og)
        og.Assignments.First(Function(a) a.InputFormat.Name = "A4").OutputFormat = cfg.OutputFormats(1)
        Dim file = IO.Path.GetTempFileName()
        cfg.Save(file)
        Dim prep As New PrintPreparations With {.User = "tester", .OutputGroup = "plot"}
        Assert.True(prep.Load(file))
        Dim doc As New Document({210, 297})
        prep.Run(doc)
        Assert.Equal({"1:Large:1"}, Formats(doc))
        prep.OutputGroup = "none"
        Assert.Contains("none", Assert.ThrowsAny(Of Exception)(Sub() prep.Run(New Document({210, 297}))).Message)
    End Sub

    <Fact>
    Public Sub UnknownControlOrPageSizeFails()
        Dim ex = Assert.ThrowsAny(Of Exception)(Sub() Run("Nothing such", "", 1, {210, 297}))
        Assert.Contains("Nothing such", ex.Message)
        Assert.ThrowsAny(Of Exception)(Sub() Run("", "", 1, {210, 297}, {1000, 1000}))
    End Sub

End Class
