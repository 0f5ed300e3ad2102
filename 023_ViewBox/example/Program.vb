''' <summary>
''' Example of the grid library ViewBox.dll (023): connects to the ViewBox database of ViewBox.config
''' (the connection the admin keeps), lets the user pick a class in ClassListForm and shows its
''' records in a FilterGrid, with a ConnectedGrid for each link of the class below it that follows
''' the current record.
''' </summary>
Module Program

    <STAThread>
    Sub Main()
        Application.EnableVisualStyles()
        If Not ViewBoxSettings.Initialize() Then
            MsgBox("The ViewBox database can't be reached: set it in ViewBox.Admin.exe (Extras > Optionen).", MsgBoxStyle.Critical, "ViewBox")
            Return
        End If
        Dim cls As [Class]
        Using picker As New ClassListForm
            cls = picker.Selection()
        End Using
        If cls Is Nothing Then Return

        Dim form As New Form With {.Text = "ViewBox - " & cls.Name, .Width = 1000, .Height = 700}
        Dim split As New SplitContainer With {.Dock = DockStyle.Fill, .Orientation = Orientation.Horizontal}
        Dim grid As New FilterGrid With {.Dock = DockStyle.Fill}
        Dim links As New TabControl With {.Dock = DockStyle.Fill}
        split.Panel1.Controls.Add(grid)
        split.Panel2.Controls.Add(links)
        form.Controls.Add(split)
        Dim connected As New List(Of ConnectedGrid)
        For Each link In cls.ConnectedClasses
            Dim linkGrid As New ConnectedGrid(cls, link, Environment.UserName) With {.Dock = DockStyle.Fill}
            Dim page As New TabPage(link.Name)
            page.Controls.Add(linkGrid)
            links.TabPages.Add(page)
            connected.Add(linkGrid)
        Next
        ' The link grids show the links of the record that is current in the class grid.
        AddHandler grid.RowChange, Sub()
                                       If grid.CurrentRow Is Nothing Then Return
                                       Dim index = CType(grid.CurrentRow.DataBoundItem, DataRowView)(cls.Datasource.Index).ToString()
                                       For Each linkGrid In connected
                                           linkGrid.LoadData(index, False)
                                       Next
                                   End Sub
        AddHandler form.Load, Sub() grid.Initialize(cls, "")
        Application.Run(form)
    End Sub

End Module
