' Builds the SolidWorks command group for JobWorks. The group has one menu and toolbar button per
' job, then a spacer, a settings entry, an optional log-folder entry and two register entries.
' Each button names its add-in callback as a string, and per-job callbacks carry the job id.
' Callers must set the job list through the two-argument Initialize before the parameterless
' Initialize builds the group. The finished group is handed to CmdControls on the base class.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Imports UiManager

Imports SOLROTIA.FrameWork.MVVM.IOService

Imports QuateTor.JobWorks.Icons

Namespace UI
Class SolidWorksUiManager
    Inherits UiManagerBase

    ''' <summary>
    ''' These command ids must stay unique within the group. Job buttons take 502 upward, directly
    ''' after the settings id 501.
    ''' </summary>
    Private Const MainCmdGroupId As Integer = 500
    Private Const JobWorksMenuId As Integer = 501
    Private Const JobWorksRegisterMenu As Integer = 800
    Private Const JobWorksRegisterTest As Integer = 801
    Private Const JobWorksRegisterFull As Integer = 802
    Private Const JobWorksShowLogDirectory As Integer = 803

    Private _jobs As Jobs.Jobs

    Friend Sub New(swApp As ISldWorks, cookie As Integer)
        MyBase.New(swApp, cookie)
    End Sub

    Private ReadOnly _messageService As IMessageService

    ''' <summary>
    ''' This stores the job list and then builds the UI. The message service argument is not kept.
    ''' </summary>
    Public Overloads Sub Initialize(messageService As IMessageService, jobs As Jobs.Jobs)
        _jobs = jobs
        Initialize()
    End Sub

    ''' <summary>
    ''' This reads _jobs, so it needs the two-argument overload to have set the list first.
    ''' </summary>
    Public Overloads Overrides Sub Initialize()
        Dim iconfactory = New IconFactory(_jobs)
        ' There is one icon list per pixel size, 20 to 128, in matching order for job icons and
        ' main icons.
        Dim maingroup = New CmdGroup(MainCmdGroupId) With {
             .Title = "JobWorks",
             .Tooltip = "JobWorks",
             .Position = -1,
             .IconList = {iconfactory.Px20IconList, iconfactory.Px32IconList, iconfactory.Px40IconList,
                          iconfactory.Px64IconList, iconfactory.Px96IconList, iconfactory.Px128IconList},
             .MainIconList = {iconfactory.MainIcon20Px, iconfactory.MainIcon32Px, iconfactory.MainIcon40Px,
                          iconfactory.MainIcon64Px, iconfactory.MainIcon96Px, iconfactory.MainIcon128Px},
             .HasToolbar = True,
             .HasMenu = True,
             .ShowInDocumentType = swDocTemplateTypes_e.swDocTemplateTypeNONE + swDocTemplateTypes_e.swDocTemplateTypeASSEMBLY + swDocTemplateTypes_e.swDocTemplateTypeDRAWING + swDocTemplateTypes_e.swDocTemplateTypePART
            }

        ' One list is reused for every job and cleared on each pass. ToArray gives each button its
        ' own array.
        Dim itemdoctypes = New List(Of swDocumentTypes_e)
        Dim cmditem As CmdItem
        For i = 0 To _jobs.Count - 1
            ' Unless the full-function mode is on, the loop stops after indexes 0 and 1, so five
            ' jobs yield only ids 502 and 503.
            If Not AppSettings.MainSettings.FunctionsMode = AppSettings.MainSettings.FunctionsModeEnum.FullFunction AndAlso i > 1 Then Exit For
            Dim item = _jobs(i)
            itemdoctypes.Clear()
            If item.ShowNoDoc Then itemdoctypes.Add(swDocumentTypes_e.swDocNONE)
            If item.ShowPart Then itemdoctypes.Add(swDocumentTypes_e.swDocPART)
            If item.ShowAssembly Then itemdoctypes.Add(swDocumentTypes_e.swDocASSEMBLY)
            If item.ShowDrawing Then itemdoctypes.Add(swDocumentTypes_e.swDocDRAWING)

            ' The id is offset by the job's position, not its JobId. The callback strings embed
            ' the JobId, so JobId 7 gives "RunJob(7)" and "EnableJob(7)".
            cmditem = New CmdItem(JobWorksMenuId + 1 + i) With {
                 .Name = item.Name,
                 .Position = -1,
                 .Hint = item.Description,
                 .Tooltip = item.Name,
                 .ImageListIndex = item.IconIndex,
                 .CallbackFunctionName = "RunJob(" & item.JobId & ")",
                 .EnableCallbackFunctionName = "EnableJob(" & item.JobId & ")",
                 .MenuToolbarOption = swCommandItemType_e.swMenuItem Or swCommandItemType_e.swToolbarItem,
                 .CommandTabDocTypeOption = itemdoctypes.ToArray,
                 .CommandTabButtonTextDisplayOption = swCommandTabButtonTextDisplay_e.swCommandTabButton_TextBelow
            }

            maingroup.Items.Add(cmditem)
        Next

        ' The spacer separates the job buttons from the fixed utility entries below.
        maingroup.Items.Add(CmdItem.Spacer(swCommandItemType_e.swMenuItem Or swCommandItemType_e.swToolbarItem))

        ' Settings is a menu-only entry, with no enable callback and no command-tab document
        ' types.
        cmditem = New CmdItem(JobWorksMenuId) With {
            .Name = My.Resources.Language.UI_SettingsTitle,
            .Position = -1,
            .Hint = My.Resources.Language.UI_SettingsDescription,
            .Tooltip = My.Resources.Language.UI_SettingsTitle,
            .ImageListIndex = IconIndex.Settings,
            .CallbackFunctionName = "OpenSettingsWindow",
            .EnableCallbackFunctionName = "",
             .MenuToolbarOption = swCommandItemType_e.swMenuItem,
             .CommandTabDocTypeOption = {},
             .CommandTabButtonTextDisplayOption = swCommandTabButtonTextDisplay_e.swCommandTabButton_TextBelow
        }
        maingroup.Items.Add(cmditem)

        ' The log-directory entry is added only when the settings allow it, and its availability
        ' is then decided by the EnableShowLogDirectory callback.
        If (AppSettings.MainSettings.CanOpenLogDirectory) Then
            cmditem = New CmdItem(JobWorksShowLogDirectory) With {
            .Name = My.Resources.Language.UI_ShowLogDirectory,
            .Position = -1,
            .Hint = My.Resources.Language.UI_ShowLogDirectory,
            .Tooltip = My.Resources.Language.UI_ShowLogDirectory,
            .ImageListIndex = -1,
            .CallbackFunctionName = "OpenShowLogDirectory",
            .EnableCallbackFunctionName = "EnableShowLogDirectory",
             .MenuToolbarOption = swCommandItemType_e.swMenuItem,
             .CommandTabDocTypeOption = {},
             .CommandTabButtonTextDisplayOption = swCommandTabButtonTextDisplay_e.swCommandTabButton_TextBelow
        }
            maingroup.Items.Add(cmditem)
        End If

        ' The test-registration entry has an enable callback, unlike the full-registration entry
        ' below it.
        cmditem = New CmdItem(JobWorksRegisterTest) With {
           .Name = My.Resources.Language.UI_RegisterTestTitle,
           .Position = -1,
           .Hint = My.Resources.Language.UI_RegisterTestTitle,
           .Tooltip = My.Resources.Language.UI_RegisterTestTitle,
           .ImageListIndex = -1,
           .CallbackFunctionName = "OpenRegisterTestWindow",
           .EnableCallbackFunctionName = "EnableRegisterTestWindow",
            .MenuToolbarOption = swCommandItemType_e.swMenuItem,
            .CommandTabDocTypeOption = {},
            .CommandTabButtonTextDisplayOption = swCommandTabButtonTextDisplay_e.swCommandTabButton_TextBelow
        }
        maingroup.Items.Add(cmditem)

        cmditem = New CmdItem(JobWorksRegisterFull) With {
           .Name = My.Resources.Language.UI_RegisterFullTitle,
           .Position = -1,
           .Hint = My.Resources.Language.UI_RegisterFullTitle,
           .Tooltip = My.Resources.Language.UI_RegisterFullTitle,
           .ImageListIndex = -1,
           .CallbackFunctionName = "OpenRegisterFullWindow",
           .EnableCallbackFunctionName = "",
            .MenuToolbarOption = swCommandItemType_e.swMenuItem,
            .CommandTabDocTypeOption = {},
            .CommandTabButtonTextDisplayOption = swCommandTabButtonTextDisplay_e.swCommandTabButton_TextBelow
        }
        maingroup.Items.Add(cmditem)

        ' The group is only queued on the base class here. Later base-class code is left to create
        ' it in SolidWorks.
        CmdControls.Add(maingroup)
    End Sub

End Class
End Namespace
