Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class Language

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New()
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("QuateTor.Actions.Common.Language", GetType(Language).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Public Shared ReadOnly Property Attribute_False() As String
            Get
                Return ResourceManager.GetString("Attribute_False", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Attribute_True() As String
            Get
                Return ResourceManager.GetString("Attribute_True", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommonFileSystem_Category() As String
            Get
                Return ResourceManager.GetString("CommonFileSystem_Category", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommonOther_Category() As String
            Get
                Return ResourceManager.GetString("CommonOther_Category", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreateFolder_Description() As String
            Get
                Return ResourceManager.GetString("CreateFolder_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreateFolder_Directory_Description() As String
            Get
                Return ResourceManager.GetString("CreateFolder_Directory_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreateFolder_Title() As String
            Get
                Return ResourceManager.GetString("CreateFolder_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CustomMessageBox_ButtonCancel() As String
            Get
                Return ResourceManager.GetString("CustomMessageBox_ButtonCancel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CustomMessageBox_ButtonIgnore() As String
            Get
                Return ResourceManager.GetString("CustomMessageBox_ButtonIgnore", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CustomMessageBox_ButtonNo() As String
            Get
                Return ResourceManager.GetString("CustomMessageBox_ButtonNo", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CustomMessageBox_ButtonOK() As String
            Get
                Return ResourceManager.GetString("CustomMessageBox_ButtonOK", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CustomMessageBox_ButtonRetry() As String
            Get
                Return ResourceManager.GetString("CustomMessageBox_ButtonRetry", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CustomMessageBox_ButtonYes() As String
            Get
                Return ResourceManager.GetString("CustomMessageBox_ButtonYes", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteFile_Description() As String
            Get
                Return ResourceManager.GetString("DeleteFile_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteFile_File_Description() As String
            Get
                Return ResourceManager.GetString("DeleteFile_File_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteFile_File_DisplayName() As String
            Get
                Return ResourceManager.GetString("DeleteFile_File_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteFile_Msg_FileWasNotSubmitted() As String
            Get
                Return ResourceManager.GetString("DeleteFile_Msg_FileWasNotSubmitted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteFile_Title() As String
            Get
                Return ResourceManager.GetString("DeleteFile_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteFolder_Description() As String
            Get
                Return ResourceManager.GetString("DeleteFolder_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteFolder_Directory_Description() As String
            Get
                Return ResourceManager.GetString("DeleteFolder_Directory_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteFolder_Title() As String
            Get
                Return ResourceManager.GetString("DeleteFolder_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property electCase_Msg_FailedHandingOver() As String
            Get
                Return ResourceManager.GetString("electCase_Msg_FailedHandingOver", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnvironmentVariable_Description() As String
            Get
                Return ResourceManager.GetString("EnvironmentVariable_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnvironmentVariable_EnvironmentVariable_Description() As String
            Get
                Return ResourceManager.GetString("EnvironmentVariable_EnvironmentVariable_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnvironmentVariable_EnvironmentVariable_DisplayName() As String
            Get
                Return ResourceManager.GetString("EnvironmentVariable_EnvironmentVariable_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnvironmentVariable_Msg_InvalidEnvironmentVariable() As String
            Get
                Return ResourceManager.GetString("EnvironmentVariable_Msg_InvalidEnvironmentVariable", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnvironmentVariable_Msg_NoEnvironmentVariable() As String
            Get
                Return ResourceManager.GetString("EnvironmentVariable_Msg_NoEnvironmentVariable", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnvironmentVariable_Msg_NoVariable() As String
            Get
                Return ResourceManager.GetString("EnvironmentVariable_Msg_NoVariable", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnvironmentVariable_Title() As String
            Get
                Return ResourceManager.GetString("EnvironmentVariable_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnvironmentVariable_Variable_Description() As String
            Get
                Return ResourceManager.GetString("EnvironmentVariable_Variable_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnvironmentVariable_Variable_DisplayName() As String
            Get
                Return ResourceManager.GetString("EnvironmentVariable_Variable_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExcelFileReader_Datatable_DefaultValue() As String
            Get
                Return ResourceManager.GetString("ExcelFileReader_Datatable_DefaultValue", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExcelFileReader_Datatable_Description() As String
            Get
                Return ResourceManager.GetString("ExcelFileReader_Datatable_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExcelFileReader_Datatable_DisplayName() As String
            Get
                Return ResourceManager.GetString("ExcelFileReader_Datatable_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExcelFileReader_Description() As String
            Get
                Return ResourceManager.GetString("ExcelFileReader_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExcelFileReader_ExcelFilepath_Description() As String
            Get
                Return ResourceManager.GetString("ExcelFileReader_ExcelFilepath_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExcelFileReader_ExcelFilepath_DialogTitle() As String
            Get
                Return ResourceManager.GetString("ExcelFileReader_ExcelFilepath_DialogTitle", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExcelFileReader_ExcelFilepath_DisplayName() As String
            Get
                Return ResourceManager.GetString("ExcelFileReader_ExcelFilepath_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExcelFileReader_ExcelFilepath_Error() As String
            Get
                Return ResourceManager.GetString("ExcelFileReader_ExcelFilepath_Error", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExcelFileReader_Sheetname_Description() As String
            Get
                Return ResourceManager.GetString("ExcelFileReader_Sheetname_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExcelFileReader_Sheetname_DisplayName() As String
            Get
                Return ResourceManager.GetString("ExcelFileReader_Sheetname_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExcelFileReader_Sheetname_NotExistingError() As String
            Get
                Return ResourceManager.GetString("ExcelFileReader_Sheetname_NotExistingError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExcelFileReader_Sheetname_NotSetError() As String
            Get
                Return ResourceManager.GetString("ExcelFileReader_Sheetname_NotSetError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExcelFileReader_Title() As String
            Get
                Return ResourceManager.GetString("ExcelFileReader_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitStatement_Description() As String
            Get
                Return ResourceManager.GetString("ExitStatement_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitStatement_ExitType_Description() As String
            Get
                Return ResourceManager.GetString("ExitStatement_ExitType_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitStatement_ExitType_DisplayName() As String
            Get
                Return ResourceManager.GetString("ExitStatement_ExitType_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitStatement_ExitTypeEnum_For() As String
            Get
                Return ResourceManager.GetString("ExitStatement_ExitTypeEnum_For", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitStatement_ExitTypeEnum_Job() As String
            Get
                Return ResourceManager.GetString("ExitStatement_ExitTypeEnum_Job", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitStatement_ExitTypeEnum_JobRun() As String
            Get
                Return ResourceManager.GetString("ExitStatement_ExitTypeEnum_JobRun", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitStatement_Title() As String
            Get
                Return ResourceManager.GetString("ExitStatement_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileAttributes_Archive_DisplayName() As String
            Get
                Return ResourceManager.GetString("FileAttributes_Archive_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileAttributes_CreationTime_DisplayName() As String
            Get
                Return ResourceManager.GetString("FileAttributes_CreationTime_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileAttributes_Directory_DisplayName() As String
            Get
                Return ResourceManager.GetString("FileAttributes_Directory_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileAttributes_Encrypted_DisplayName() As String
            Get
                Return ResourceManager.GetString("FileAttributes_Encrypted_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileAttributes_Hidden_DisplayName() As String
            Get
                Return ResourceManager.GetString("FileAttributes_Hidden_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileAttributes_LastAccessTime_DisplayName() As String
            Get
                Return ResourceManager.GetString("FileAttributes_LastAccessTime_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileAttributes_LastWriteTime_DisplayName() As String
            Get
                Return ResourceManager.GetString("FileAttributes_LastWriteTime_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileAttributes_Msg_NoFileInVariable() As String
            Get
                Return ResourceManager.GetString("FileAttributes_Msg_NoFileInVariable", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileAttributes_Msg_WrongDateFormat() As String
            Get
                Return ResourceManager.GetString("FileAttributes_Msg_WrongDateFormat", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileAttributes_Readonly_DisplayName() As String
            Get
                Return ResourceManager.GetString("FileAttributes_Readonly_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileAttributes_System_DisplayName() As String
            Get
                Return ResourceManager.GetString("FileAttributes_System_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileInfo_Description() As String
            Get
                Return ResourceManager.GetString("FileInfo_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileInfo_Extension_Description() As String
            Get
                Return ResourceManager.GetString("FileInfo_Extension_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileInfo_Extension_DisplayName() As String
            Get
                Return ResourceManager.GetString("FileInfo_Extension_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileInfo_FileExists_Description() As String
            Get
                Return ResourceManager.GetString("FileInfo_FileExists_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileInfo_FileExists_DisplayName() As String
            Get
                Return ResourceManager.GetString("FileInfo_FileExists_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileInfo_FilePath_Description() As String
            Get
                Return ResourceManager.GetString("FileInfo_FilePath_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileInfo_FilePath_DisplayName() As String
            Get
                Return ResourceManager.GetString("FileInfo_FilePath_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileInfo_FolderPath_Description() As String
            Get
                Return ResourceManager.GetString("FileInfo_FolderPath_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileInfo_FolderPath_DisplayName() As String
            Get
                Return ResourceManager.GetString("FileInfo_FolderPath_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileInfo_Msg_NoPath() As String
            Get
                Return ResourceManager.GetString("FileInfo_Msg_NoPath", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileInfo_Name_Description() As String
            Get
                Return ResourceManager.GetString("FileInfo_Name_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileInfo_Name_DisplayName() As String
            Get
                Return ResourceManager.GetString("FileInfo_Name_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileInfo_Size_Description() As String
            Get
                Return ResourceManager.GetString("FileInfo_Size_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileInfo_Size_DisplayName() As String
            Get
                Return ResourceManager.GetString("FileInfo_Size_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileInfo_Title() As String
            Get
                Return ResourceManager.GetString("FileInfo_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileSystem_Directory_DisplayName() As String
            Get
                Return ResourceManager.GetString("FileSystem_Directory_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileSystem_Msg_DirectoryWasNotSubmitted() As String
            Get
                Return ResourceManager.GetString("FileSystem_Msg_DirectoryWasNotSubmitted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Folder_Description() As String
            Get
                Return ResourceManager.GetString("Folder_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Folder_Title() As String
            Get
                Return ResourceManager.GetString("Folder_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FolderInfo_Description() As String
            Get
                Return ResourceManager.GetString("FolderInfo_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FolderInfo_FolderExists_Description() As String
            Get
                Return ResourceManager.GetString("FolderInfo_FolderExists_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FolderInfo_FolderExists_DisplayName() As String
            Get
                Return ResourceManager.GetString("FolderInfo_FolderExists_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FolderInfo_FolderPath_Description() As String
            Get
                Return ResourceManager.GetString("FolderInfo_FolderPath_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FolderInfo_FolderPath_DisplayName() As String
            Get
                Return ResourceManager.GetString("FolderInfo_FolderPath_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FolderInfo_Title() As String
            Get
                Return ResourceManager.GetString("FolderInfo_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForEachList_Counter_Description() As String
            Get
                Return ResourceManager.GetString("ForEachList_Counter_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForEachList_Counter_DisplayName() As String
            Get
                Return ResourceManager.GetString("ForEachList_Counter_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForEachList_Description() As String
            Get
                Return ResourceManager.GetString("ForEachList_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForEachList_List_Description() As String
            Get
                Return ResourceManager.GetString("ForEachList_List_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForEachList_List_DisplayName() As String
            Get
                Return ResourceManager.GetString("ForEachList_List_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForEachList_Msg_ListDoesntIncludeList() As String
            Get
                Return ResourceManager.GetString("ForEachList_Msg_ListDoesntIncludeList", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForEachList_Msg_ListNameWasNotSubmitted() As String
            Get
                Return ResourceManager.GetString("ForEachList_Msg_ListNameWasNotSubmitted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForEachList_Msg_ListNotFilled() As String
            Get
                Return ResourceManager.GetString("ForEachList_Msg_ListNotFilled", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForEachList_Msg_VariableWasNotSubmitted() As String
            Get
                Return ResourceManager.GetString("ForEachList_Msg_VariableWasNotSubmitted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForEachList_Title() As String
            Get
                Return ResourceManager.GetString("ForEachList_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForEachList_Variable_Description() As String
            Get
                Return ResourceManager.GetString("ForEachList_Variable_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForEachList_Variable_DisplayName() As String
            Get
                Return ResourceManager.GetString("ForEachList_Variable_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForLoop_Count_Description() As String
            Get
                Return ResourceManager.GetString("ForLoop_Count_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForLoop_Count_DisplayName() As String
            Get
                Return ResourceManager.GetString("ForLoop_Count_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForLoop_Counter_Description() As String
            Get
                Return ResourceManager.GetString("ForLoop_Counter_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForLoop_Counter_DisplayName() As String
            Get
                Return ResourceManager.GetString("ForLoop_Counter_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForLoop_Description() As String
            Get
                Return ResourceManager.GetString("ForLoop_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForLoop_Msg_CountMustBeGreaterThenZero() As String
            Get
                Return ResourceManager.GetString("ForLoop_Msg_CountMustBeGreaterThenZero", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForLoop_Msg_ValueOfCountCouldntBeCastToInteger() As String
            Get
                Return ResourceManager.GetString("ForLoop_Msg_ValueOfCountCouldntBeCastToInteger", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForLoop_Msg_ValueOfStartCouldntBeCastToInteger() As String
            Get
                Return ResourceManager.GetString("ForLoop_Msg_ValueOfStartCouldntBeCastToInteger", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForLoop_Start_Description() As String
            Get
                Return ResourceManager.GetString("ForLoop_Start_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForLoop_Start_DisplayName() As String
            Get
                Return ResourceManager.GetString("ForLoop_Start_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForLoop_Title() As String
            Get
                Return ResourceManager.GetString("ForLoop_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Formula_Description() As String
            Get
                Return ResourceManager.GetString("Formula_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Formula_Formula_Description() As String
            Get
                Return ResourceManager.GetString("Formula_Formula_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Formula_Formula_DisplayName() As String
            Get
                Return ResourceManager.GetString("Formula_Formula_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Formula_Msg_FormulaWasNotSubmitted() As String
            Get
                Return ResourceManager.GetString("Formula_Msg_FormulaWasNotSubmitted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Formula_Msg_NameOfVariableResultWasNotSubmitted() As String
            Get
                Return ResourceManager.GetString("Formula_Msg_NameOfVariableResultWasNotSubmitted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Formula_Result_DefaultValue() As String
            Get
                Return ResourceManager.GetString("Formula_Result_DefaultValue", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Formula_Result_Description() As String
            Get
                Return ResourceManager.GetString("Formula_Result_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Formula_Result_DisplayName() As String
            Get
                Return ResourceManager.GetString("Formula_Result_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Formula_Title() As String
            Get
                Return ResourceManager.GetString("Formula_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GenerateGUID_Decription() As String
            Get
                Return ResourceManager.GetString("GenerateGUID_Decription", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GenerateGUID_Title() As String
            Get
                Return ResourceManager.GetString("GenerateGUID_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GenerateGUID_Variable_DefaultValue() As String
            Get
                Return ResourceManager.GetString("GenerateGUID_Variable_DefaultValue", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GenerateGUID_Variable_Description() As String
            Get
                Return ResourceManager.GetString("GenerateGUID_Variable_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GenerateGUID_Variable_DisplayName() As String
            Get
                Return ResourceManager.GetString("GenerateGUID_Variable_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetFileAttributes_Archive_Description() As String
            Get
                Return ResourceManager.GetString("GetFileAttributes_Archive_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetFileAttributes_CreationTime_Description() As String
            Get
                Return ResourceManager.GetString("GetFileAttributes_CreationTime_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetFileAttributes_Description() As String
            Get
                Return ResourceManager.GetString("GetFileAttributes_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetFileAttributes_Directory_Description() As String
            Get
                Return ResourceManager.GetString("GetFileAttributes_Directory_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetFileAttributes_Encrypted_Description() As String
            Get
                Return ResourceManager.GetString("GetFileAttributes_Encrypted_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetFileAttributes_File_Description() As String
            Get
                Return ResourceManager.GetString("GetFileAttributes_File_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetFileAttributes_File_DisplayName() As String
            Get
                Return ResourceManager.GetString("GetFileAttributes_File_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetFileAttributes_Hidden_Description() As String
            Get
                Return ResourceManager.GetString("GetFileAttributes_Hidden_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetFileAttributes_LastAccessTime_Description() As String
            Get
                Return ResourceManager.GetString("GetFileAttributes_LastAccessTime_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetFileAttributes_LastWriteTime_Description() As String
            Get
                Return ResourceManager.GetString("GetFileAttributes_LastWriteTime_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetFileAttributes_Msg_FileWasNotSubmitted() As String
            Get
                Return ResourceManager.GetString("GetFileAttributes_Msg_FileWasNotSubmitted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetFileAttributes_Readonly_Description() As String
            Get
                Return ResourceManager.GetString("GetFileAttributes_Readonly_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetFileAttributes_System_Description() As String
            Get
                Return ResourceManager.GetString("GetFileAttributes_System_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetFileAttributes_Title() As String
            Get
                Return ResourceManager.GetString("GetFileAttributes_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetProcessMemory_Description() As String
            Get
                Return ResourceManager.GetString("GetProcessMemory_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetProcessMemory_MemoryUsage_Description() As String
            Get
                Return ResourceManager.GetString("GetProcessMemory_MemoryUsage_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetProcessMemory_MemoryUsage_DisplayName() As String
            Get
                Return ResourceManager.GetString("GetProcessMemory_MemoryUsage_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetProcessMemory_Msg_ProgramNameWasNotSubmitted() As String
            Get
                Return ResourceManager.GetString("GetProcessMemory_Msg_ProgramNameWasNotSubmitted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetProcessMemory_Msg_TypeWasNotSubmitted() As String
            Get
                Return ResourceManager.GetString("GetProcessMemory_Msg_TypeWasNotSubmitted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetProcessMemory_Program_Description() As String
            Get
                Return ResourceManager.GetString("GetProcessMemory_Program_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetProcessMemory_Program_DisplayName() As String
            Get
                Return ResourceManager.GetString("GetProcessMemory_Program_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetProcessMemory_Title() As String
            Get
                Return ResourceManager.GetString("GetProcessMemory_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetProcessMemory_Type_Description() As String
            Get
                Return ResourceManager.GetString("GetProcessMemory_Type_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetProcessMemory_Type_DisplayName() As String
            Get
                Return ResourceManager.GetString("GetProcessMemory_Type_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetProcessMemory_Unit_Description() As String
            Get
                Return ResourceManager.GetString("GetProcessMemory_Unit_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetProcessMemory_Unit_DisplayName() As String
            Get
                Return ResourceManager.GetString("GetProcessMemory_Unit_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Global_Category_Commands() As String
            Get
                Return ResourceManager.GetString("Global_Category_Commands", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Global_Category_Input() As String
            Get
                Return ResourceManager.GetString("Global_Category_Input", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Global_Category_Message() As String
            Get
                Return ResourceManager.GetString("Global_Category_Message", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Global_Category_Options() As String
            Get
                Return ResourceManager.GetString("Global_Category_Options", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Global_Category_Output() As String
            Get
                Return ResourceManager.GetString("Global_Category_Output", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Global_Msg_FileNotFound() As String
            Get
                Return ResourceManager.GetString("Global_Msg_FileNotFound", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IfThenElse_ComparisonOperator_Description() As String
            Get
                Return ResourceManager.GetString("IfThenElse_ComparisonOperator_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IfThenElse_ComparisonOperator_DisplayName() As String
            Get
                Return ResourceManager.GetString("IfThenElse_ComparisonOperator_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IfThenElse_Description() As String
            Get
                Return ResourceManager.GetString("IfThenElse_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IfThenElse_Enum_ValueType_Boolean() As String
            Get
                Return ResourceManager.GetString("IfThenElse_Enum_ValueType_Boolean", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IfThenElse_Enum_ValueType_Number() As String
            Get
                Return ResourceManager.GetString("IfThenElse_Enum_ValueType_Number", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IfThenElse_Enum_ValueType_String() As String
            Get
                Return ResourceManager.GetString("IfThenElse_Enum_ValueType_String", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IfThenElse_Msg_LikeOnlyWithString() As String
            Get
                Return ResourceManager.GetString("IfThenElse_Msg_LikeOnlyWithString", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IfThenElse_Msg_VariableCouldntBeCastToABoolean() As String
            Get
                Return ResourceManager.GetString("IfThenElse_Msg_VariableCouldntBeCastToABoolean", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IfThenElse_Msg_VariableCouldntBeCastToANumber() As String
            Get
                Return ResourceManager.GetString("IfThenElse_Msg_VariableCouldntBeCastToANumber", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IfThenElse_Msg_VariableCouldntBeCastToAString() As String
            Get
                Return ResourceManager.GetString("IfThenElse_Msg_VariableCouldntBeCastToAString", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IfThenElse_Title() As String
            Get
                Return ResourceManager.GetString("IfThenElse_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IfThenElse_TypeOfValues_Description() As String
            Get
                Return ResourceManager.GetString("IfThenElse_TypeOfValues_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IfThenElse_TypeOfValues_DsiplayName() As String
            Get
                Return ResourceManager.GetString("IfThenElse_TypeOfValues_DsiplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IfThenElse_Value1_Description() As String
            Get
                Return ResourceManager.GetString("IfThenElse_Value1_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IfThenElse_Value1_DisplayName() As String
            Get
                Return ResourceManager.GetString("IfThenElse_Value1_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IfThenElse_Value2_Description() As String
            Get
                Return ResourceManager.GetString("IfThenElse_Value2_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IfThenElse_Value2_DisplayName() As String
            Get
                Return ResourceManager.GetString("IfThenElse_Value2_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InputBoxAct_Description() As String
            Get
                Return ResourceManager.GetString("InputBoxAct_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InputBoxAct_Input_Description() As String
            Get
                Return ResourceManager.GetString("InputBoxAct_Input_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InputBoxAct_Input_DisplayName() As String
            Get
                Return ResourceManager.GetString("InputBoxAct_Input_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InputBoxAct_Multiline_Description() As String
            Get
                Return ResourceManager.GetString("InputBoxAct_Multiline_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InputBoxAct_Multiline_DisplayName() As String
            Get
                Return ResourceManager.GetString("InputBoxAct_Multiline_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InputBoxAct_Password_Description() As String
            Get
                Return ResourceManager.GetString("InputBoxAct_Password_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InputBoxAct_Password_DisplayName() As String
            Get
                Return ResourceManager.GetString("InputBoxAct_Password_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InputBoxAct_Preset_Description() As String
            Get
                Return ResourceManager.GetString("InputBoxAct_Preset_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InputBoxAct_Preset_DisplayName() As String
            Get
                Return ResourceManager.GetString("InputBoxAct_Preset_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InputBoxAct_Text_Description() As String
            Get
                Return ResourceManager.GetString("InputBoxAct_Text_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InputBoxAct_Text_DisplayName() As String
            Get
                Return ResourceManager.GetString("InputBoxAct_Text_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InputBoxAct_Title() As String
            Get
                Return ResourceManager.GetString("InputBoxAct_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InputBoxAct_Title_Description() As String
            Get
                Return ResourceManager.GetString("InputBoxAct_Title_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InputBoxAct_Title_DisplayName() As String
            Get
                Return ResourceManager.GetString("InputBoxAct_Title_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoveFile_Copy_DisplayName() As String
            Get
                Return ResourceManager.GetString("MoveFile_Copy_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoveFile_Description() As String
            Get
                Return ResourceManager.GetString("MoveFile_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoveFile_FilePath_Description() As String
            Get
                Return ResourceManager.GetString("MoveFile_FilePath_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoveFile_FilePath_DisplayName() As String
            Get
                Return ResourceManager.GetString("MoveFile_FilePath_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoveFile_Mode_Description() As String
            Get
                Return ResourceManager.GetString("MoveFile_Mode_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoveFile_Mode_DisplayName() As String
            Get
                Return ResourceManager.GetString("MoveFile_Mode_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoveFile_Move_DisplayName() As String
            Get
                Return ResourceManager.GetString("MoveFile_Move_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoveFile_Msg_DestinationFileNotExists() As String
            Get
                Return ResourceManager.GetString("MoveFile_Msg_DestinationFileNotExists", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoveFile_Msg_NoPath() As String
            Get
                Return ResourceManager.GetString("MoveFile_Msg_NoPath", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoveFile_Msg_SourceFileNotExists() As String
            Get
                Return ResourceManager.GetString("MoveFile_Msg_SourceFileNotExists", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoveFile_NewPath_Description() As String
            Get
                Return ResourceManager.GetString("MoveFile_NewPath_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoveFile_NewPath_DisplayName() As String
            Get
                Return ResourceManager.GetString("MoveFile_NewPath_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Movefile_Overwrite_Description() As String
            Get
                Return ResourceManager.GetString("Movefile_Overwrite_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoveFile_Overwrite_DisplayName() As String
            Get
                Return ResourceManager.GetString("MoveFile_Overwrite_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoveFile_Title() As String
            Get
                Return ResourceManager.GetString("MoveFile_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBoxAct_Button_Description() As String
            Get
                Return ResourceManager.GetString("MsgBoxAct_Button_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBoxAct_Button_DisplayName() As String
            Get
                Return ResourceManager.GetString("MsgBoxAct_Button_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBoxAct_ButtonEnum_AbortRetryIgnore() As String
            Get
                Return ResourceManager.GetString("MsgBoxAct_ButtonEnum_AbortRetryIgnore", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBoxAct_ButtonEnum_Cancel() As String
            Get
                Return ResourceManager.GetString("MsgBoxAct_ButtonEnum_Cancel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBoxAct_ButtonEnum_None() As String
            Get
                Return ResourceManager.GetString("MsgBoxAct_ButtonEnum_None", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBoxAct_ButtonEnum_Ok() As String
            Get
                Return ResourceManager.GetString("MsgBoxAct_ButtonEnum_Ok", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBoxAct_ButtonEnum_OkCancel() As String
            Get
                Return ResourceManager.GetString("MsgBoxAct_ButtonEnum_OkCancel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBoxAct_ButtonEnum_RetryCancel() As String
            Get
                Return ResourceManager.GetString("MsgBoxAct_ButtonEnum_RetryCancel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBoxAct_ButtonEnum_YesNo() As String
            Get
                Return ResourceManager.GetString("MsgBoxAct_ButtonEnum_YesNo", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBoxAct_ButtonEnum_YesNoCancel() As String
            Get
                Return ResourceManager.GetString("MsgBoxAct_ButtonEnum_YesNoCancel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBoxAct_Category_Progress() As String
            Get
                Return ResourceManager.GetString("MsgBoxAct_Category_Progress", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBoxAct_DefaultButton_Description() As String
            Get
                Return ResourceManager.GetString("MsgBoxAct_DefaultButton_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBoxAct_DefaultButton_DisplayName() As String
            Get
                Return ResourceManager.GetString("MsgBoxAct_DefaultButton_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBoxAct_Description() As String
            Get
                Return ResourceManager.GetString("MsgBoxAct_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBoxAct_Progress_Description() As String
            Get
                Return ResourceManager.GetString("MsgBoxAct_Progress_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBoxAct_Progress_DisplayName() As String
            Get
                Return ResourceManager.GetString("MsgBoxAct_Progress_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBoxAct_Progressbar_Description() As String
            Get
                Return ResourceManager.GetString("MsgBoxAct_Progressbar_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBoxAct_Progressbar_DisplayName() As String
            Get
                Return ResourceManager.GetString("MsgBoxAct_Progressbar_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBoxAct_Result_Description() As String
            Get
                Return ResourceManager.GetString("MsgBoxAct_Result_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBoxAct_Result_DisplayName() As String
            Get
                Return ResourceManager.GetString("MsgBoxAct_Result_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBoxAct_ShowText_Description() As String
            Get
                Return ResourceManager.GetString("MsgBoxAct_ShowText_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBoxAct_ShowText_DisplayName() As String
            Get
                Return ResourceManager.GetString("MsgBoxAct_ShowText_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBoxAct_Style_Description() As String
            Get
                Return ResourceManager.GetString("MsgBoxAct_Style_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBoxAct_Style_DisplayName() As String
            Get
                Return ResourceManager.GetString("MsgBoxAct_Style_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBoxAct_StyleEnum_Critical() As String
            Get
                Return ResourceManager.GetString("MsgBoxAct_StyleEnum_Critical", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBoxAct_StyleEnum_Exclamation() As String
            Get
                Return ResourceManager.GetString("MsgBoxAct_StyleEnum_Exclamation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBoxAct_StyleEnum_Information() As String
            Get
                Return ResourceManager.GetString("MsgBoxAct_StyleEnum_Information", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBoxAct_StyleEnum_None() As String
            Get
                Return ResourceManager.GetString("MsgBoxAct_StyleEnum_None", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBoxAct_StyleEnum_Question() As String
            Get
                Return ResourceManager.GetString("MsgBoxAct_StyleEnum_Question", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBoxAct_Text_Description() As String
            Get
                Return ResourceManager.GetString("MsgBoxAct_Text_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBoxAct_Text_DisplayName() As String
            Get
                Return ResourceManager.GetString("MsgBoxAct_Text_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBoxAct_Title() As String
            Get
                Return ResourceManager.GetString("MsgBoxAct_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBoxAct_Title_Description() As String
            Get
                Return ResourceManager.GetString("MsgBoxAct_Title_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBoxAct_Title_DisplayName() As String
            Get
                Return ResourceManager.GetString("MsgBoxAct_Title_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PdfPrint_ColorPrinting() As String
            Get
                Return ResourceManager.GetString("PdfPrint_ColorPrinting", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PdfPrint_ColorPrinting_Description() As String
            Get
                Return ResourceManager.GetString("PdfPrint_ColorPrinting_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PdfPrint_Landscape() As String
            Get
                Return ResourceManager.GetString("PdfPrint_Landscape", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PdfPrint_Landscape_Description() As String
            Get
                Return ResourceManager.GetString("PdfPrint_Landscape_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PdfPrint_PaperSource() As String
            Get
                Return ResourceManager.GetString("PdfPrint_PaperSource", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PdfPrint_PaperSource_Description() As String
            Get
                Return ResourceManager.GetString("PdfPrint_PaperSource_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PdfPrint_Password() As String
            Get
                Return ResourceManager.GetString("PdfPrint_Password", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PdfPrint_Password_Description() As String
            Get
                Return ResourceManager.GetString("PdfPrint_Password_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PdfPrint_PdfDirectory_Description() As String
            Get
                Return ResourceManager.GetString("PdfPrint_PdfDirectory_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PdfPrint_PdfFile() As String
            Get
                Return ResourceManager.GetString("PdfPrint_PdfFile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PdfPrint_Printer() As String
            Get
                Return ResourceManager.GetString("PdfPrint_Printer", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PdfPrint_Printer_Description() As String
            Get
                Return ResourceManager.GetString("PdfPrint_Printer_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PdfPrint_Scaling() As String
            Get
                Return ResourceManager.GetString("PdfPrint_Scaling", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PdfPrint_Scaling_Description() As String
            Get
                Return ResourceManager.GetString("PdfPrint_Scaling_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PrintPdf_Description() As String
            Get
                Return ResourceManager.GetString("PrintPdf_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PrintPdf_Title() As String
            Get
                Return ResourceManager.GetString("PrintPdf_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadFile_Description() As String
            Get
                Return ResourceManager.GetString("ReadFile_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadFile_Encoding_Description() As String
            Get
                Return ResourceManager.GetString("ReadFile_Encoding_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadFile_Encoding_DisplayName() As String
            Get
                Return ResourceManager.GetString("ReadFile_Encoding_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadFile_FilePath_Description() As String
            Get
                Return ResourceManager.GetString("ReadFile_FilePath_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadFile_FilePath_DisplayName() As String
            Get
                Return ResourceManager.GetString("ReadFile_FilePath_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadFile_Msg_NoVariableInText() As String
            Get
                Return ResourceManager.GetString("ReadFile_Msg_NoVariableInText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadFile_Text_DefaultValue() As String
            Get
                Return ResourceManager.GetString("ReadFile_Text_DefaultValue", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadFile_Text_Description() As String
            Get
                Return ResourceManager.GetString("ReadFile_Text_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadFile_Text_DisplayName() As String
            Get
                Return ResourceManager.GetString("ReadFile_Text_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadFile_Title() As String
            Get
                Return ResourceManager.GetString("ReadFile_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunScript_Assemblies_Description() As String
            Get
                Return ResourceManager.GetString("RunScript_Assemblies_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunScript_Assemblies_DisplayName() As String
            Get
                Return ResourceManager.GetString("RunScript_Assemblies_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunScript_ClassName_Description() As String
            Get
                Return ResourceManager.GetString("RunScript_ClassName_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunScript_ClassName_DisplayName() As String
            Get
                Return ResourceManager.GetString("RunScript_ClassName_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunScript_ClassSub_Description() As String
            Get
                Return ResourceManager.GetString("RunScript_ClassSub_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunScript_ClassSub_DisplayName() As String
            Get
                Return ResourceManager.GetString("RunScript_ClassSub_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunScript_Description() As String
            Get
                Return ResourceManager.GetString("RunScript_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunScript_File_Description() As String
            Get
                Return ResourceManager.GetString("RunScript_File_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunScript_File_DisplayName() As String
            Get
                Return ResourceManager.GetString("RunScript_File_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunScript_FilePath_DialogFilter() As String
            Get
                Return ResourceManager.GetString("RunScript_FilePath_DialogFilter", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunScript_FilePath_DialogTitle() As String
            Get
                Return ResourceManager.GetString("RunScript_FilePath_DialogTitle", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunScript_Msg_ClassNameMustBeSubmitted() As String
            Get
                Return ResourceManager.GetString("RunScript_Msg_ClassNameMustBeSubmitted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunScript_Msg_ClassNotExists() As String
            Get
                Return ResourceManager.GetString("RunScript_Msg_ClassNotExists", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunScript_Msg_ErrorInScript() As String
            Get
                Return ResourceManager.GetString("RunScript_Msg_ErrorInScript", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunScript_Msg_ErrorRunningScript() As String
            Get
                Return ResourceManager.GetString("RunScript_Msg_ErrorRunningScript", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunScript_Msg_FileNotExists() As String
            Get
                Return ResourceManager.GetString("RunScript_Msg_FileNotExists", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunScript_Msg_FilepathMustBeSubmitted() As String
            Get
                Return ResourceManager.GetString("RunScript_Msg_FilepathMustBeSubmitted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunScript_Msg_NonAssistedScript() As String
            Get
                Return ResourceManager.GetString("RunScript_Msg_NonAssistedScript", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunScript_Msg_ProcedureNameMustBeSubmitted() As String
            Get
                Return ResourceManager.GetString("RunScript_Msg_ProcedureNameMustBeSubmitted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunScript_Msg_ProcedureNotExists() As String
            Get
                Return ResourceManager.GetString("RunScript_Msg_ProcedureNotExists", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunScript_Msg_WrongParameter1Type() As String
            Get
                Return ResourceManager.GetString("RunScript_Msg_WrongParameter1Type", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunScript_Msg_WrongParameter2Type() As String
            Get
                Return ResourceManager.GetString("RunScript_Msg_WrongParameter2Type", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunScript_Msg_WrongParameterCount() As String
            Get
                Return ResourceManager.GetString("RunScript_Msg_WrongParameterCount", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunScript_Msg_WrongParameterType() As String
            Get
                Return ResourceManager.GetString("RunScript_Msg_WrongParameterType", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunScript_Title() As String
            Get
                Return ResourceManager.GetString("RunScript_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunScriptRoslyn_File_Description() As String
            Get
                Return ResourceManager.GetString("RunScriptRoslyn_File_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunScriptRoslyn_Title() As String
            Get
                Return ResourceManager.GetString("RunScriptRoslyn_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectCase_Description() As String
            Get
                Return ResourceManager.GetString("SelectCase_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectCase_Msg_Comparedfailed() As String
            Get
                Return ResourceManager.GetString("SelectCase_Msg_Comparedfailed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectCase_Name() As String
            Get
                Return ResourceManager.GetString("SelectCase_Name", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectCase_Statement_Titel() As String
            Get
                Return ResourceManager.GetString("SelectCase_Statement_Titel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectCase_Titel() As String
            Get
                Return ResourceManager.GetString("SelectCase_Titel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectCase_Value_Description() As String
            Get
                Return ResourceManager.GetString("SelectCase_Value_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectCase_Value_DisplayName() As String
            Get
                Return ResourceManager.GetString("SelectCase_Value_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectFolder_Description() As String
            Get
                Return ResourceManager.GetString("SelectFolder_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectFolder_Multiselect_Description() As String
            Get
                Return ResourceManager.GetString("SelectFolder_Multiselect_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectFolder_Multiselect_DisplayName() As String
            Get
                Return ResourceManager.GetString("SelectFolder_Multiselect_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectFolder_SelectedFolder_Description() As String
            Get
                Return ResourceManager.GetString("SelectFolder_SelectedFolder_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectFolder_SelectedFolder_DisplayName() As String
            Get
                Return ResourceManager.GetString("SelectFolder_SelectedFolder_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectFolder_SelectedFolders_Description() As String
            Get
                Return ResourceManager.GetString("SelectFolder_SelectedFolders_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectFolder_SelectedFolders_DisplayName() As String
            Get
                Return ResourceManager.GetString("SelectFolder_SelectedFolders_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectFolder_StartFolder_Description() As String
            Get
                Return ResourceManager.GetString("SelectFolder_StartFolder_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectFolder_StartFolder_DisplayName() As String
            Get
                Return ResourceManager.GetString("SelectFolder_StartFolder_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectFolder_Title() As String
            Get
                Return ResourceManager.GetString("SelectFolder_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectFolder_Title_Description() As String
            Get
                Return ResourceManager.GetString("SelectFolder_Title_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectFolder_Title_DisplayName() As String
            Get
                Return ResourceManager.GetString("SelectFolder_Title_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_attachments_Description() As String
            Get
                Return ResourceManager.GetString("SendMail_attachments_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_attachments_DisplayName() As String
            Get
                Return ResourceManager.GetString("SendMail_attachments_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_blindcarboncopy_Description() As String
            Get
                Return ResourceManager.GetString("SendMail_blindcarboncopy_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_blindcarboncopy_DisplayName() As String
            Get
                Return ResourceManager.GetString("SendMail_blindcarboncopy_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_carboncopy_Description() As String
            Get
                Return ResourceManager.GetString("SendMail_carboncopy_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_carboncopy_DisplayName() As String
            Get
                Return ResourceManager.GetString("SendMail_carboncopy_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_Category_Server() As String
            Get
                Return ResourceManager.GetString("SendMail_Category_Server", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_Description() As String
            Get
                Return ResourceManager.GetString("SendMail_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_IsHtml_Description() As String
            Get
                Return ResourceManager.GetString("SendMail_IsHtml_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_IsHtml_DisplayName() As String
            Get
                Return ResourceManager.GetString("SendMail_IsHtml_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_Msg_NoPassword() As String
            Get
                Return ResourceManager.GetString("SendMail_Msg_NoPassword", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_Msg_NoPort() As String
            Get
                Return ResourceManager.GetString("SendMail_Msg_NoPort", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_Msg_NoReceiver() As String
            Get
                Return ResourceManager.GetString("SendMail_Msg_NoReceiver", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_Msg_NoSender() As String
            Get
                Return ResourceManager.GetString("SendMail_Msg_NoSender", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_Msg_NoServer() As String
            Get
                Return ResourceManager.GetString("SendMail_Msg_NoServer", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_Msg_NoUserName() As String
            Get
                Return ResourceManager.GetString("SendMail_Msg_NoUserName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_Msg_PortIsNoInt() As String
            Get
                Return ResourceManager.GetString("SendMail_Msg_PortIsNoInt", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_password_Description() As String
            Get
                Return ResourceManager.GetString("SendMail_password_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_password_DisplayName() As String
            Get
                Return ResourceManager.GetString("SendMail_password_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_port_Description() As String
            Get
                Return ResourceManager.GetString("SendMail_port_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_port_DisplayName() As String
            Get
                Return ResourceManager.GetString("SendMail_port_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_priority_Description() As String
            Get
                Return ResourceManager.GetString("SendMail_priority_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_priority_DisplayName() As String
            Get
                Return ResourceManager.GetString("SendMail_priority_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_PriorityHigh_DisplayName() As String
            Get
                Return ResourceManager.GetString("SendMail_PriorityHigh_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_PriorityLow_DisplayName() As String
            Get
                Return ResourceManager.GetString("SendMail_PriorityLow_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_PriorityNormal_DisplayName() As String
            Get
                Return ResourceManager.GetString("SendMail_PriorityNormal_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_receiver_Description() As String
            Get
                Return ResourceManager.GetString("SendMail_receiver_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_receiver_DisplayName() As String
            Get
                Return ResourceManager.GetString("SendMail_receiver_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_sender_Description() As String
            Get
                Return ResourceManager.GetString("SendMail_sender_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_sender_DisplayName() As String
            Get
                Return ResourceManager.GetString("SendMail_sender_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_server_Description() As String
            Get
                Return ResourceManager.GetString("SendMail_server_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_server_DisplayName() As String
            Get
                Return ResourceManager.GetString("SendMail_server_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_subject_Description() As String
            Get
                Return ResourceManager.GetString("SendMail_subject_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_subject_DisplayName() As String
            Get
                Return ResourceManager.GetString("SendMail_subject_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_text_Description() As String
            Get
                Return ResourceManager.GetString("SendMail_text_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_text_DisplayName() As String
            Get
                Return ResourceManager.GetString("SendMail_text_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_Title() As String
            Get
                Return ResourceManager.GetString("SendMail_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_username_Description() As String
            Get
                Return ResourceManager.GetString("SendMail_username_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_username_DisplayName() As String
            Get
                Return ResourceManager.GetString("SendMail_username_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_useSsl_Description() As String
            Get
                Return ResourceManager.GetString("SendMail_useSsl_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendMail_useSsl_DisplayName() As String
            Get
                Return ResourceManager.GetString("SendMail_useSsl_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetFileAttributes_Archive_Description() As String
            Get
                Return ResourceManager.GetString("SetFileAttributes_Archive_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetFileAttributes_CreationTime_Description() As String
            Get
                Return ResourceManager.GetString("SetFileAttributes_CreationTime_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetFileAttributes_Description() As String
            Get
                Return ResourceManager.GetString("SetFileAttributes_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetFileAttributes_File_Description() As String
            Get
                Return ResourceManager.GetString("SetFileAttributes_File_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetFileAttributes_File_DisplayName() As String
            Get
                Return ResourceManager.GetString("SetFileAttributes_File_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetFileAttributes_Hidden_Description() As String
            Get
                Return ResourceManager.GetString("SetFileAttributes_Hidden_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetFileAttributes_LastAccessTime_Description() As String
            Get
                Return ResourceManager.GetString("SetFileAttributes_LastAccessTime_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetFileAttributes_LastWriteTime_Description() As String
            Get
                Return ResourceManager.GetString("SetFileAttributes_LastWriteTime_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetFileAttributes_Msg_FileWasNotSubmitted() As String
            Get
                Return ResourceManager.GetString("SetFileAttributes_Msg_FileWasNotSubmitted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetFileAttributes_Readonly_Description() As String
            Get
                Return ResourceManager.GetString("SetFileAttributes_Readonly_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetFileAttributes_System_Description() As String
            Get
                Return ResourceManager.GetString("SetFileAttributes_System_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetFileAttributes_Title() As String
            Get
                Return ResourceManager.GetString("SetFileAttributes_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetVariable_Category_Value() As String
            Get
                Return ResourceManager.GetString("SetVariable_Category_Value", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetVariable_Category_Variable() As String
            Get
                Return ResourceManager.GetString("SetVariable_Category_Variable", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetVariable_Description() As String
            Get
                Return ResourceManager.GetString("SetVariable_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetVariable_Msg_NameOfVariableWasNotSubmitted() As String
            Get
                Return ResourceManager.GetString("SetVariable_Msg_NameOfVariableWasNotSubmitted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetVariable_Msg_PositionMustBeGreaterThenZero() As String
            Get
                Return ResourceManager.GetString("SetVariable_Msg_PositionMustBeGreaterThenZero", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetVariable_Msg_PositionMustBeInteger() As String
            Get
                Return ResourceManager.GetString("SetVariable_Msg_PositionMustBeInteger", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetVariable_Msg_PositionMustBeSmallerThenNumberOfElements() As String
            Get
                Return ResourceManager.GetString("SetVariable_Msg_PositionMustBeSmallerThenNumberOfElements", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetVariable_Name_Description() As String
            Get
                Return ResourceManager.GetString("SetVariable_Name_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetVariable_Name_DisplayName() As String
            Get
                Return ResourceManager.GetString("SetVariable_Name_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetVariable_PositionValue_Description() As String
            Get
                Return ResourceManager.GetString("SetVariable_PositionValue_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetVariable_PositionValue_DisplayName() As String
            Get
                Return ResourceManager.GetString("SetVariable_PositionValue_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetVariable_PositionVariable_Description() As String
            Get
                Return ResourceManager.GetString("SetVariable_PositionVariable_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetVariable_PositionVariable_DisplayName() As String
            Get
                Return ResourceManager.GetString("SetVariable_PositionVariable_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetVariable_Title() As String
            Get
                Return ResourceManager.GetString("SetVariable_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetVariable_Value_Description() As String
            Get
                Return ResourceManager.GetString("SetVariable_Value_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetVariable_Value_DisplayName() As String
            Get
                Return ResourceManager.GetString("SetVariable_Value_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Sleep_Description() As String
            Get
                Return ResourceManager.GetString("Sleep_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Sleep_Milliseconds_Description() As String
            Get
                Return ResourceManager.GetString("Sleep_Milliseconds_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Sleep_Milliseconds_DisplayName() As String
            Get
                Return ResourceManager.GetString("Sleep_Milliseconds_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Sleep_Title() As String
            Get
                Return ResourceManager.GetString("Sleep_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartProcess_Description() As String
            Get
                Return ResourceManager.GetString("StartProcess_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartProcess_File_Description() As String
            Get
                Return ResourceManager.GetString("StartProcess_File_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartProcess_File_DisplayName() As String
            Get
                Return ResourceManager.GetString("StartProcess_File_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartProcess_Msg_ProcessWasntKilledInTime() As String
            Get
                Return ResourceManager.GetString("StartProcess_Msg_ProcessWasntKilledInTime", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartProcess_Output_Description() As String
            Get
                Return ResourceManager.GetString("StartProcess_Output_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartProcess_Output_DisplayName() As String
            Get
                Return ResourceManager.GetString("StartProcess_Output_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartProcess_Parameter_Description() As String
            Get
                Return ResourceManager.GetString("StartProcess_Parameter_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartProcess_Parameter_DisplayName() As String
            Get
                Return ResourceManager.GetString("StartProcess_Parameter_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartProcess_Start_Error() As String
            Get
                Return ResourceManager.GetString("StartProcess_Start_Error", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartProcess_TimeToWait_Description() As String
            Get
                Return ResourceManager.GetString("StartProcess_TimeToWait_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartProcess_TimeToWait_DisplayName() As String
            Get
                Return ResourceManager.GetString("StartProcess_TimeToWait_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartProcess_Title() As String
            Get
                Return ResourceManager.GetString("StartProcess_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartProcess_Wait_Description() As String
            Get
                Return ResourceManager.GetString("StartProcess_Wait_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartProcess_Wait_DisplayName() As String
            Get
                Return ResourceManager.GetString("StartProcess_Wait_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartProcess_WindowStyle_Description() As String
            Get
                Return ResourceManager.GetString("StartProcess_WindowStyle_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartProcess_WindowStyle_DisplayName() As String
            Get
                Return ResourceManager.GetString("StartProcess_WindowStyle_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartProcess_WorkingDirectory_Description() As String
            Get
                Return ResourceManager.GetString("StartProcess_WorkingDirectory_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartProcess_WorkingDirectory_DisplayName() As String
            Get
                Return ResourceManager.GetString("StartProcess_WorkingDirectory_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Statement_ComparisonOperator_Discription() As String
            Get
                Return ResourceManager.GetString("Statement_ComparisonOperator_Discription", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Statement_Description() As String
            Get
                Return ResourceManager.GetString("Statement_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Statement_Description2() As String
            Get
                Return ResourceManager.GetString("Statement_Description2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Statement_False_DisplayName() As String
            Get
                Return ResourceManager.GetString("Statement_False_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Statement_Title() As String
            Get
                Return ResourceManager.GetString("Statement_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Statement_True_DisplayName() As String
            Get
                Return ResourceManager.GetString("Statement_True_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Statement_Value_Description() As String
            Get
                Return ResourceManager.GetString("Statement_Value_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Statement_Value_Description2() As String
            Get
                Return ResourceManager.GetString("Statement_Value_Description2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Statement_Value_DisplayName() As String
            Get
                Return ResourceManager.GetString("Statement_Value_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThrowError_Description() As String
            Get
                Return ResourceManager.GetString("ThrowError_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThrowError_Message_Description() As String
            Get
                Return ResourceManager.GetString("ThrowError_Message_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThrowError_Message_DisplayName() As String
            Get
                Return ResourceManager.GetString("ThrowError_Message_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThrowError_Title() As String
            Get
                Return ResourceManager.GetString("ThrowError_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnipFile_ZipFile_DisplayName() As String
            Get
                Return ResourceManager.GetString("UnipFile_ZipFile_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnzipFile_Description() As String
            Get
                Return ResourceManager.GetString("UnzipFile_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnzipFile_DisplayName() As String
            Get
                Return ResourceManager.GetString("UnzipFile_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnzipFile_Msg_ErrorUnzip() As String
            Get
                Return ResourceManager.GetString("UnzipFile_Msg_ErrorUnzip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnzipFile_Msg_NoPath() As String
            Get
                Return ResourceManager.GetString("UnzipFile_Msg_NoPath", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnzipFile_Msg_NoResolvedPath() As String
            Get
                Return ResourceManager.GetString("UnzipFile_Msg_NoResolvedPath", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnzipFile_Msg_NoResolvedZipFile() As String
            Get
                Return ResourceManager.GetString("UnzipFile_Msg_NoResolvedZipFile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnzipFile_Msg_NoZipFile() As String
            Get
                Return ResourceManager.GetString("UnzipFile_Msg_NoZipFile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnzipFile_Password_Description() As String
            Get
                Return ResourceManager.GetString("UnzipFile_Password_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnzipFile_Password_DisplayName() As String
            Get
                Return ResourceManager.GetString("UnzipFile_Password_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnzipFile_Path_Description() As String
            Get
                Return ResourceManager.GetString("UnzipFile_Path_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnzipFile_Path_DisplayName() As String
            Get
                Return ResourceManager.GetString("UnzipFile_Path_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnzipFile_ZipFile_Description() As String
            Get
                Return ResourceManager.GetString("UnzipFile_ZipFile_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WriteFile_Append_Description() As String
            Get
                Return ResourceManager.GetString("WriteFile_Append_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WriteFile_Append_DisplayName() As String
            Get
                Return ResourceManager.GetString("WriteFile_Append_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WriteFile_Description() As String
            Get
                Return ResourceManager.GetString("WriteFile_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WriteFile_Encoding_Description() As String
            Get
                Return ResourceManager.GetString("WriteFile_Encoding_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WriteFile_Encoding_DisplayName() As String
            Get
                Return ResourceManager.GetString("WriteFile_Encoding_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WriteFile_FilePath_Description() As String
            Get
                Return ResourceManager.GetString("WriteFile_FilePath_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WriteFile_FilePath_DisplayName() As String
            Get
                Return ResourceManager.GetString("WriteFile_FilePath_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WriteFile_LineBreak_Description() As String
            Get
                Return ResourceManager.GetString("WriteFile_LineBreak_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WriteFile_LineBreak_DisplayName() As String
            Get
                Return ResourceManager.GetString("WriteFile_LineBreak_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WriteFile_Text_Description() As String
            Get
                Return ResourceManager.GetString("WriteFile_Text_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WriteFile_Text_DisplayName() As String
            Get
                Return ResourceManager.GetString("WriteFile_Text_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WriteFile_Title() As String
            Get
                Return ResourceManager.GetString("WriteFile_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ZipFiles_ArchiveFormat_Description() As String
            Get
                Return ResourceManager.GetString("ZipFiles_ArchiveFormat_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ZipFiles_ArchiveFormat_DisplayName() As String
            Get
                Return ResourceManager.GetString("ZipFiles_ArchiveFormat_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ZipFiles_CompressionLevel_Description() As String
            Get
                Return ResourceManager.GetString("ZipFiles_CompressionLevel_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ZipFiles_CompressionLevel_DisplayName() As String
            Get
                Return ResourceManager.GetString("ZipFiles_CompressionLevel_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ZipFiles_Description() As String
            Get
                Return ResourceManager.GetString("ZipFiles_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ZipFiles_DisplayName() As String
            Get
                Return ResourceManager.GetString("ZipFiles_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ZipFiles_FilePaths_Description() As String
            Get
                Return ResourceManager.GetString("ZipFiles_FilePaths_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ZipFiles_FilePaths_DisplayName() As String
            Get
                Return ResourceManager.GetString("ZipFiles_FilePaths_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ZipFiles_GZipExtension_DisplayName() As String
            Get
                Return ResourceManager.GetString("ZipFiles_GZipExtension_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ZipFiles_LevelFast_DisplayName() As String
            Get
                Return ResourceManager.GetString("ZipFiles_LevelFast_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ZipFiles_LevelHigh_DisplayName() As String
            Get
                Return ResourceManager.GetString("ZipFiles_LevelHigh_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ZipFiles_LevelLow_DisplayName() As String
            Get
                Return ResourceManager.GetString("ZipFiles_LevelLow_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ZipFiles_LevelNone_DisplayName() As String
            Get
                Return ResourceManager.GetString("ZipFiles_LevelNone_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ZipFiles_LevelNormal_DisplayName() As String
            Get
                Return ResourceManager.GetString("ZipFiles_LevelNormal_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ZipFiles_LevelUltra_DisplayName() As String
            Get
                Return ResourceManager.GetString("ZipFiles_LevelUltra_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ZipFiles_Msg_NoFiles() As String
            Get
                Return ResourceManager.GetString("ZipFiles_Msg_NoFiles", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ZipFiles_Msg_NoZipFile() As String
            Get
                Return ResourceManager.GetString("ZipFiles_Msg_NoZipFile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ZipFiles_Msg_PathIsFolderPath() As String
            Get
                Return ResourceManager.GetString("ZipFiles_Msg_PathIsFolderPath", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ZipFiles_Password_Description() As String
            Get
                Return ResourceManager.GetString("ZipFiles_Password_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ZipFiles_Password_DisplayName() As String
            Get
                Return ResourceManager.GetString("ZipFiles_Password_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ZipFiles_SevenZipExtension_DisplayName() As String
            Get
                Return ResourceManager.GetString("ZipFiles_SevenZipExtension_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ZipFiles_ZipExtension_DisplayName() As String
            Get
                Return ResourceManager.GetString("ZipFiles_ZipExtension_DisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ZipFiles_ZipFile_Description() As String
            Get
                Return ResourceManager.GetString("ZipFiles_ZipFile_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ZipFiles_ZipFile_DisplayName() As String
            Get
                Return ResourceManager.GetString("ZipFiles_ZipFile_DisplayName", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
