' Edits one OutputFormat through a property grid and reports each edit to the owner. Each grid
' value change is raised again as PropertyValueChanged with the grid's own arguments, then as a
' general Changed event, with this control as the sender in both cases.
Imports QuateTor.Print.My.Resources

Partial Public Class OutputFormatConfiguration

    Public Event Changed(ByVal s As Object, ByVal e As EventArgs)
    Public Event PropertyValueChanged(ByVal s As Object, ByVal e As PropertyValueChangedEventArgs)

    Public Property SelectedObject() As OutputFormat
        Get
            Return SolrotiaPropertyGrid1.SelectedObject
        End Get
        Set(ByVal value As OutputFormat)
            SolrotiaPropertyGrid1.SelectedObject = value
        End Set
    End Property

#Region "ParameterGrid1"

    Private Sub SolrotiaPropertyGrid1_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles SolrotiaPropertyGrid1.PropertyValueChanged
        ' PropertyValueChanged is raised before Changed, so a listener to both sees the detailed
        ' arguments first.
        RaiseEvent PropertyValueChanged(Me, e)
        RaiseEvent Changed(Me, New EventArgs)
    End Sub

#End Region

    Private Sub OutputFormatConfiguration_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Picture1.Image = [Language].OutputFormat

    End Sub
End Class
