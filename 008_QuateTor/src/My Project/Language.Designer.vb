Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  Strongly typed access to the library's strings (resources "QuateTor.Language").
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Friend Class Language

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("QuateTor.Language", GetType(Language).Assembly)
                End If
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

        '''<summary>
        '''  Looks up a localized string similar to SOLROTIA QuateTor.
        '''</summary>
        Friend Shared ReadOnly Property Global_Title() As String
            Get
                Return ResourceManager.GetString("Global_Title", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to days.
        '''</summary>
        Friend Shared ReadOnly Property Job_EndJob_Days() As String
            Get
                Return ResourceManager.GetString("Job_EndJob_Days", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Runtime: .
        '''</summary>
        Friend Shared ReadOnly Property Job_EndJob_Runtime() As String
            Get
                Return ResourceManager.GetString("Job_EndJob_Runtime", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Job started.
        '''</summary>
        Friend Shared ReadOnly Property Job_Run_Started() As String
            Get
                Return ResourceManager.GetString("Job_Run_Started", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Action '{0}' ({1}) has no license.
        '''</summary>
        Friend Shared ReadOnly Property Job_RunJob_ActionHasNoLicense() As String
            Get
                Return ResourceManager.GetString("Job_RunJob_ActionHasNoLicense", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Job ended with an error.
        '''</summary>
        Friend Shared ReadOnly Property Job_RunJob_ActionReturnsError() As String
            Get
                Return ResourceManager.GetString("Job_RunJob_ActionReturnsError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The job holds actions without a license.
        '''</summary>
        Friend Shared ReadOnly Property Job_RunJob_ActionsWithoutLicenseFound() As String
            Get
                Return ResourceManager.GetString("Job_RunJob_ActionsWithoutLicenseFound", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Job ended by the command in row {0}.
        '''</summary>
        Friend Shared ReadOnly Property Job_RunJob_CommandAbortet() As String
            Get
                Return ResourceManager.GetString("Job_RunJob_CommandAbortet", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Error: .
        '''</summary>
        Friend Shared ReadOnly Property Job_RunJob_Error() As String
            Get
                Return ResourceManager.GetString("Job_RunJob_Error", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Job cancelled by the user.
        '''</summary>
        Friend Shared ReadOnly Property Job_RunJob_UserAborted() As String
            Get
                Return ResourceManager.GetString("Job_RunJob_UserAborted", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Action '{0}' ({1} in {2}) not found.
        '''</summary>
        Friend Shared ReadOnly Property JobFile_GetActionitemFromXml_ActionNotFound() As String
            Get
                Return ResourceManager.GetString("JobFile_GetActionitemFromXml_ActionNotFound", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Action not loaded.
        '''</summary>
        Friend Shared ReadOnly Property JobFile_GetActionitemFromXml_ActionNotLoaded() As String
            Get
                Return ResourceManager.GetString("JobFile_GetActionitemFromXml_ActionNotLoaded", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Some actions could not be loaded or have errors..
        '''</summary>
        Friend Shared ReadOnly Property JobFile_LoadXml_ActionNotLoadedOrProblem() As String
            Get
                Return ResourceManager.GetString("JobFile_LoadXml_ActionNotLoadedOrProblem", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The job file has an invalid format: {0}.
        '''</summary>
        Friend Shared ReadOnly Property JobFile_LoadXml_InvalidFormat() As String
            Get
                Return ResourceManager.GetString("JobFile_LoadXml_InvalidFormat", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The job was saved by a newer version. Load it anyway?.
        '''</summary>
        Friend Shared ReadOnly Property JobFile_LoadXml_NewerVersion() As String
            Get
                Return ResourceManager.GetString("JobFile_LoadXml_NewerVersion", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The job was saved by a newer version and is not loaded..
        '''</summary>
        Friend Shared ReadOnly Property JobFile_LoadXml_NewerVersionError() As String
            Get
                Return ResourceManager.GetString("JobFile_LoadXml_NewerVersionError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The job was saved in another language. Use the titles of this language?.
        '''</summary>
        Friend Shared ReadOnly Property JobFile_LoadXml_Translate() As String
            Get
                Return ResourceManager.GetString("JobFile_LoadXml_Translate", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Job.
        '''</summary>
        Friend Shared ReadOnly Property JobInJob_Category() As String
            Get
                Return ResourceManager.GetString("JobInJob_Category", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Runs another job file as a step of this job.
        '''</summary>
        Friend Shared ReadOnly Property JobInJob_Description() As String
            Get
                Return ResourceManager.GetString("JobInJob_Description", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Job file '{0}' could not be loaded.
        '''</summary>
        Friend Shared ReadOnly Property JobInJob_Msg_NotLoaded() As String
            Get
                Return ResourceManager.GetString("JobInJob_Msg_NotLoaded", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Run job file.
        '''</summary>
        Friend Shared ReadOnly Property JobInJob_Title() As String
            Get
                Return ResourceManager.GetString("JobInJob_Title", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Error loading the settings.
        '''</summary>
        Friend Shared ReadOnly Property Msg_ErrorLoadingSettings() As String
            Get
                Return ResourceManager.GetString("Msg_ErrorLoadingSettings", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to No.
        '''</summary>
        Friend Shared ReadOnly Property MsgBoxStop_No() As String
            Get
                Return ResourceManager.GetString("MsgBoxStop_No", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Do you really want to stop the job?.
        '''</summary>
        Friend Shared ReadOnly Property MsgBoxStop_Text() As String
            Get
                Return ResourceManager.GetString("MsgBoxStop_Text", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Yes.
        '''</summary>
        Friend Shared ReadOnly Property MsgBoxStop_Yes() As String
            Get
                Return ResourceManager.GetString("MsgBoxStop_Yes", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Clear list.
        '''</summary>
        Friend Shared ReadOnly Property NlogViewer_ClearList() As String
            Get
                Return ResourceManager.GetString("NlogViewer_ClearList", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Copy to clipboard.
        '''</summary>
        Friend Shared ReadOnly Property NlogViewer_CopyToClipboard() As String
            Get
                Return ResourceManager.GetString("NlogViewer_CopyToClipboard", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Exception.
        '''</summary>
        Friend Shared ReadOnly Property NlogViewer_Exception() As String
            Get
                Return ResourceManager.GetString("NlogViewer_Exception", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Level.
        '''</summary>
        Friend Shared ReadOnly Property NlogViewer_Level() As String
            Get
                Return ResourceManager.GetString("NlogViewer_Level", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Message.
        '''</summary>
        Friend Shared ReadOnly Property NlogViewer_Message() As String
            Get
                Return ResourceManager.GetString("NlogViewer_Message", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Row.
        '''</summary>
        Friend Shared ReadOnly Property NlogViewer_Row() As String
            Get
                Return ResourceManager.GetString("NlogViewer_Row", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Time.
        '''</summary>
        Friend Shared ReadOnly Property NlogViewer_Timestamp() As String
            Get
                Return ResourceManager.GetString("NlogViewer_Timestamp", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Aborted:.
        '''</summary>
        Friend Shared ReadOnly Property TaskRun_Run_Abortion() As String
            Get
                Return ResourceManager.GetString("TaskRun_Run_Abortion", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to started.
        '''</summary>
        Friend Shared ReadOnly Property TaskRun_Run_Start() As String
            Get
                Return ResourceManager.GetString("TaskRun_Run_Start", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Timeout in.
        '''</summary>
        Friend Shared ReadOnly Property TaskRun_Run_TimeoutIn() As String
            Get
                Return ResourceManager.GetString("TaskRun_Run_TimeoutIn", resourceCulture)
            End Get
        End Property

    End Class
End Namespace
