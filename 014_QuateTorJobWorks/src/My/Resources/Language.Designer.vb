Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>The project's language strings (Language.resx beside this file).</summary>
    Friend Class Language

        Private Shared resourceMan As Global.System.Resources.ResourceManager
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("QuateTor.JobWorks.Language", GetType(Language).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property GeneralMenu_Msg_PathNotExists() As String
            Get
                Return ResourceManager.GetString("GeneralMenu_Msg_PathNotExists", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GeneralMenu_Msg_ReopenConfig() As String
            Get
                Return ResourceManager.GetString("GeneralMenu_Msg_ReopenConfig", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GeneralMenu_Msg_ReopenConfigCaption() As String
            Get
                Return ResourceManager.GetString("GeneralMenu_Msg_ReopenConfigCaption", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GeneralMenu_SettingsPath() As String
            Get
                Return ResourceManager.GetString("GeneralMenu_SettingsPath", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property IconFactory_ErrorCreatingBitmapFromListCaption() As String
            Get
                Return ResourceManager.GetString("IconFactory_ErrorCreatingBitmapFromListCaption", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property IconFactory_ErrorCreatingTempDirCaption() As String
            Get
                Return ResourceManager.GetString("IconFactory_ErrorCreatingTempDirCaption", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobHandler_ErrorLoadingJob() As String
            Get
                Return ResourceManager.GetString("JobHandler_ErrorLoadingJob", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobHandler_ErrorLoadingJobCaption() As String
            Get
                Return ResourceManager.GetString("JobHandler_ErrorLoadingJobCaption", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobHandler_ErrorSetupJobCaption() As String
            Get
                Return ResourceManager.GetString("JobHandler_ErrorSetupJobCaption", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobMenu_Assemblies() As String
            Get
                Return ResourceManager.GetString("JobMenu_Assemblies", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobMenu_Drawings() As String
            Get
                Return ResourceManager.GetString("JobMenu_Drawings", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobMenu_Parts() As String
            Get
                Return ResourceManager.GetString("JobMenu_Parts", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobWorks_BitmapQualityWarning() As String
            Get
                Return ResourceManager.GetString("JobWorks_BitmapQualityWarning", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobWorks_FileFilterImages() As String
            Get
                Return ResourceManager.GetString("JobWorks_FileFilterImages", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property JobWorks_FileFilterJob() As String
            Get
                Return ResourceManager.GetString("JobWorks_FileFilterJob", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Jobmenu_JobIconTitle() As String
            Get
                Return ResourceManager.GetString("Jobmenu_JobIconTitle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Jobmenu_Msg_CopyIconFile() As String
            Get
                Return ResourceManager.GetString("Jobmenu_Msg_CopyIconFile", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Jobmenu_Msg_IconFileExists() As String
            Get
                Return ResourceManager.GetString("Jobmenu_Msg_IconFileExists", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MainSettings_ErrorSavingSettings() As String
            Get
                Return ResourceManager.GetString("MainSettings_ErrorSavingSettings", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MainSettings_ErrorSavingSettingsCaption() As String
            Get
                Return ResourceManager.GetString("MainSettings_ErrorSavingSettingsCaption", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_TestlizenzDescription() As String
            Get
                Return ResourceManager.GetString("Msg_TestlizenzDescription", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Msg_TrialStart() As String
            Get
                Return ResourceManager.GetString("Msg_TrialStart", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NotSupportedSwxVersion() As String
            Get
                Return ResourceManager.GetString("NotSupportedSwxVersion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NotSupportedSwxVersionCaption() As String
            Get
                Return ResourceManager.GetString("NotSupportedSwxVersionCaption", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RunContext_ErrorCaption() As String
            Get
                Return ResourceManager.GetString("RunContext_ErrorCaption", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RunContext_JobExecutionCanceled() As String
            Get
                Return ResourceManager.GetString("RunContext_JobExecutionCanceled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RunContext_JobExecutionFinished() As String
            Get
                Return ResourceManager.GetString("RunContext_JobExecutionFinished", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RunContext_ProgressPercentage() As String
            Get
                Return ResourceManager.GetString("RunContext_ProgressPercentage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SettingsDialog_AddCommand() As String
            Get
                Return ResourceManager.GetString("SettingsDialog_AddCommand", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SettingsDialog_ChangesRestartInformation() As String
            Get
                Return ResourceManager.GetString("SettingsDialog_ChangesRestartInformation", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SettingsDialog_ChangesRestartInformationCaption() As String
            Get
                Return ResourceManager.GetString("SettingsDialog_ChangesRestartInformationCaption", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SettingsDialog_NewJob() As String
            Get
                Return ResourceManager.GetString("SettingsDialog_NewJob", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SettingsDialog_TestversionHint() As String
            Get
                Return ResourceManager.GetString("SettingsDialog_TestversionHint", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TaskPaneView_JobPlaceHolder() As String
            Get
                Return ResourceManager.GetString("TaskPaneView_JobPlaceHolder", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UI_RegisterFullTitle() As String
            Get
                Return ResourceManager.GetString("UI_RegisterFullTitle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UI_RegisterTestTitle() As String
            Get
                Return ResourceManager.GetString("UI_RegisterTestTitle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UI_SettingsDescription() As String
            Get
                Return ResourceManager.GetString("UI_SettingsDescription", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UI_SettingsTitle() As String
            Get
                Return ResourceManager.GetString("UI_SettingsTitle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UI_ShowLogDirectory() As String
            Get
                Return ResourceManager.GetString("UI_ShowLogDirectory", resourceCulture)
            End Get
        End Property

    End Class

End Namespace
