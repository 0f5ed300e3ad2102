Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class Language
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        Friend Sub New()
            MyBase.New()
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("QuateTor.JobList.Addin.Language", GetType(Language).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Public Shared ReadOnly Property Addin_Command_AddFile() As String
            Get
                Return ResourceManager.GetString("Addin_Command_AddFile", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Addin_Command_Administration() As String
            Get
                Return ResourceManager.GetString("Addin_Command_Administration", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Addin_Command_Edit() As String
            Get
                Return ResourceManager.GetString("Addin_Command_Edit", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Addin_CompanyName() As String
            Get
                Return ResourceManager.GetString("Addin_CompanyName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Addin_Description() As String
            Get
                Return ResourceManager.GetString("Addin_Description", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Database_ConnectionError() As String
            Get
                Return ResourceManager.GetString("Database_ConnectionError", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Error_AskAdmin() As String
            Get
                Return ResourceManager.GetString("Error_AskAdmin", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FileDialogAdmin_Filter() As String
            Get
                Return ResourceManager.GetString("FileDialogAdmin_Filter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FileDialogAdmin_Title() As String
            Get
                Return ResourceManager.GetString("FileDialogAdmin_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FileDialogConfig_Filter() As String
            Get
                Return ResourceManager.GetString("FileDialogConfig_Filter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FileDialogConfig_Title() As String
            Get
                Return ResourceManager.GetString("FileDialogConfig_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FileDialogGui_Filter() As String
            Get
                Return ResourceManager.GetString("FileDialogGui_Filter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FileDialogGui_Title() As String
            Get
                Return ResourceManager.GetString("FileDialogGui_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LanguageItems_SameAsMicrosoftWindows() As String
            Get
                Return ResourceManager.GetString("LanguageItems_SameAsMicrosoftWindows", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MainWindow_Btn_Cancel() As String
            Get
                Return ResourceManager.GetString("MainWindow_Btn_Cancel", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MainWindow_Btn_OK() As String
            Get
                Return ResourceManager.GetString("MainWindow_Btn_OK", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MainWindow_ChkBox_ConsolidateFiles() As String
            Get
                Return ResourceManager.GetString("MainWindow_ChkBox_ConsolidateFiles", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MainWindow_ChkBox_OpenJobList() As String
            Get
                Return ResourceManager.GetString("MainWindow_ChkBox_OpenJobList", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MainWindow_GrpBox_FileTypes() As String
            Get
                Return ResourceManager.GetString("MainWindow_GrpBox_FileTypes", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MainWindow_GrpBox_Options() As String
            Get
                Return ResourceManager.GetString("MainWindow_GrpBox_Options", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MainWindow_Rdb_CompleteStructure() As String
            Get
                Return ResourceManager.GetString("MainWindow_Rdb_CompleteStructure", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MainWindow_Rdb_HowInstalled() As String
            Get
                Return ResourceManager.GetString("MainWindow_Rdb_HowInstalled", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MainWindow_Rdb_NewestVersion() As String
            Get
                Return ResourceManager.GetString("MainWindow_Rdb_NewestVersion", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MainWindow_Rdb_OnlyFirstLevel() As String
            Get
                Return ResourceManager.GetString("MainWindow_Rdb_OnlyFirstLevel", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MainWindow_Rdb_OnlySelected() As String
            Get
                Return ResourceManager.GetString("MainWindow_Rdb_OnlySelected", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MainWindow_Rdb_UsedIn() As String
            Get
                Return ResourceManager.GetString("MainWindow_Rdb_UsedIn", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MainWindow_Title() As String
            Get
                Return ResourceManager.GetString("MainWindow_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Msg_DirectorySelectionNotSup() As String
            Get
                Return ResourceManager.GetString("Msg_DirectorySelectionNotSup", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Msg_NoPathToJobList() As String
            Get
                Return ResourceManager.GetString("Msg_NoPathToJobList", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProgressWindow_Title() As String
            Get
                Return ResourceManager.GetString("ProgressWindow_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Title() As String
            Get
                Return ResourceManager.GetString("Title", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
