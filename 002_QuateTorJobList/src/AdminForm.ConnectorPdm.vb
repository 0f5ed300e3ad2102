Imports QuateTor.JobList.Connector.PDM

''' <summary>
''' The panel of the PDM connector: the WPF ConnectorPdm in an ElementHost. Where WPF cannot run
''' (Mono has neither WPF nor WindowsFormsIntegration) the panel only says so and the rest of the
''' admin tool runs; the WPF types are named only in CreateElementHost.
''' </summary>
Partial Class AdminForm

    Private Function CreateConnectorPdmHost() As Control
        Try
            Return CreateElementHost()
        Catch ex As Exception When TypeOf ex Is IO.FileNotFoundException OrElse TypeOf ex Is TypeLoadException
            Dim panel As New ConnectorPdmUnavailable With {.Text = ex.Message}
            ConnectorPdm1 = panel
            Return panel
        End Try
    End Function

    Private Function CreateElementHost() As Control
        ConnectorPdm1 = New ConnectorPdm
        Return New System.Windows.Forms.Integration.ElementHost With {.Child = ConnectorPdm1}
    End Function

    Private Class ConnectorPdmUnavailable
        Inherits Label
        Implements IConnectorPdm

        Public Property Vault As String Implements IConnectorPdm.Vault
        Public Event Changed(s As Object, e As EventArgs) Implements IConnectorPdm.Changed
    End Class

End Class
