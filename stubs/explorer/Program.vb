' Stand-in for the Windows shell program explorer.exe: started with a folder, it shows a window
' listing the folder's files and subfolders (an empty list when the folder does not exist).
Module Program

    Sub Main(args As String())
        Dim folder = String.Join(" ", args).Trim(""""c)
        Dim list As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False}
        If IO.Directory.Exists(folder) Then
            list.Items.AddRange(IO.Directory.GetFileSystemEntries(folder).Select(Function(p) IO.Path.GetFileName(p)).OrderBy(Function(n) n).ToArray())
        End If
        Dim window As New Form With {.Text = folder, .Size = New Size(500, 400)}
        window.Controls.Add(list)
        Application.Run(window)
    End Sub

End Module
