''' <summary>
''' The timer editor page: the WPF JobTimeplaner in an ElementHost. Where WPF cannot run (Mono has
''' neither WPF nor WindowsFormsIntegration) the page stays empty and the rest of the options dialog
''' runs; the WPF types are named only in the two Wpf methods.
''' </summary>
Partial Class OptionsForm

    Private Function CreateTimeplanerHost() As Control
        Try
            Return CreateWpfHost()
        Catch ex As Exception When TypeOf ex Is IO.FileNotFoundException OrElse TypeOf ex Is TypeLoadException
            Return New Panel
        End Try
    End Function

    Private Function CreateWpfHost() As Control
        Return New Integration.ElementHost
    End Function

    ''' <summary>A new timer editor shown on the page; Nothing where WPF cannot run.</summary>
    Private Function NewJobTimeplaner() As Object
        If TypeOf ElementHost1 Is Panel Then Return Nothing
        Return NewWpfJobTimeplaner()
    End Function

    Private Function NewWpfJobTimeplaner() As Object
        Dim editor As New JobTimeplaner
        CType(ElementHost1, Integration.ElementHost).Child = editor
        Return editor
    End Function

End Class
