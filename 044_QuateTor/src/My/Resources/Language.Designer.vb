Option Strict On
Option Explicit On


Namespace My.Resources
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Partial Friend Class Language
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("QuateTor.Language", GetType(Language).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
        '''  Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Yes/No ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property CustomProperty_MustBeYesNo() As String
            Get
                Return ResourceManager.GetString("CustomProperty_MustBeYesNo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die No ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property CustomProperty_No() As String
            Get
                Return ResourceManager.GetString("CustomProperty_No", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Cannot be empty ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property CustomProperty_NotEmpyAllowed() As String
            Get
                Return ResourceManager.GetString("CustomProperty_NotEmpyAllowed", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Yes ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property CustomProperty_Yes() As String
            Get
                Return ResourceManager.GetString("CustomProperty_Yes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die &amp;Cancel? ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property EditorWindow_cmdCancel() As String
            Get
                Return ResourceManager.GetString("EditorWindow_cmdCancel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die _Ok? ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property EditorWindow_cmdOk() As String
            Get
                Return ResourceManager.GetString("EditorWindow_cmdOk", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die &amp;Edit? ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property EditorWindow_Menu_Edit() As String
            Get
                Return ResourceManager.GetString("EditorWindow_Menu_Edit", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die E&amp;xit? ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property EditorWindow_Menu_Exit() As String
            Get
                Return ResourceManager.GetString("EditorWindow_Menu_Exit", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die &amp;File? ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property EditorWindow_Menu_File() As String
            Get
                Return ResourceManager.GetString("EditorWindow_Menu_File", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die &amp;Find and replace? ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property EditorWindow_Menu_FindReplace() As String
            Get
                Return ResourceManager.GetString("EditorWindow_Menu_FindReplace", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die &amp;Insert variable? ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property EditorWindow_Menu_InsertVariable() As String
            Get
                Return ResourceManager.GetString("EditorWindow_Menu_InsertVariable", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Add ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FilterForm_cmdAddT() As String
            Get
                Return ResourceManager.GetString("FilterForm_cmdAddT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Cancel ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FilterForm_cmdCancel() As String
            Get
                Return ResourceManager.GetString("FilterForm_cmdCancel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Del ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FilterForm_cmdDelT() As String
            Get
                Return ResourceManager.GetString("FilterForm_cmdDelT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Ok ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FilterForm_cmdOk() As String
            Get
                Return ResourceManager.GetString("FilterForm_cmdOk", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Selection filter ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FilterForm_lblSelectionFilter() As String
            Get
                Return ResourceManager.GetString("FilterForm_lblSelectionFilter", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Used filter ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FilterForm_lblUsedFilter() As String
            Get
                Return ResourceManager.GetString("FilterForm_lblUsedFilter", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Filter ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FilterForm_lstFilterT() As String
            Get
                Return ResourceManager.GetString("FilterForm_lstFilterT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Selection ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FilterForm_lstSelectionT() As String
            Get
                Return ResourceManager.GetString("FilterForm_lstSelectionT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Filter a list of entries ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FilterForm_Title() As String
            Get
                Return ResourceManager.GetString("FilterForm_Title", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die New Entry ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FilterForm_txtInputT() As String
            Get
                Return ResourceManager.GetString("FilterForm_txtInputT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die All Files ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Global_AllFiles() As String
            Get
                Return ResourceManager.GetString("Global_AllFiles", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die False ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Global_False() As String
            Get
                Return ResourceManager.GetString("Global_False", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die All Supported Files (*.swf)|*.swf;*.swc;*.rs ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Global_Filter_AllFiles() As String
            Get
                Return ResourceManager.GetString("Global_Filter_AllFiles", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die File list (*.lst)|*.lst ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Global_Filter_Filelist() As String
            Get
                Return ResourceManager.GetString("Global_Filter_Filelist", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Job-File (*.dpsjob)|*.dpsjob|Job-Log (*.dpslog)|*.dpslog ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Global_Filter_Jobfile() As String
            Get
                Return ResourceManager.GetString("Global_Filter_Jobfile", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Supported Files (*.swf;*.swc;*.rs)|*.swf;*.swc;*.rs ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Global_Filter_SwxAll() As String
            Get
                Return ResourceManager.GetString("Global_Filter_SwxAll", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die SOLROTIA QuateTor ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Global_Title() As String
            Get
                Return ResourceManager.GetString("Global_Title", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die True ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Global_True() As String
            Get
                Return ResourceManager.GetString("Global_True", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Action {0} - lisence expired ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_Action_NoLicense() As String
            Get
                Return ResourceManager.GetString("JobForm_Action_NoLicense", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Action {0} - not found on build version ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_Action_Version() As String
            Get
                Return ResourceManager.GetString("JobForm_Action_Version", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Actions ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_atActionsT() As String
            Get
                Return ResourceManager.GetString("JobForm_atActionsT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Job is Write-Protected kann nicht überschrieben werden! ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_atJob_WriteProtection() As String
            Get
                Return ResourceManager.GetString("JobForm_atJob_WriteProtection", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Clear ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_cmdClearT() As String
            Get
                Return ResourceManager.GetString("JobForm_cmdClearT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Editor ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_cmdEditorT() As String
            Get
                Return ResourceManager.GetString("JobForm_cmdEditorT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Action ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_colActionsAction() As String
            Get
                Return ResourceManager.GetString("JobForm_colActionsAction", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Subactions ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_colActionsSubactions() As String
            Get
                Return ResourceManager.GetString("JobForm_colActionsSubactions", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Action ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_colJobAction() As String
            Get
                Return ResourceManager.GetString("JobForm_colJobAction", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Description ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_colJobDescription() As String
            Get
                Return ResourceManager.GetString("JobForm_colJobDescription", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Enabled ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_colJobEnabled() As String
            Get
                Return ResourceManager.GetString("JobForm_colJobEnabled", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Halt on Error ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_colJobHaltT() As String
            Get
                Return ResourceManager.GetString("JobForm_colJobHaltT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Ignore Error ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_colJobIgnoreError() As String
            Get
                Return ResourceManager.GetString("JobForm_colJobIgnoreError", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Message ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_colJobMessage() As String
            Get
                Return ResourceManager.GetString("JobForm_colJobMessage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Job ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_colJobReadOnlyForUser() As String
            Get
                Return ResourceManager.GetString("JobForm_colJobReadOnlyForUser", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Show Warning ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_colJobSucceed() As String
            Get
                Return ResourceManager.GetString("JobForm_colJobSucceed", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Break if too long ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_colJobUseTimeout() As String
            Get
                Return ResourceManager.GetString("JobForm_colJobUseTimeout", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Do You realy want to delete a Subaction? ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_Edit_SubactionDelete() As String
            Get
                Return ResourceManager.GetString("JobForm_Edit_SubactionDelete", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Insert ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_InsertActions() As String
            Get
                Return ResourceManager.GetString("JobForm_InsertActions", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Empty row ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_JobActionDelete_Delete() As String
            Get
                Return ResourceManager.GetString("JobForm_JobActionDelete_Delete", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Do you realy want to delete List with Subactions? ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_JobActionDelete_Subaction() As String
            Get
                Return ResourceManager.GetString("JobForm_JobActionDelete_Subaction", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Job loaded ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_JobLoad_Loaded() As String
            Get
                Return ResourceManager.GetString("JobForm_JobLoad_Loaded", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die from a different job ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_JobLoadLog_DifferentJob() As String
            Get
                Return ResourceManager.GetString("JobForm_JobLoadLog_DifferentJob", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die - Action not found! ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_JobLoadLog_JobNotFound() As String
            Get
                Return ResourceManager.GetString("JobForm_JobLoadLog_JobNotFound", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die - No information about job found in file ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_JobLoadLog_NoJobInformation() As String
            Get
                Return ResourceManager.GetString("JobForm_JobLoadLog_NoJobInformation", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Job créate new ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_JobNew_New() As String
            Get
                Return ResourceManager.GetString("JobForm_JobNew_New", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Job started ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_JobRun_Started() As String
            Get
                Return ResourceManager.GetString("JobForm_JobRun_Started", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die not all actions were loadable ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_JobSave_NotLoadableAction() As String
            Get
                Return ResourceManager.GetString("JobForm_JobSave_NotLoadableAction", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Job save ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_JobSave_Save() As String
            Get
                Return ResourceManager.GetString("JobForm_JobSave_Save", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die saved ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_JobSave_Saved() As String
            Get
                Return ResourceManager.GetString("JobForm_JobSave_Saved", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Copy ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_Menu_Copy() As String
            Get
                Return ResourceManager.GetString("JobForm_Menu_Copy", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Cut ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_Menu_Cut() As String
            Get
                Return ResourceManager.GetString("JobForm_Menu_Cut", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Delete ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_Menu_Delete() As String
            Get
                Return ResourceManager.GetString("JobForm_Menu_Delete", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Paste ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_Menu_Paste() As String
            Get
                Return ResourceManager.GetString("JobForm_Menu_Paste", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Paste from File ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_Menu_PasteFromFile() As String
            Get
                Return ResourceManager.GetString("JobForm_Menu_PasteFromFile", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Search has reacht end. ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_Msg_SerachNotFound() As String
            Get
                Return ResourceManager.GetString("JobForm_Msg_SerachNotFound", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die aborded ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_myJob_Aborted() As String
            Get
                Return ResourceManager.GetString("JobForm_myJob_Aborted", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die compleeted ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_myJob_Completed() As String
            Get
                Return ResourceManager.GetString("JobForm_myJob_Completed", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die error ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_myJob_Error() As String
            Get
                Return ResourceManager.GetString("JobForm_myJob_Error", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Extended Options ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_PropertyGrid_ExtendedOptions() As String
            Get
                Return ResourceManager.GetString("JobForm_PropertyGrid_ExtendedOptions", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Parameter ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_PropertyGrid1T() As String
            Get
                Return ResourceManager.GetString("JobForm_PropertyGrid1T", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Log-Window ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_rtxtLogT() As String
            Get
                Return ResourceManager.GetString("JobForm_rtxtLogT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die SOLROTIA PostProcessing QuateTor ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_Title() As String
            Get
                Return ResourceManager.GetString("JobForm_Title", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Description for actin: ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_txtActionDescriptionT() As String
            Get
                Return ResourceManager.GetString("JobForm_txtActionDescriptionT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Filter actions ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property JobForm_txtFilterActionsT() As String
            Get
                Return ResourceManager.GetString("JobForm_txtFilterActionsT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Cancel ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property OrdnerForm_Cancel() As String
            Get
                Return ResourceManager.GetString("OrdnerForm_Cancel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Search subfolders ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property OrdnerForm_chkSubfolder() As String
            Get
                Return ResourceManager.GetString("OrdnerForm_chkSubfolder", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Cancel file Search ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property OrdnerForm_cmdCancelSearch() As String
            Get
                Return ResourceManager.GetString("OrdnerForm_cmdCancelSearch", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Folder ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property OrdnerForm_lblFolder() As String
            Get
                Return ResourceManager.GetString("OrdnerForm_lblFolder", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Search filter ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property OrdnerForm_lblSearchFilter() As String
            Get
                Return ResourceManager.GetString("OrdnerForm_lblSearchFilter", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Do you want to cancel the folder search? ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property OrdnerForm_Msg_CancelFileSearch() As String
            Get
                Return ResourceManager.GetString("OrdnerForm_Msg_CancelFileSearch", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Cancel folder search ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property OrdnerForm_Msg_CancelFileSearch_Header() As String
            Get
                Return ResourceManager.GetString("OrdnerForm_Msg_CancelFileSearch_Header", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Choose path for files ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property OrdnerForm_Msg_ChoosePathForFiles() As String
            Get
                Return ResourceManager.GetString("OrdnerForm_Msg_ChoosePathForFiles", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Run ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property OrdnerForm_Run() As String
            Get
                Return ResourceManager.GetString("OrdnerForm_Run", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Select files you want to use. ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property OrdnerForm_Title() As String
            Get
                Return ResourceManager.GetString("OrdnerForm_Title", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Cancel ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property ParameterForm_cmdCancel() As String
            Get
                Return ResourceManager.GetString("ParameterForm_cmdCancel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Run ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property ParameterForm_cmdRun() As String
            Get
                Return ResourceManager.GetString("ParameterForm_cmdRun", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die # ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property ParameterForm_colNrHeader() As String
            Get
                Return ResourceManager.GetString("ParameterForm_colNrHeader", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Value ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property ParameterForm_colValueHeader() As String
            Get
                Return ResourceManager.GetString("ParameterForm_colValueHeader", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Action Parameters: ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property ParameterForm_lblParameter() As String
            Get
                Return ResourceManager.GetString("ParameterForm_lblParameter", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Action Trigger: ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property ParameterForm_lblTrigger() As String
            Get
                Return ResourceManager.GetString("ParameterForm_lblTrigger", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Parameter Editor ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property ParameterForm_Title() As String
            Get
                Return ResourceManager.GetString("ParameterForm_Title", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Delete ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property ParameterTree_Delete() As String
            Get
                Return ResourceManager.GetString("ParameterTree_Delete", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die list ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property ParameterTree_List() As String
            Get
                Return ResourceManager.GetString("ParameterTree_List", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die More than one element selected ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property ParameterTree_Msg_ManyElements() As String
            Get
                Return ResourceManager.GetString("ParameterTree_Msg_ManyElements", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die New list ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property ParameterTree_NewList() As String
            Get
                Return ResourceManager.GetString("ParameterTree_NewList", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die New value ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property ParameterTree_NewValue() As String
            Get
                Return ResourceManager.GetString("ParameterTree_NewValue", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Type ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property ParameterTree_Type() As String
            Get
                Return ResourceManager.GetString("ParameterTree_Type", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Value ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property ParameterTree_Value() As String
            Get
                Return ResourceManager.GetString("ParameterTree_Value", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Variable ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property ParameterTree_Variable() As String
            Get
                Return ResourceManager.GetString("ParameterTree_Variable", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
