Namespace Views
    ''' <summary>
    ''' The installer window; its DataContext is the BootstrapperApplicationViewModel.
    ''' </summary>
    Partial Public Class MainWindow
        Public Sub New()
            InitializeComponent()
        End Sub
    End Class
End Namespace
