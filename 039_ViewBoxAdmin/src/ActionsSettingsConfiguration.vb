''' <summary>
''' Binds an ActionsSettings object to two track bars that set the picture width and height. Each
''' track bar change resizes the preview picture, updates its label and re-centres the preview in
''' Panel1. After SetActionsSettings has run, a change is also written back to the settings and
''' raises Changed.
''' </summary>
Public Class ActionsSettingsConfiguration

    Private _changeActiv As Boolean = False
    Dim _actionsSettings As ActionsSettings

    Public Event Changed(ByVal sender As Object, ByVal e As EventArgs)

    Public Sub SetActionsSettings(ByVal actionsSettings As ActionsSettings)
        ' The flag is cleared while the track bars are loaded from the settings, so their
        ' ValueChanged handlers only update the preview and neither write back nor raise Changed.
        _changeActiv = False
        _actionsSettings = actionsSettings
        trbWidth.Value = actionsSettings.PictureWidth
        trbHeight.Value = actionsSettings.PictureHeight
        _changeActiv = True
    End Sub

    Private Sub trbWidth_ValueChanged(sender As Object, e As EventArgs) Handles trbWidth.ValueChanged
        picPreview.Width = trbWidth.Value
        lblWidth.Text = trbWidth.Value.ToString()
        ' The preview size has just changed, so it is re-centred without waiting for a panel
        ' resize.
        Panel1_Resize(Panel1, New EventArgs())
        If _changeActiv Then
            _actionsSettings.PictureWidth = trbWidth.Value
            RaiseEvent Changed(Me, New EventArgs())
        End If
    End Sub

    Private Sub trbHeight_ValueChanged(sender As Object, e As EventArgs) Handles trbHeight.ValueChanged
        picPreview.Height = trbHeight.Value
        lblHeight.Text = trbHeight.Value.ToString()
        Panel1_Resize(Panel1, New EventArgs())
        If _changeActiv Then
            _actionsSettings.PictureHeight = trbHeight.Value
            RaiseEvent Changed(Me, New EventArgs())
        End If
    End Sub

    Private Sub Panel1_Resize(sender As Object, e As EventArgs) Handles Panel1.Resize
        ' Centres the preview: for a panel 200 wide and a preview 50 wide, Left = 100 - 25 = 75.
        picPreview.Left = CInt(Panel1.Width / 2 - picPreview.Width / 2)
        picPreview.Top = CInt(Panel1.Height / 2 - picPreview.Height / 2)
    End Sub
End Class
