Imports Xunit
Imports QuateTor.Actions.Test.Tests.JobRun

''' <summary>The steps that show job data in a dialog: the test reads what the dialog shows, answers it, and checks what the job goes on with.</summary>
Public Class DialogJobsTests

    ''' <summary>
    ''' Builds a one-step job from this assembly and runs it. The variables are put into the run
    ''' context in BeforeActionStart, after the run has begun and just before the step reads them,
    ''' so the step sees them like values left by earlier actions.
    ''' </summary>
    Private Shared Function RunStep(type As String, vars As Dictionary(Of String, Object), ParamArray props As Object()) As JobRun
        Dim job = Load([Step]("QuateTor.Actions.Test", type, props))
        AddHandler job.BeforeActionStart, Sub(s, e)
                                              For Each v In vars
                                                  job.RunContext.Variable.Set(v.Key, v.Value)
                                              Next
                                          End Sub
        Return New JobRun(job)
    End Function

    Private Shared Function Shown(g As DataGridView) As String()
        ' Renders each grid row, except the empty new-row line, as its formatted cell texts joined
        ' by "|". The grid shows a row number before the table's columns, so Schraube,4 becomes
        ' "1|Schraube|4".
        Return g.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) c.FormattedValue))).ToArray()
    End Function

    <Fact>
    Public Sub ShowDatatableInGridJob()
        Dim table As New DataTable()
        table.Columns.Add("Name")
        table.Columns.Add("Menge", GetType(Integer))
        table.Rows.Add("Schraube", 4)
        table.Rows.Add("Mutter", 8)
        Dim title As String = Nothing, rows As String() = Nothing
        ' The answer is registered before the step runs because the step shows its dialog and
        ' waits on it. The callback reads what is shown and closes the dialog so the job can
        ' continue.
        Answer(Sub(f)
                   title = f.Text
                   rows = Shown(Find(Of DataGridView)(f))
                   f.Close()
               End Sub)
        ' Title "%N%" is filled from the variable N, which is why the dialog's caption is Teile.
        Dim run = RunStep("ShowDatatableInGrid", New Dictionary(Of String, Object) From {{"DATATABLE", table}, {"N", "Teile"}}, "Title", "%N%")
        Assert.Null(run.Error)
        Assert.Equal("Teile", title)
        Assert.Equal({"1|Schraube|4", "2|Mutter|8"}, rows)
    End Sub

    <Fact>
    Public Sub ShowListOfTypeInGridJob()
        Dim rows As String() = Nothing
        Answer(Sub(f)
                   rows = Shown(Find(Of DataGridView)(f))
                   f.Close()
               End Sub)
        ' Elements of mixed types are shown by their text, each after its row number.
        Dim run = RunStep("ShowListOfTypeInGrid", New Dictionary(Of String, Object) From {{"LIST", New List(Of Object) From {"a", 7}}})
        Assert.Null(run.Error)
        Assert.Equal({"1|a", "2|7"}, rows)
        ' Without a LIST variable, the step ends with an error naming the variable.
        Assert.Equal("Keine Liste in Variable 'LIST' vorhanden", RunStep("ShowListOfTypeInGrid", New Dictionary(Of String, Object)).Error)
    End Sub

    ''' <summary>Editable: the trigger and a value edited in the tree are written back after OK, the list handed in stays as it was.</summary>
    <Fact>
    Public Sub ShowParameterTreeJob()
        Dim para As New List(Of Object) From {"a", 5}
        Answer(Sub(f)
                   Dim tree = Find(Of DevComponents.AdvTree.AdvTree)(f)
                   ' The first node stands for the list. Its second child is the element 5, and
                   ' that node's third cell holds the value being edited.
                   Dim node = tree.Nodes(0).Nodes(1)
                   tree.SelectNode(node, DevComponents.AdvTree.eTreeAction.Code)
                   tree.EditCell(node.Cells(2), DevComponents.AdvTree.eTreeAction.Code)
                   Find(Of TextBox)(tree).Text = "7"
                   ' False commits the edit instead of cancelling it, so 7 reaches the node before
                   ' OK is pressed.
                   tree.EndCellEditing(False)
                   f.Controls.Find("txtTrigger", True)(0).Text = "T2"
                   CType(f.Controls.Find("cmdOk", True)(0), Button).PerformClick()
               End Sub)
        Dim run = RunStep("ShowParameterTree", New Dictionary(Of String, Object) From {{"P", para}, {"T", "T1"}}, "Parameter", "P", "Trigger", "T", "Editable", "True")
        Assert.Null(run.Error)
        Assert.Equal(New Object() {"a", 7}, CType(run.Var("P"), List(Of Object)).ToArray())
        Assert.Equal("T2", run.Var("T"))
        ' The variable P receives a new list while para still holds 5.
        Assert.Equal(New Object() {"a", 5}, para.ToArray())
    End Sub

    ''' <summary>A list with an element that cannot be copied is shown and written back as it is, not lost.</summary>
    <Fact>
    Public Sub ShowParameterTreeJob_ElementNotSerializable()
        ' This class has no Serializable attribute, so a copy made by serialization cannot contain
        ' it.
        Dim part As New NotSerializable()
        Answer(Sub(f)
                   f.Controls.Find("txtTrigger", True)(0).Text = "T2"
                   CType(f.Controls.Find("cmdOk", True)(0), Button).PerformClick()
               End Sub)
        Dim run = RunStep("ShowParameterTree", New Dictionary(Of String, Object) From {{"P", New List(Of Object) From {"a", part}}, {"T", "T1"}}, "Parameter", "P", "Trigger", "T", "Editable", "True")
        Assert.Null(run.Error)
        ' Assert.Equal compares this element by reference, so the very same instance must come
        ' back.
        Assert.Equal(New Object() {"a", part}, CType(run.Var("P"), List(Of Object)).ToArray())
        Assert.Equal("T2", run.Var("T"))
    End Sub

    Private Class NotSerializable
    End Class

End Class
