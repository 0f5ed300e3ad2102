Imports System.Reflection
Imports DevComponents.AdvTree

''' <summary>Drives the program's forms the way a user's clicks reach them: private handlers and
''' fields are reached by name.</summary>
Friend Module Ui

    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    Public Function Field(Of T)(target As Object, name As String) As T
        Dim type = target.GetType()
        Dim f = type.GetField(name, Flags)
        If f Is Nothing Then f = type.GetField("_" & name, Flags)
        While f Is Nothing
            type = type.BaseType
            f = type.GetField(name, Flags)
        End While
        Return CType(f.GetValue(target), T)
    End Function

    Public Function Invoke(target As Object, name As String, ParamArray args As Object()) As Object
        Return target.GetType().GetMethods(Flags).First(Function(m) m.Name = name AndAlso m.GetParameters().Length = args.Length).Invoke(target, args)
    End Function

    ''' <summary>Pumps messages until the condition holds or the time is up.</summary>
    Public Function WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 60) As Boolean
        Dim sw = Stopwatch.StartNew()
        While Not condition()
            If sw.Elapsed.TotalSeconds > seconds Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return True
    End Function

    Public Function NewJobForm() As JobForm
        Dim f As New JobForm With {.License = New SOLROTIA.FrameWork.Common.License(QuateTorSettings.ApplicationId, "", "")}
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    Public Function CatalogueAction(guid As String) As Action
        Return QuateTorConfiguration.ActionList.Actions.First(Function(a) a.Guid = guid)
    End Function

    ''' <summary>Adds a catalogue action as a double click on it does; returns the new step.</summary>
    Public Function AddStep(f As JobForm, guid As String) As ActionItem
        Dim tree = Field(Of AdvTree)(f, "atActions")
        Dim node = AllNodes(tree.Nodes).First(Function(n) TypeOf n.DataKey Is Action AndAlso CType(n.DataKey, Action).Guid = guid)
        Invoke(f, "AtActions_NodeDoubleClick", tree, New TreeNodeMouseEventArgs(node, MouseButtons.Left, 2, 0, 0))
        Return CType(Field(Of AdvTree)(f, "atJob").SelectedNode.DataKey, ActionItem)
    End Function

    Public Iterator Function AllNodes(nodes As NodeCollection) As IEnumerable(Of Node)
        For Each n As Node In nodes
            Yield n
            For Each c In AllNodes(n.Nodes)
                Yield c
            Next
        Next
    End Function

    ''' <summary>Answers every message box that opens (No unless told) and keeps its title and text;
    ''' file dialogs are left to AnswerFileDialog.</summary>
    Public Function AnswerDialogs(seen As List(Of String), Optional answer As DialogResult = DialogResult.No) As Timer
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each d In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal AndAlso x.GetType().Name <> "DialogForm").ToList()
                                   seen.Add(d.Text & ": " & String.Join(" ", d.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).Where(Function(x) x.FieldType Is GetType(String)).Select(Function(x) CStr(x.GetValue(d)))))
                                   d.DialogResult = answer
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

    ''' <summary>Answers the next file dialog that opens by typing the names (several quoted, as
    ''' a multi-selection) into its file name box and pressing its Open/Save button.</summary>
    Public Function AnswerFileDialog(ParamArray files As String()) As Timer
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim d = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Modal AndAlso x.GetType().Name = "DialogForm")
                               If d Is Nothing Then Return
                               t.Stop()
                               Dim box = AllControls(d).OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
                               box.Text = If(files.Length = 1, files(0), String.Join(" ", files.Select(Function(n) """" & n & """")))
                               CType(d.AcceptButton, Button).PerformClick()
                           End Sub
        t.Start()
        Return t
    End Function

    Public Iterator Function AllControls(parent As Control) As IEnumerable(Of Control)
        For Each c As Control In parent.Controls
            Yield c
            For Each cc In AllControls(c)
                Yield cc
            Next
        Next
    End Function

End Module
