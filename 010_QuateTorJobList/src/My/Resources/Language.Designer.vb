Option Strict On
Option Explicit On


Namespace My.Resources

<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
Friend Class Language
    
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Friend Sub New()
        MyBase.New
    End Sub
    
    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("QuateTor.JobList.Language", GetType(Language).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property
    
    '''<summary>
    '''  Overrides the current thread's CurrentUICulture property for all
    '''  resource lookups using this strongly typed resource class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property
    
    Friend Shared ReadOnly Property CustomProperty_MustBeYesNo() As String
        Get
            Return ResourceManager.GetString("CustomProperty_MustBeYesNo", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CustomProperty_No() As String
        Get
            Return ResourceManager.GetString("CustomProperty_No", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CustomProperty_NotEmpyAllowed() As String
        Get
            Return ResourceManager.GetString("CustomProperty_NotEmpyAllowed", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CustomProperty_Yes() As String
        Get
            Return ResourceManager.GetString("CustomProperty_Yes", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property SolrotiaTextBox_MultipleValues() As String
        Get
            Return ResourceManager.GetString("SolrotiaTextBox_MultipleValues", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property FormJobList_Menu_Delete() As String
        Get
            Return ResourceManager.GetString("FormJobList_Menu_Delete", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property FormJobList_Menu_DeleteCompleted() As String
        Get
            Return ResourceManager.GetString("FormJobList_Menu_DeleteCompleted", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property FormJobList_Menu_DeleteCompletedT() As String
        Get
            Return ResourceManager.GetString("FormJobList_Menu_DeleteCompletedT", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property FormJobList_Menu_DeleteT() As String
        Get
            Return ResourceManager.GetString("FormJobList_Menu_DeleteT", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property FormJobList_Menu_Duplicate() As String
        Get
            Return ResourceManager.GetString("FormJobList_Menu_Duplicate", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property FormJobList_Menu_DuplicateT() As String
        Get
            Return ResourceManager.GetString("FormJobList_Menu_DuplicateT", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property FormJobList_Menu_Exit() As String
        Get
            Return ResourceManager.GetString("FormJobList_Menu_Exit", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property FormJobList_Menu_ExitT() As String
        Get
            Return ResourceManager.GetString("FormJobList_Menu_ExitT", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property FormJobList_Menu_File() As String
        Get
            Return ResourceManager.GetString("FormJobList_Menu_File", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property FormJobList_Menu_Help() As String
        Get
            Return ResourceManager.GetString("FormJobList_Menu_Help", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property FormJobList_Menu_HelpShow() As String
        Get
            Return ResourceManager.GetString("FormJobList_Menu_HelpShow", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property FormJobList_Menu_Info() As String
        Get
            Return ResourceManager.GetString("FormJobList_Menu_Info", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property FormJobList_Menu_Options() As String
        Get
            Return ResourceManager.GetString("FormJobList_Menu_Options", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property FormJobList_Menu_Register() As String
        Get
            Return ResourceManager.GetString("FormJobList_Menu_Register", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property FormJobList_Menu_Tools() As String
        Get
            Return ResourceManager.GetString("FormJobList_Menu_Tools", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property FormJobList_Menu_TransferToQuateTor() As String
        Get
            Return ResourceManager.GetString("FormJobList_Menu_TransferToQuateTor", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property FormJobList_Menu_TransferToQuateTorT() As String
        Get
            Return ResourceManager.GetString("FormJobList_Menu_TransferToQuateTorT", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property FormJobList_Menu_TransferToQuateTorWithoutDelete() As String
        Get
            Return ResourceManager.GetString("FormJobList_Menu_TransferToQuateTorWithoutDelete", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property FormJobList_Menu_TransferToQuateTorWithoutDeleteT() As String
        Get
            Return ResourceManager.GetString("FormJobList_Menu_TransferToQuateTorWithoutDeleteT", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property FormJobList_Menu_UndoT() As String
        Get
            Return ResourceManager.GetString("FormJobList_Menu_UndoT", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property FormJobList_Menu_UpdateT() As String
        Get
            Return ResourceManager.GetString("FormJobList_Menu_UpdateT", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property FormJobList_Title() As String
        Get
            Return ResourceManager.GetString("FormJobList_Title", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property FormOptionen_lblDbDatabase() As String
        Get
            Return ResourceManager.GetString("FormOptionen_lblDbDatabase", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property FormOptionen_lblDbServer() As String
        Get
            Return ResourceManager.GetString("FormOptionen_lblDbServer", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property FormOptionen_lblGlobalConfig() As String
        Get
            Return ResourceManager.GetString("FormOptionen_lblGlobalConfig", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Global_AllFiles() As String
        Get
            Return ResourceManager.GetString("Global_AllFiles", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Global_Cancel() As String
        Get
            Return ResourceManager.GetString("Global_Cancel", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Global_OK() As String
        Get
            Return ResourceManager.GetString("Global_OK", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Global_Title() As String
        Get
            Return ResourceManager.GetString("Global_Title", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Job_State_Completed() As String
        Get
            Return ResourceManager.GetString("Job_State_Completed", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Job_State_Error() As String
        Get
            Return ResourceManager.GetString("Job_State_Error", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Job_State_Ok() As String
        Get
            Return ResourceManager.GetString("Job_State_Ok", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Job_State_Running() As String
        Get
            Return ResourceManager.GetString("Job_State_Running", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Job_State_Unknown() As String
        Get
            Return ResourceManager.GetString("Job_State_Unknown", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Job_State_Waiting() As String
        Get
            Return ResourceManager.GetString("Job_State_Waiting", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LanguageItems_SameAsMicrosoftWindows() As String
        Get
            Return ResourceManager.GetString("LanguageItems_SameAsMicrosoftWindows", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Msg_ErrorLoginDatabase() As String
        Get
            Return ResourceManager.GetString("Msg_ErrorLoginDatabase", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Msg_ErrorUnknown() As String
        Get
            Return ResourceManager.GetString("Msg_ErrorUnknown", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Msg_FormJobList_DeleteJobs() As String
        Get
            Return ResourceManager.GetString("Msg_FormJobList_DeleteJobs", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Msg_FormJobList_NoJob() As String
        Get
            Return ResourceManager.GetString("Msg_FormJobList_NoJob", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Msg_FormJobList_NoUser() As String
        Get
            Return ResourceManager.GetString("Msg_FormJobList_NoUser", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Msg_FormJobList_ParameterIsEmpty() As String
        Get
            Return ResourceManager.GetString("Msg_FormJobList_ParameterIsEmpty", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Msg_NoColumns() As String
        Get
            Return ResourceManager.GetString("Msg_NoColumns", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Msg_ParameterGrid_UndoChanges() As String
        Get
            Return ResourceManager.GetString("Msg_ParameterGrid_UndoChanges", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Msg_PathTextBox_SelectPathDialog() As String
        Get
            Return ResourceManager.GetString("Msg_PathTextBox_SelectPathDialog", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Msg_TestlizenzDescription() As String
        Get
            Return ResourceManager.GetString("Msg_TestlizenzDescription", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Msg_UnkorrektLicense() As String
        Get
            Return ResourceManager.GetString("Msg_UnkorrektLicense", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property OptionsForm_lblLanguage() As String
        Get
            Return ResourceManager.GetString("OptionsForm_lblLanguage", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property OptionsForm_nodeDatabase() As String
        Get
            Return ResourceManager.GetString("OptionsForm_nodeDatabase", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property OptionsForm_nodeDatabaseLogin() As String
        Get
            Return ResourceManager.GetString("OptionsForm_nodeDatabaseLogin", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property OptionsForm_nodeEnvironment() As String
        Get
            Return ResourceManager.GetString("OptionsForm_nodeEnvironment", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property OptionsForm_nodeEnvironmentGerneral() As String
        Get
            Return ResourceManager.GetString("OptionsForm_nodeEnvironmentGerneral", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property OptionsForm_Restart() As String
        Get
            Return ResourceManager.GetString("OptionsForm_Restart", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property OptionsForm_Title() As String
        Get
            Return ResourceManager.GetString("OptionsForm_Title", resourceCulture)
        End Get
    End Property
End Class
End Namespace
