Imports System

Namespace My.Resources
    
    '''<summary>
    '''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Class Language
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("QuateTor.Print.Language", GetType(Language).Assembly)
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
        
        Friend Shared ReadOnly Property AdminForm_Menu_Click_AlreadyLoaded() As String
            Get
                Return ResourceManager.GetString("AdminForm_Menu_Click_AlreadyLoaded", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AdminForm_Menu_Click_Load() As String
            Get
                Return ResourceManager.GetString("AdminForm_Menu_Click_Load", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AdminForm_NewPrintConfiguration() As String
            Get
                Return ResourceManager.GetString("AdminForm_NewPrintConfiguration", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AdminForm_PrintConfigurationSave_Save() As String
            Get
                Return ResourceManager.GetString("AdminForm_PrintConfigurationSave_Save", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AdminForm_Title() As String
            Get
                Return ResourceManager.GetString("AdminForm_Title", resourceCulture)
            End Get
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
        
        Friend Shared ReadOnly Property Global_False() As String
            Get
                Return ResourceManager.GetString("Global_False", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Filter_AllFiles() As String
            Get
                Return ResourceManager.GetString("Global_Filter_AllFiles", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Filter_Filelist() As String
            Get
                Return ResourceManager.GetString("Global_Filter_Filelist", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Global_Filter_PrtCfgFilter() As String
            Get
                Return ResourceManager.GetString("Global_Filter_PrtCfgFilter", resourceCulture)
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
        
        Friend Shared ReadOnly Property Global_True() As String
            Get
                Return ResourceManager.GetString("Global_True", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GroupConfiguration_dgvAssignments_colAlternativeInputFormat() As String
            Get
                Return ResourceManager.GetString("GroupConfiguration_dgvAssignments_colAlternativeInputFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GroupConfiguration_dgvAssignments_colInputFormat() As String
            Get
                Return ResourceManager.GetString("GroupConfiguration_dgvAssignments_colInputFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LanguageItems_SameAsMicrosoftWindows() As String
            Get
                Return ResourceManager.GetString("LanguageItems_SameAsMicrosoftWindows", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Members_lblAllUsers() As String
            Get
                Return ResourceManager.GetString("Members_lblAllUsers", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Members_lblMembers() As String
            Get
                Return ResourceManager.GetString("Members_lblMembers", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Msg_DeleteGroup() As String
            Get
                Return ResourceManager.GetString("Msg_DeleteGroup", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Msg_DeleteInputFormat() As String
            Get
                Return ResourceManager.GetString("Msg_DeleteInputFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Msg_DeleteOutputFormat() As String
            Get
                Return ResourceManager.GetString("Msg_DeleteOutputFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Msg_DeleteOutputGroup() As String
            Get
                Return ResourceManager.GetString("Msg_DeleteOutputGroup", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Msg_DeleteUser() As String
            Get
                Return ResourceManager.GetString("Msg_DeleteUser", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Msg_ErrorCreateXml() As String
            Get
                Return ResourceManager.GetString("Msg_ErrorCreateXml", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Msg_GroupInUse() As String
            Get
                Return ResourceManager.GetString("Msg_GroupInUse", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Msg_InputFormatInUse() As String
            Get
                Return ResourceManager.GetString("Msg_InputFormatInUse", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Msg_NameAllreadyExists() As String
            Get
                Return ResourceManager.GetString("Msg_NameAllreadyExists", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Msg_OutputFormatInUse() As String
            Get
                Return ResourceManager.GetString("Msg_OutputFormatInUse", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Msg_OutputGroupInUse() As String
            Get
                Return ResourceManager.GetString("Msg_OutputGroupInUse", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Msg_RequiredInput() As String
            Get
                Return ResourceManager.GetString("Msg_RequiredInput", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Msg_UserInUse() As String
            Get
                Return ResourceManager.GetString("Msg_UserInUse", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NewGroupName() As String
            Get
                Return ResourceManager.GetString("NewGroupName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NewInputFormat() As String
            Get
                Return ResourceManager.GetString("NewInputFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NewOutputFormat() As String
            Get
                Return ResourceManager.GetString("NewOutputFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NewOutputGroup() As String
            Get
                Return ResourceManager.GetString("NewOutputGroup", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NewUserName() As String
            Get
                Return ResourceManager.GetString("NewUserName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property OptionsForm_lblLanguage() As String
            Get
                Return ResourceManager.GetString("OptionsForm_lblLanguage", resourceCulture)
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
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property OutputFormat() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OutputFormat", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property OutputGroupConfiguration_dgvAssignments_colInputFormat() As String
            Get
                Return ResourceManager.GetString("OutputGroupConfiguration_dgvAssignments_colInputFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property OutputGroupConfiguration_dgvAssignments_colOutputFormat() As String
            Get
                Return ResourceManager.GetString("OutputGroupConfiguration_dgvAssignments_colOutputFormat", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Msg_ErrorOutputcontrol() As String
            Get
                Return ResourceManager.GetString("Msg_ErrorOutputcontrol", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Msg_GroupHasNoOutputGroup() As String
            Get
                Return ResourceManager.GetString("Msg_GroupHasNoOutputGroup", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Msg_NoOutputGroupFoundForInputFormat() As String
            Get
                Return ResourceManager.GetString("Msg_NoOutputGroupFoundForInputFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Msg_OutputGroupNotExists() As String
            Get
                Return ResourceManager.GetString("Msg_OutputGroupNotExists", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Msg_UserHasNoGroup() As String
            Get
                Return ResourceManager.GetString("Msg_UserHasNoGroup", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Msg_UserNotFound() As String
            Get
                Return ResourceManager.GetString("Msg_UserNotFound", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property OutputControl_Alternative() As String
            Get
                Return ResourceManager.GetString("OutputControl_Alternative", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
