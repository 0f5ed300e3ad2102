''' <summary>
''' Holds per-user ViewBox settings in shared properties, which the shared constructor loads once
''' through a settings object bound to the user's config file. Defaults are assigned before the
''' read, so a failed read keeps them and logs an error. Save writes the current values back through
''' the same settings object.
''' </summary>
Public NotInheritable Class ViewBoxUserSettings

    Private Const CConfigName As String = "ViewBox.User"
    Private Const CProductName As String = "ViewBox"
    Private Shared _config As SOLROTIA.FrameWork.Common.Settings

    Public Shared Property Language As String
    Public Shared Property ClassAreaHeight As Integer
    Public Shared Property ConnectedClassAreaHeight As Integer
    Public Shared Property MainWindow As String
    Public Shared Property AdminWindow As String

    Shared Sub New()
        _config = New SOLROTIA.FrameWork.Common.Settings(SOLROTIA.FrameWork.Common.Settings.Destination.User, CProductName, CConfigName)
        Language = String.Empty
        ClassAreaHeight = 1
        ConnectedClassAreaHeight = 1
        MainWindow = String.Empty
        AdminWindow = String.Empty
        Try
            _config.ReadClassProperties(New ViewBoxUserSettings)
        Catch ex As Exception
            LogHelper.Log(LogHelper.LogLevel.Error, $"ViewBoxUserSettings.LoadConfig: Error initializing ViewBox.User.config - {ex.Message}")
        End Try
    End Sub

    Public Shared Sub Save()
        ' Unlike loading, saving catches no errors, so they reach the caller.
        _config.WriteClassProperties(New ViewBoxUserSettings)
    End Sub

    Public Shared Function ConfigFilePath() As String
        If _config IsNot Nothing Then Return _config.ConfigFilePath
        ' Used only when no settings object exists: it joins the ApplicationData folder with a
        ' fixed vendor folder, the product name and the config name.
        Return System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "SOLROTIA Software", CProductName, CConfigName)
    End Function

End Class
