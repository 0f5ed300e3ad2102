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

    ''' <summary>OK in the options dialog writes the general options the runs use.</summary>
    <Fact>
    Public Sub OptionsDialogWritesGeneralOptions()
        Dim timeout = Options.Environment.General.GlobalTimeout
        Using dlg As New FormOptionen
            Field(Of CheckBox)(dlg, "chkJobRunTracking").Checked = Not Options.Environment.General.JobRunTracking
            Field(Of NumericUpDown)(dlg, "numGlobalTimeout").Value = timeout + 5
            Dim tracking = Field(Of CheckBox)(dlg, "chkJobRunTracking").Checked
            Invoke(dlg, "CmdOK_Click", dlg, EventArgs.Empty)
            Assert.Equal(DialogResult.OK, dlg.DialogResult)
            Assert.Equal(timeout + 5, Options.Environment.General.GlobalTimeout)
            Assert.Equal(tracking, Options.Environment.General.JobRunTracking)
        End Using
        Options.Environment.General.GlobalTimeout = timeout
    End Sub

End Class
