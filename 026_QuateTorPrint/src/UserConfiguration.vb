''' <summary>
''' Wraps a property grid that edits a User. It exposes the grid's selection through a typed
''' property and re-raises each grid edit as two events.
''' </summary>
Public Class UserConfiguration

    Public Delegate Sub ChangedEventHandler(ByVal s As Object, ByVal e As EventArgs)
    Public Delegate Sub PropertyValueChangedEventHandler(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs)


    Public Event Changed As ChangedEventHandler
    Public Event PropertyValueChanged As PropertyValueChangedEventHandler


    Public Property SelectedObject() As User
        Get
            ' The grid's object is converted to User, so any other selected type would fail here.
            Return SolrotiaPropertyGrid1.SelectedObject
        End Get
        Set(ByVal value As User)
            SolrotiaPropertyGrid1.SelectedObject = value
        End Set
    End Property

    Private Sub SolrotiaPropertyGrid1_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles SolrotiaPropertyGrid1.PropertyValueChanged
        ' On every edit, the detailed event fires first and the generic Changed event follows.
        RaiseEvent PropertyValueChanged(Me, e)
        RaiseEvent Changed(Me, New EventArgs)
    End Sub
End Class
