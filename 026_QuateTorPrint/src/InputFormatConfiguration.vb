''' <summary>
''' Wraps SolrotiaPropertyGrid1 so it edits an InputFormat, and re-raises each edit made in the grid
''' as events from this control.
''' </summary>
Public Class InputFormatConfiguration
    Inherits System.Windows.Forms.UserControl
    Public Event Changed(ByVal s As Object, ByVal e As EventArgs)
    Public Event PropertyValueChanged(ByVal s As Object, ByVal e As PropertyValueChangedEventArgs)
    Public Property SelectedObject() As InputFormat
        Get
            Return CType(SolrotiaPropertyGrid1.SelectedObject, InputFormat)
        End Get
        Set(ByVal input As InputFormat)
            SolrotiaPropertyGrid1.SelectedObject = input
        End Set
    End Property

    Private Sub SolrotiaPropertyGrid1_PropertyValueChanged(ByVal s As Object, ByVal e As PropertyValueChangedEventArgs) Handles SolrotiaPropertyGrid1.PropertyValueChanged
        ' PropertyValueChanged fires before Changed, and both report this control as sender rather
        ' than the grid.
        RaiseEvent PropertyValueChanged(Me, e)
        RaiseEvent Changed(Me, New EventArgs())
    End Sub
End Class
