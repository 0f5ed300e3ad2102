''' <summary>
''' Where Mono's tool strip differs from .NET's: Mono lays a ToolStripTextBox out at its text box's
''' preferred width, which is 0 for an empty box, where .NET keeps the item's width (200 in the
''' designer). The search box keeps that width as its text box's minimum.
''' </summary>
Partial Class QuateTorMdi

    Private Sub QuateTorMdi_Mono_Load(sender As Object, e As EventArgs) Handles Me.Load
        tstSearch.TextBox.MinimumSize = New Size(200, 0)
    End Sub

End Class
