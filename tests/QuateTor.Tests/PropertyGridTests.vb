Imports System.IO
Imports Xunit

Public Class PropertyGridTests

    Private Const SetVariable = "{E2154B8B-2549-4265-983C-70169E206BEF}"
    Private Const WriteFile = "{6426B5EC-DA7D-469E-9CD3-63A91269747B}"
    Private Const RunScript = "{47584F47-5688-43AD-B3B4-68481C39A3A2}"
    Private Const IfThenElse = "{D6E776B5-B162-47D4-8ECD-CAC609EB3DC0}"
    Private Const ReadExcel = "{3D995ADC-93F8-4662-83B6-C831D7CF063F}"

    ''' <summary>Selects the grid row of the named property of the selected step.</summary>
    Private Shared Sub SelectRow(grid As PropertyGrid, name As String)
        Dim root = grid.SelectedGridItem
        While root.Parent IsNot Nothing
            root = root.Parent
        End While
        grid.SelectedGridItem = AllItems(root).First(Function(g) g.PropertyDescriptor IsNot Nothing AndAlso g.PropertyDescriptor.Name = name)
    End Sub

    Private Shared Iterator Function AllItems(g As GridItem) As IEnumerable(Of GridItem)
        For Each c As GridItem In g.GridItems
            Yield c
            For Each cc In AllItems(c)
                Yield cc
            Next
        Next
    End Function

    ''' <summary>Opens the drop-down of the selected row as its arrow button does, and clicks the
    ''' entry with the given text; returns the entries shown.</summary>
    Private Shared Function PickFromDropDown(grid As PropertyGrid, text As String) As String()
        Dim view = Field(Of Control)(grid, "property_grid_view")
        Dim shown As String() = Nothing
        Dim done = False
        Dim pick = Sub()
                       Dim form = Field(Of Form)(view, "dropdown_form")
                       Dim lst = Field(Of ListBox)(view, "dropdown_list")
                       If form.Visible Then lst = AllControls(form).OfType(Of ListBox)().FirstOrDefault(Function(l) l.Visible)
                       If lst Is Nothing OrElse done Then Return
                       done = True
                       shown = lst.Items.Cast(Of Object).Select(Function(o) o.ToString()).ToArray()
                       lst.SelectedIndex = Array.IndexOf(shown, text)
                       If lst.SelectedIndex < 0 Then Invoke(view, "CloseDropDown")
                       If lst Is Field(Of ListBox)(view, "dropdown_list") Then Invoke(view, "listBox_MouseUp", lst, New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
                   End Sub
        ' The drop-down runs its own message loop, which serves posted calls but no timers.
        Using poll As New Threading.Timer(Sub() If Not done Then view.BeginInvoke(pick), Nothing, 100, 100)
            Invoke(view, "DropDownButtonClicked", Nothing, EventArgs.Empty)
            WaitFor(Function() done AndAlso Not Field(Of Form)(view, "dropdown_form").Visible, 10)
        End Using
        Return shown
    End Function

    ''' <summary>The property grid of the selected step edits it through its editors: an enum by its
    ''' description, a Boolean as Yes/No, a value from a fixed list or from a list with the job's
    ''' variables, a variable picked from the job's variables, a file from the file dialog, and a
    ''' script file in the syntax editor window, which writes the file.</summary>
    <Fact>
    Public Sub GridEditorsWriteTheSelectedStep()
        Dim f = NewJobForm()
        CObj(AddStep(f, SetVariable).ActionInstance).Name = "%IN%"
        Dim w = CObj(AddStep(f, WriteFile).ActionInstance)
        Dim grid = Field(Of PropertyGrid)(f, "PropertyGrid1")

        SelectRow(grid, "TextEncoding")
        Assert.Contains("ANSI", PickFromDropDown(grid, "ASCII"))
        Assert.Equal("Ascii", w.TextEncoding.ToString())
        SelectRow(grid, "Append")
        PickFromDropDown(grid, Global.QuateTor.My.Resources.Language.CustomProperty_Yes)
        Assert.True(w.Append)
        SelectRow(grid, "FilePath")
        Assert.Contains("IN", PickFromDropDown(grid, "IN"))
        Assert.Equal("%IN%", w.FilePath)

        Dim condition = CObj(AddStep(f, IfThenElse).ActionInstance)
        SelectRow(grid, "Vergleichsoperator")
        Assert.Equal({"=", ">", ">=", "<", "<=", "<>", "Like"}, PickFromDropDown(grid, "<>"))
        Assert.Equal("<>", condition.Vergleichsoperator)
        SelectRow(grid, "Wert1")
        Assert.Contains("%IN%", PickFromDropDown(grid, "%IN%"))
        Assert.Equal("%IN%", condition.Wert1)

        Dim script = Path.Combine(Path.GetTempPath(), "qt-script-" & Guid.NewGuid().ToString("N") & ".vb")
        IO.File.WriteAllText(script, "' old")
        Dim book = Path.ChangeExtension(script, ".xlsx")
        IO.File.WriteAllText(book, "")
        Dim reader = CObj(AddStep(f, ReadExcel).ActionInstance)
        SelectRow(grid, "ExcelFilepath")
        Using AnswerFileDialog(book)
            Invoke(Field(Of Control)(grid, "property_grid_view"), "DialogButtonClicked", Nothing, EventArgs.Empty)
        End Using
        Assert.Equal(book, reader.ExcelFilepath)

        Dim runScriptStep = CObj(AddStep(f, RunScript).ActionInstance)
        SelectRow(grid, "FilePath")
        Assert.Equal("Skriptdatei", grid.SelectedGridItem.Label)
        Using AnswerFileDialog(script)
            Invoke(Field(Of Control)(grid, "property_grid_view"), "DialogButtonClicked", Nothing, EventArgs.Empty)
        End Using
        Assert.Equal(script, runScriptStep.FilePath)
        SelectRow(grid, "FilePath")
        Assert.True(Field(Of Button)(f, "cmdEditor").Enabled)
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim ed = Application.OpenForms.OfType(Of EditorWindow)().FirstOrDefault(Function(x) x.Visible)
                               If ed Is Nothing Then Return
                               t.Stop()
                               Dim box = Field(Of Telerik.WinControls.UI.RadSyntaxEditor)(ed, "syntaxEditor")
                               Assert.Equal("' old", box.Document.CurrentSnapshot.GetText())
                               box.Document = New Telerik.WinForms.SyntaxEditor.Core.Text.TextDocument("' new")
                               Invoke(ed, "cmdOk_Click", ed, EventArgs.Empty)
                           End Sub
        t.Start()
        Field(Of Button)(f, "cmdEditor").PerformClick()
        t.Stop()
        Assert.Equal("' new", IO.File.ReadAllText(script))
        f.JobSaveEnabled = False
        f.Close()
        IO.File.Delete(script)
        IO.File.Delete(book)
    End Sub

    ''' <summary>Nothing converted for a String property stays Nothing, as for Integer?.</summary>
    <Fact>
    Public Sub NothingConvertsToNothingForAStringProperty()
        Assert.Null(ConvertProp.ConvertToPropType(Nothing, GetType(String)))
        Assert.Null(ConvertProp.ConvertToPropType(Nothing, GetType(Integer?)))
    End Sub

End Class
