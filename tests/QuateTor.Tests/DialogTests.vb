Imports System.IO
Imports Xunit

Public Class DialogTests

    ''' <summary>The folder dialog lists the files of the folder (and its subfolders) that match the
    ''' ";"-separated patterns.</summary>
    <Fact>
    Public Sub FolderRunListsMatchingFiles()
        Dim dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "qt-folder-" & Guid.NewGuid().ToString("N")))
        Directory.CreateDirectory(Path.Combine(dir.FullName, "sub"))
        For Each name In {"a.txt", "b.log", "sub/c.txt", "sub/d.csv"}
            File.WriteAllText(Path.Combine(dir.FullName, name), "x")
        Next
        Using dlg As New OrdnerForm
            dlg.txtPath.Text = dir.FullName
            dlg.txtSearchPattern.Text = "*.txt;*.csv"
            dlg.chkSubfolder.Checked = True
            dlg.Show()
            Invoke(dlg, "cmdRun_Click", dlg, EventArgs.Empty)
            Assert.True(WaitFor(Function() dlg.DialogResult = DialogResult.OK, 20))
            Assert.Equal({"a.txt", "c.txt", "d.csv"}, dlg.ListOfFiles.Select(Function(p) Path.GetFileName(p)).OrderBy(Function(n) n).ToArray())
        End Using
        dir.Delete(True)
    End Sub

    ''' <summary>A folder that does not exist ends the search with a message; the dialog stays open.</summary>
    <Fact>
    Public Sub FolderRunReportsMissingFolder()
        Dim dialogs As New List(Of String)
        Using t = AnswerDialogs(dialogs), dlg As New OrdnerForm
            dlg.txtPath.Text = Path.Combine(Path.GetTempPath(), "qt-missing-" & Guid.NewGuid().ToString("N"))
            dlg.Show()
            Invoke(dlg, "cmdRun_Click", dlg, EventArgs.Empty)
            Assert.True(WaitFor(Function() dialogs.Count > 0, 20))
            Assert.NotEqual(DialogResult.OK, dlg.DialogResult)
        End Using
    End Sub

    ''' <summary>Delete in the parameter tree removes every selected row from the list and numbers
    ''' the rest again; the root row among them stays.</summary>
    <Fact>
    Public Sub ParameterTreeDeletesSelectedRows()
        Dim list As New List(Of Object) From {"a", "b", "c"}
        Using ptree As New ParameterTree With {.ParameterStyle = ParameterTree.ParameterStyleEnum.Parameter}
            ptree.DataSource = list
            Dim root = Field(Of DevComponents.AdvTree.AdvTree)(ptree, "atParameter").Nodes(0)
            Field(Of DevComponents.AdvTree.AdvTree)(ptree, "atParameter").SelectedNodes.AddRange({root, root.Nodes(0), root.Nodes(2)})
            Invoke(ptree, "tsmDelete_Click", ptree, EventArgs.Empty)
            Assert.Equal({"b"}, list.ToArray())
            Assert.Equal("1", root.Nodes(0).Text)
        End Using
    End Sub

    ''' <summary>The description editor hands back the edited text with CRLF line ends on OK.</summary>
    <Fact>
    Public Sub DescriptionEditorReturnsEditedText()
        Using dlg As New EditorWindow(QuateTor.Interfaces.SyntaxEditorAttribute.SyntaxType.Text, QuateTor.Interfaces.SyntaxEditorAttribute.IoType.Input, "Step", "old", New List(Of String) From {"%A%"}, "", "", "", "", False)
            dlg.Show()
            Field(Of Telerik.WinControls.UI.RadSyntaxEditor)(dlg, "syntaxEditor").Document = New Telerik.WinForms.SyntaxEditor.Core.Text.TextDocument("line 1" & vbLf & "line 2")
            Invoke(dlg, "cmdOk_Click", dlg, EventArgs.Empty)
            Assert.Equal(DialogResult.OK, dlg.DialogResult)
            Assert.Equal("line 1" & vbCrLf & "line 2", dlg.EditedText)
        End Using
    End Sub

    ''' <summary>Tools > Options shows the options dialog; OK writes the general options the runs use
    ''' and saves them in the program's settings, where the next start reads them.</summary>
    <Fact>
    Public Sub OptionsDialogWritesGeneralOptions()
        Using mdi As New QuateTorMdi
            mdi.Show()
            Dim timeout = Options.Environment.General.GlobalTimeout
            Dim tracking = Not Options.Environment.General.JobRunTracking
            Dim t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   Dim dlg = Application.OpenForms.OfType(Of FormOptionen)().FirstOrDefault(Function(d) d.Visible)
                                   If dlg Is Nothing Then Return
                                   t.Stop()
                                   Field(Of CheckBox)(dlg, "chkJobRunTracking").Checked = tracking
                                   Field(Of NumericUpDown)(dlg, "numGlobalTimeout").Value = timeout + 5
                                   CType(dlg.AcceptButton, Button).PerformClick()
                               End Sub
            t.Start()
            Invoke(mdi, "Menü_Click", Field(Of Object)(mdi, "tsmOptions"), EventArgs.Empty)
            t.Dispose()
            Assert.Equal(timeout + 5, Options.Environment.General.GlobalTimeout)
            Assert.Equal(tracking, Options.Environment.General.JobRunTracking)
            QuateTor.My.MySettings.Default.Reload()
            Assert.Equal(timeout + 5, QuateTor.My.MySettings.Default.GlobalTimeout)
            Assert.Equal(tracking, QuateTor.My.MySettings.Default.JobLaufVerfolgung)
            Options.Environment.General.GlobalTimeout = timeout
            Options.Environment.General.JobRunTracking = Not tracking
            Invoke(mdi, "WriteOptions")
            mdi.Close()
        End Using
    End Sub

End Class
