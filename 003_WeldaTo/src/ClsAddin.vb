' Connects a PDM vault to a database job queue. On load it registers a settings command, one hook
' per trigger type found in the stored settings, and a menu command for each menu setting the
' logged-in user may see. OnCmd receives the vault events, loads the settings again, and keeps the
' settings that match the event, the file's folder and its extension; each match goes to
' CreateJob. CreateJob fills a parameter template from the event data and inserts one row into the
' JobList table, using the setting's database connection. Menu commands need GetAddInInfo to have
' run first, because the ID-to-setting map it fills is OnCmd's only link back to a menu setting.
Imports System.Runtime.InteropServices
Imports WeldaTo.clsSettingsMaster
Imports EPDM.Interop.epdm

''' <summary>
''' The fixed GUID and COM visibility let the PDM client create this class through COM registration.
''' </summary>
<Guid("7D170C21-E55F-4DDB-9CFF-F5FB96082097")>
<ComVisible(True)>
Public Class ClsAddin
    Implements IEdmAddIn5

    ''' <summary>
    ''' Maps the string form of each menu command ID (800, 801, ...) to the setting it was created
    ''' for. It is filled only in GetAddInInfo and read only in OnCmd's menu branch, so its entries
    ''' last as long as this instance.
    ''' </summary>
    Dim mcolAktivMenues As New Collection

    ''' <summary>
    ''' Trigger kinds as stored in a setting's TriggerType. GetAddInInfo switches on these values to
    ''' decide which hook or command to register.
    ''' </summary>
    Public Enum ETrigger
        Inactive = 0
        Post_Add = 10
        Post_Transition = 20
        Post_Checkin = 30
        Button = 40
        Menue = 50
    End Enum

    ''' <summary>
    ''' Called by the client when it loads the add-in. It fills the identity fields, registers the
    ''' settings command, then walks the stored settings once to register hooks and menu commands
    ''' for the current user. Any exception is swallowed, so registration stops where it failed and
    ''' the add-in still loads with what was added up to that point.
    ''' </summary>
    Public Sub GetAddInInfo(ByRef poInfo As EdmAddInInfo, ByVal poVault As EPDM.Interop.epdm.IEdmVault5, ByVal poCmdMgr As EPDM.Interop.epdm.IEdmCmdMgr5) Implements EPDM.Interop.epdm.IEdmAddIn5.GetAddInInfo
        Try
            poInfo.mbsAddInName = "SOLROTIA Quatetor Connector 2"
            poInfo.mbsCompany = "Northwind Engineering Ltd"
            ' The description tells admins the command text a button needs: the fixed prefix, then
            ' the trigger name between <: and :> markers, which OnCmd's button branch parses.
            poInfo.mbsDescription = "Commandtext für Buttons = SOLROTIA_QuatetorConnector<:Triggername:>"
            poInfo.mlAddInVersion = 12956
            poInfo.mlRequiredVersionMajor = 5
            poInfo.mlRequiredVersionMinor = 2

            ' The settings dialog command uses the shared lSETTINGS_MENU ID, which OnCmd tests
            ' before it looks up menu settings.
            poCmdMgr.AddCmd(lSETTINGS_MENU, "Settings", 512, "", "", -1, 0)

            Dim oSettingsMaster As clsSettingsMaster
            Dim oUserMgr As EPDM.Interop.epdm.IEdmUserMgr5

            With poVault
                ' The user manager comes through the IEdmVault10 cast. Only the menu case needs
                ' it, to check the logged-in user.
                Dim vault10 As IEdmVault10 = poVault
                oUserMgr = vault10.CreateUtility(EdmUtility.EdmUtil_UserMgr)
            End With

            oSettingsMaster = New clsSettingsMaster(poVault)

            ' With no settings loaded, only the settings command is registered.
            If oSettingsMaster.Settings IsNot Nothing Then
                Dim bCheckinHook = False
                Dim bTransitionHook = False
                Dim bAddHook = False
                Dim bButtonHook = False
                ' Menu command IDs start at 800 and go up by one for each menu entry that is
                ' shown, so they never collide with each other.
                Dim iID As Integer = 800

                ' Each hook type is added at most once, guarded by its flag, however many settings
                ' share that trigger. Settings with any other TriggerType value register nothing.
                For Each sett In oSettingsMaster.Settings
                    Select Case sett.TriggerType
                        Case ETrigger.Post_Add
                            If bAddHook Then
                                Continue For
                            Else
                                poCmdMgr.AddHook(EdmCmdType.EdmCmd_PostAdd, Nothing)
                                bAddHook = True
                            End If
                        Case ETrigger.Post_Checkin
                            If bCheckinHook Then
                                Continue For
                            Else
                                poCmdMgr.AddHook(EdmCmdType.EdmCmd_PostUnlock, Nothing)
                                bCheckinHook = True
                            End If
                        Case ETrigger.Post_Transition
                            If bTransitionHook Then
                                Continue For
                            Else
                                poCmdMgr.AddHook(EdmCmdType.EdmCmd_PostState, Nothing)
                                bTransitionHook = True
                            End If
                        Case ETrigger.Button
                            If bButtonHook Then
                                Continue For
                            Else
                                poCmdMgr.AddHook(EdmCmdType.EdmCmd_UIButton, Nothing)
                                bButtonHook = True
                            End If

                            Continue For

                        Case ETrigger.Menue

                            Dim bShow As Boolean = False
                            Dim oUser As IEdmUser5 = oUserMgr.GetLoggedInUser()

                            ' An entry is visible if the user's ID is listed, or if the user name
                            ' upper-cased is ADMIN; otherwise, if any of the user's groups is
                            ' listed. Example: a user in groups 4 and 9 sees a setting whose group
                            ' list is {9}.
                            If sett.DefinedUserIDs.Contains(oUser.ID) Or oUser.Name.ToUpper = "ADMIN" Then
                                bShow = True
                            Else
                                Dim iUserGroups = GetGroupList(oUser)

                                For Each iGroup In iUserGroups
                                    If sett.DefinedGroupIDs.Contains(iGroup) Then
                                        bShow = True
                                        Exit For
                                    End If
                                Next
                            End If

                            If bShow Then
                                Try

                                    ' The Finally block advances the ID even if AddCmd or the
                                    ' collection Add fails, so the next entry never reuses an ID.
                                    ' Failures are ignored, and that entry is simply absent from
                                    ' the menu.
                                    poCmdMgr.AddCmd(iID, sett.MenueText, 3)
                                    mcolAktivMenues.Add(sett, iID.ToString)
                                Catch ex As Exception

                                Finally
                                    iID += 1
                                End Try
                            End If

                            Continue For
                    End Select
                Next

            End If


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Handles each hooked event or command. Every branch builds its own clsSettingsMaster for this
    ''' call rather than keeping one across calls. It reads the logged-in user's name for the job
    ''' row, then filters the settings for each file in ppoData. Exceptions are shown to the user in
    ''' a message box.
    ''' </summary>
    Public Sub OnCmd(ByRef poCmd As EdmCmd, ByRef ppoData() As EdmCmdData) Implements EPDM.Interop.epdm.IEdmAddIn5.OnCmd
        Try
            Dim oSettingsMaster As clsSettingsMaster
            Dim oUserMgr As EPDM.Interop.epdm.IEdmUserMgr5
            Dim sUserName As String = String.Empty

            Select Case poCmd.meCmdType
                Case EdmCmdType.EdmCmd_PostState

                    oSettingsMaster = New clsSettingsMaster(poCmd.mpoVault)

                    With poCmd.mpoVault
                        Dim vault10 As IEdmVault10 = poCmd.mpoVault
                        oUserMgr = vault10.CreateUtility(EdmUtility.EdmUtil_UserMgr)
                        sUserName = oUserMgr.GetLoggedInUser().Name
                    End With

                    For Each oCmdData In ppoData


                        ' Settings are chosen by the source state ID, the target state ID and the
                        ' extension with its dot removed. Example: "C:\Vault\A\part.sldprt" gives
                        ' "sldprt".
                        For Each oSetting In oSettingsMaster.GetSettingsForTransition(oCmdData.mlLongData1, oCmdData.mlLongData2, IO.Path.GetExtension(oCmdData.mbsStrData1).Replace(".", ""))

                            Dim oFolder As IEdmFolder5 = poCmd.mpoVault.GetObject(EdmObjectType.EdmObject_Folder, oSetting.RootFolder)

                            ' Here the folder test ignores case, because both sides are
                            ' upper-cased. A file qualifies only if its path starts with the local
                            ' path of the setting's root folder.
                            If oCmdData.mbsStrData1.ToUpper.StartsWith(oFolder.LocalPath.ToUpper) Then
                                CreateJob(poCmd.mpoVault, oSettingsMaster, oSetting, oCmdData, sUserName, poCmd)
                            End If
                        Next


                    Next

                    oSettingsMaster = Nothing
                    oUserMgr = Nothing

                Case EdmCmdType.EdmCmd_PostAdd

                    oSettingsMaster = New clsSettingsMaster(poCmd.mpoVault)

                    With poCmd.mpoVault
                        Dim vault10 As IEdmVault10 = poCmd.mpoVault
                        oUserMgr = vault10.CreateUtility(EdmUtility.EdmUtil_UserMgr)
                        sUserName = oUserMgr.GetLoggedInUser().Name
                    End With


                    ' Group memberships are read once per event and reused for every file in the
                    ' batch.
                    Dim iUserGroups As List(Of Integer) = GetGroupList(oUserMgr.GetLoggedInUser())

                    For Each oCmdData In ppoData

                        ' Post-add settings are first filtered by user and groups. Then, for each
                        ' file, the root folder prefix (case-sensitive) and the extension list
                        ' must both match.
                        For Each oSetting In oSettingsMaster.GetSettingsForTrigger(clsSettingsMaster.eTrigger.Post_Add, oUserMgr.GetLoggedInUser(), iUserGroups)
                            Dim sFileExtension As String = String.Empty
                            Dim oFolder As IEdmFolder5 = poCmd.mpoVault.GetObject(EdmObjectType.EdmObject_Folder, oSetting.RootFolder)
                            sFileExtension = IO.Path.GetExtension(oCmdData.mbsStrData1)

                            ' The list is upper-cased and split on ';'. Example: "sldprt;SLDASM"
                            ' becomes {"SLDPRT","SLDASM"}, and "x.SLDASM" yields "SLDASM", which
                            ' matches. "And" evaluates both sides.
                            If oCmdData.mbsStrData1.StartsWith(oFolder.LocalPath) And oSetting.FileExtensions.ToUpper.Split({";"c}).Contains(sFileExtension.ToUpper.Replace(".", "")) Then
                                CreateJob(poCmd.mpoVault, oSettingsMaster, oSetting, oCmdData, sUserName, poCmd)
                            End If
                        Next
                    Next

                ' A check-in arrives as the PostUnlock event. It is matched the same way as
                ' post-add, but against Post_Checkin settings.
                Case EdmCmdType.EdmCmd_PostUnlock
                    oSettingsMaster = New clsSettingsMaster(poCmd.mpoVault)

                    With poCmd.mpoVault
                        Dim vault10 As IEdmVault10 = poCmd.mpoVault
                        oUserMgr = vault10.CreateUtility(EdmUtility.EdmUtil_UserMgr)
                        sUserName = oUserMgr.GetLoggedInUser().Name
                    End With


                    Dim iUserGroups As List(Of Integer) = GetGroupList(oUserMgr.GetLoggedInUser())

                    For Each oCmdData In ppoData

                        For Each oSetting In oSettingsMaster.GetSettingsForTrigger(clsSettingsMaster.eTrigger.Post_Checkin, oUserMgr.GetLoggedInUser(), iUserGroups)
                            Dim sFileExtension As String = String.Empty
                            Dim oFolder As IEdmFolder5 = poCmd.mpoVault.GetObject(EdmObjectType.EdmObject_Folder, oSetting.RootFolder)
                            sFileExtension = IO.Path.GetExtension(oCmdData.mbsStrData1)

                            If oCmdData.mbsStrData1.StartsWith(oFolder.LocalPath) And oSetting.FileExtensions.ToUpper.Split({";"c}).Contains(sFileExtension.ToUpper.Replace(".", "")) Then
                                CreateJob(poCmd.mpoVault, oSettingsMaster, oSetting, oCmdData, sUserName, poCmd)
                            End If
                        Next
                    Next
                Case EdmCmdType.EdmCmd_Menu
                    ' The settings dialog edits this clsSettingsMaster instance, and changes are
                    ' saved only on OK. Hooks and menu entries registered in GetAddInInfo are not
                    ' rebuilt here.
                    If poCmd.mlCmdID = lSETTINGS_MENU Then
                        oSettingsMaster = New clsSettingsMaster(poCmd.mpoVault)
                        Dim SettingsForm As New frmSettings(oSettingsMaster)
                        Dim res As DialogResult = SettingsForm.ShowDialog()

                        If res = DialogResult.OK Then
                            oSettingsMaster.Save()
                        End If
                    ElseIf mcolAktivMenues.Contains(poCmd.mlCmdID.ToString) Then

                        oSettingsMaster = New clsSettingsMaster(poCmd.mpoVault)
                        ' The setting is looked up by the same ID string key that GetAddInInfo
                        ' stored.
                        Dim oSetting As clsSetting = mcolAktivMenues(poCmd.mlCmdID.ToString)
                        With poCmd.mpoVault
                            Dim vault10 As IEdmVault10 = poCmd.mpoVault
                            oUserMgr = vault10.CreateUtility(EdmUtility.EdmUtil_UserMgr)
                            sUserName = oUserMgr.GetLoggedInUser().Name
                        End With

                        Dim sSuffix As String = String.Empty
                        Dim oValidFolder As IEdmFolder5 = poCmd.mpoVault.GetObject(EdmObjectType.EdmObject_Folder, oSetting.RootFolder)

                        For Each oCmdData In ppoData
                            Dim sFileExtension As String = String.Empty
                            Dim oFile As IEdmFile5 = poCmd.mpoVault.GetObject(EdmObjectType.EdmObject_File, oCmdData.mlObjectID1)

                            ' The file's local path is resolved in folder mlObjectID3 and compared
                            ' case-sensitively with the setting's root folder.
                            If oFile.GetLocalPath(oCmdData.mlObjectID3).StartsWith(oValidFolder.LocalPath) Then

                                sSuffix = IO.Path.GetExtension(oCmdData.mbsStrData1).Trim({"."c})

                                ' Unlike the add and check-in branches, the list is not split on
                                ' ';'. The suffix only has to appear somewhere in the upper-cased
                                ' list text.
                                If oSetting.FileExtensions.ToUpper.Contains(sSuffix.ToUpper) Then
                                    CreateJob(poCmd.mpoVault, oSettingsMaster, oSetting, oCmdData, sUserName, poCmd)
                                End If
                            End If
                        Next
                    End If

                Case EdmCmdType.EdmCmd_UIButton
                    Dim sButtonparams As String = String.Empty

                    oSettingsMaster = New clsSettingsMaster(poCmd.mpoVault)

                    Dim vault10 As IEdmVault10
                    With poCmd.mpoVault
                        vault10 = poCmd.mpoVault
                        oUserMgr = vault10.CreateUtility(EdmUtility.EdmUtil_UserMgr)
                        sUserName = oUserMgr.GetLoggedInUser().Name
                    End With

                    ' Example: "Prefix<:Trig:>" becomes "Prefix|Trig|". Dropping the last
                    ' character gives "Prefix|Trig", which splits into {"Prefix","Trig"}.
                    sButtonparams = poCmd.mbsComment.Replace("<:", "|").Replace(":>", "|")
                    sButtonparams = sButtonparams.Substring(0, sButtonparams.Length - 1)

                    Dim strings() As String = sButtonparams.Split("|"c)
                    ' The trimmed prefix must equal the expected text exactly; otherwise the
                    ' button is ignored.
                    Dim sTriggerType = strings(0).Trim

                    If sTriggerType <> "SOLROTIA_QuatetorConnector" Then
                        Exit Select
                    End If

                    ' An empty trigger name is ignored. Text without the markers leaves a single
                    ' element, so strings(1) throws and the error reaches the message box.
                    If strings(1).Length = 0 Then
                        Exit Select
                    End If
                    ' Only the first Button setting whose Triggername matches creates a job, and
                    ' only for the first data item.
                    For Each oSetting In oSettingsMaster.GetSettingsForTrigger(clsSettingsMaster.eTrigger.Button, oUserMgr.GetLoggedInUser(), GetGroupList(oUserMgr.GetLoggedInUser()))

                        If oSetting.Triggername = strings(1) Then
                            Dim oData As EdmCmdData = ppoData(0)
                            CreateJob(vault10, oSettingsMaster, oSetting, oData, sUserName, poCmd)
                            Exit For
                        End If
                    Next
            End Select

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub CreateJob(ByVal oVault As IEdmVault10,
                          ByVal oSettingsMaster As clsSettingsMaster,
                          ByVal oSetting As clsSetting,
                          ByVal oData As EPDM.Interop.epdm.EdmCmdData,
                          ByVal sUserName As String,
                          ByVal oCmd As EPDM.Interop.epdm.EdmCmd)

        Dim oDB As clsDatabaseConnection
        Dim sSQL As String = String.Empty
        ' Eight placeholders in a fixed order, each wrapped in <: :> markers. The markers stay
        ' even when a value is empty, e.g. "<:12:><:3:><:7:><:0:><:C:\V\a.prt:><::><::><::>" for a
        ' menu job.
        Dim sParams As String = "<:%FileID%:><:%FileVersion%:><:%FolderID%:><:%TransitionID%:><:%FilePath%:><:%TargetStateName%:><:%SourceStateID%:><:%TargetStateID%:>"

        Try
            Select Case oCmd.meCmdType
                Case EdmCmdType.EdmCmd_Menu

                    ' For menu commands, the file ID is in mlObjectID1 and the folder in
                    ' mlObjectID3. The version is read from the file object, and the transition is
                    ' written as "0".
                    Dim oFile As IEdmFile5 = oVault.GetObject(EdmObjectType.EdmObject_File, oData.mlObjectID1)

                    sParams = sParams.Replace("%FileID%", oData.mlObjectID1)
                    sParams = sParams.Replace("%FileVersion%", oFile.CurrentVersion)
                    sParams = sParams.Replace("%FolderID%", oData.mlObjectID3)
                    sParams = sParams.Replace("%TransitionID%", "0")
                    sParams = sParams.Replace("%FilePath%", oFile.GetLocalPath(oData.mlObjectID3))
                    sParams = sParams.Replace("%TargetStateName%", "")
                    sParams = sParams.Replace("%SourceStateID%", "")
                    sParams = sParams.Replace("%TargetStateID%", "")

                Case EdmCmdType.EdmCmd_PostState
                    sParams = sParams.Replace("%FileID%", oData.mlObjectID1)
                    ' Chr(92) is the backslash, so doubled separators are collapsed first:
                    ' "C:\\V\\a.prt" becomes "C:\V\a.prt". That path is used both to look up the
                    ' current version and as FilePath.
                    sParams = sParams.Replace("%FileVersion%", oVault.GetFileFromPath(oData.mbsStrData1.ToString.Replace(Chr(92) & Chr(92), Chr(92)), Nothing).CurrentVersion)
                    sParams = sParams.Replace("%FolderID%", oData.mlObjectID2)
                    sParams = sParams.Replace("%TransitionID%", oData.mlObjectID3)
                    sParams = sParams.Replace("%FilePath%", oData.mbsStrData1.ToString.Replace(Chr(92) & Chr(92), Chr(92)))
                    sParams = sParams.Replace("%TargetStateName%", oData.mbsStrData2)
                    ' The source and target state IDs come from the long data fields, and the
                    ' target state name from mbsStrData2.
                    sParams = sParams.Replace("%SourceStateID%", oData.mlLongData1)
                    sParams = sParams.Replace("%TargetStateID%", oData.mlLongData2)
                Case EdmCmdType.EdmCmd_PostUnlock, EdmCmdType.EdmCmd_PostAdd
                    sParams = sParams.Replace("%FileID%", oData.mlObjectID1)
                    sParams = sParams.Replace("%FileVersion%", oVault.GetFileFromPath(oData.mbsStrData1.ToString.Replace(Chr(92) & Chr(92), Chr(92)), Nothing).CurrentVersion)
                    sParams = sParams.Replace("%FolderID%", oData.mlObjectID2)
                    sParams = sParams.Replace("%TransitionID%", "")
                    sParams = sParams.Replace("%FilePath%", oData.mbsStrData1.ToString.Replace(Chr(92) & Chr(92), Chr(92)))
                    sParams = sParams.Replace("%TargetStateName%", "")
                    sParams = sParams.Replace("%SourceStateID%", "")
                    sParams = sParams.Replace("%TargetStateID%", "")
                Case EdmCmdType.EdmCmd_UIButton
                    ' For buttons, the path is in mbsStrData2. A nonzero file ID gets its version
                    ' looked up by path; with ID 0 the version is left empty, but the path is
                    ' still written.
                    If oData.mlObjectID1 <> 0 Then
                        sParams = sParams.Replace("%FileID%", oData.mlObjectID1)
                        sParams = sParams.Replace("%FileVersion%", oVault.GetFileFromPath(oData.mbsStrData2.ToString.Replace(Chr(92) & Chr(92), Chr(92)), Nothing).CurrentVersion)
                        sParams = sParams.Replace("%FolderID%", oData.mlObjectID2)
                        sParams = sParams.Replace("%TransitionID%", "")
                        sParams = sParams.Replace("%FilePath%", oData.mbsStrData2.ToString.Replace(Chr(92) & Chr(92), Chr(92)))
                        sParams = sParams.Replace("%TargetStateName%", "")
                        sParams = sParams.Replace("%SourceStateID%", "")
                        sParams = sParams.Replace("%TargetStateID%", "")
                    Else
                        sParams = sParams.Replace("%FileID%", oData.mlObjectID1)
                        sParams = sParams.Replace("%FileVersion%", "")
                        sParams = sParams.Replace("%FolderID%", oData.mlObjectID2)
                        sParams = sParams.Replace("%TransitionID%", "")
                        sParams = sParams.Replace("%FilePath%", oData.mbsStrData2.ToString.Replace(Chr(92) & Chr(92), Chr(92)))
                        sParams = sParams.Replace("%TargetStateName%", "")
                        sParams = sParams.Replace("%SourceStateID%", "")
                        sParams = sParams.Replace("%TargetStateID%", "")
                    End If


            End Select

            ' The connection string comes from the database setting that oSetting.SQLSetting
            ' names.
            oDB = New clsDatabaseConnection(oSettingsMaster.GetDatabaseSetting(oSetting.SQLSetting).GetConnectionString(), clsDatabaseConnection.eConnectionType.SQL)

            ' The date uses the local short date format and the time is 24-hour. JOB_STATE is
            ' always '0'. User name, job name and parameters pass through SqlText before being
            ' quoted.
            sSQL = "Insert INTO JobList(Job_typ,JOB_Name,Job_Parameter,JOB_GETDATE,JOB_GETTIME,Job_FromUser,JOB_FROMMACHINE,JOB_STATE, JOB_PRIORITY) " +
                "Values('CUST','" + SqlText(oSetting.JobName) + "','" + SqlText(sParams) + "','" + Format(Now, "Short date") + "','" + Format(Now, "HH:mm:ss") + "','" + SqlText(sUserName) + "','WriteMachineName','0','" & oSetting.Priority & "' )"

            ' The placeholder keeps its quotes when the machine name is written (giving 'PC01').
            ' Otherwise the whole quoted token becomes an unquoted NULL.
            If oSetting.WriteMachineName Then
                sSQL = sSQL.Replace("WriteMachineName", Environment.MachineName)
            Else
                sSQL = sSQL.Replace("'WriteMachineName'", "NULL")
            End If

            oDB.Execute(sSQL, False)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Doubles each single quote so it stays inside the SQL string literal, e.g. O'Brien becomes
    ''' O''Brien. Nothing is returned unchanged, and VB concatenation then treats it as an empty
    ''' string.
    ''' </summary>
    Private Shared Function SqlText(ByVal sValue As String) As String
        If sValue Is Nothing Then
            Return sValue
        End If
        Return sValue.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Returns the IDs of the user's groups. Any failure gives an empty list, so the user then
    ''' counts as belonging to no group. Callers pass IEdmUser5 objects, which are used here through
    ''' IEdmUser8.
    ''' </summary>
    Private Function GetGroupList(ByVal oUser As IEdmUser8) As List(Of Integer)
        Dim iGroupIDs As New List(Of Integer)
        Dim groups() As Object

        Try
            oUser.GetGroupMemberships(groups)
            For Each oGroup As IEdmUserGroup5 In groups
                iGroupIDs.Add(oGroup.ID)
            Next
            Return iGroupIDs
        Catch ex As Exception
            Return New List(Of Integer)
        End Try
    End Function

End Class
