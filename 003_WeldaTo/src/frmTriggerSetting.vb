' Edits one trigger setting in a dialog. On load it fills the database combo, the trigger-type
' list, the group and user grids and the workflow combos from the vault, then copies the setting's
' values into those controls. The chosen trigger type decides which control groups are visible.
' Transitions are changed directly on the setting's Transitions list and rebound to the grid after
' each change, while all other fields go back to the setting only through SaveSettings on OK. Load
' order matters: every list must be filled before LoadSettings selects values and sets flags, and
' mfLoad and mfAutoSwitch mute combo handlers while the code repopulates them itself.
Imports WeldaTo.clsSettingsMaster

Public Class frmTriggerSetting

#Region "mVars"
    ''' <summary>
    ''' The object being edited, changed in place: the transition add, delete and relink steps
    ''' change its Transitions list at once, so those changes remain even when the dialog is
    ''' cancelled.
    ''' </summary>
    Private moSetting As clsSetting
    ''' <summary>
    ''' Holds the folder ID shown in txtFolder. LoadSettings takes it from the setting, a successful
    ''' browse replaces it, and SaveSettings writes it back.
    ''' </summary>
    Private mlFolderID As Long
    Private moVault As EPDM.Interop.epdm.IEdmVault14
    Private moSettingsMaster As clsSettingsMaster
    Private mcolTriggerTypes As New List(Of clsComboBoxMapping)
    Private mlstGroups As New List(Of clsComboBoxMapping)
    Private mlstUsers As New List(Of clsComboBoxMapping)
    Private mlstWorkflow As New List(Of clsComboBoxMapping)
    Private mlstTargetWorkflow As New List(Of clsComboBoxMapping)
    Private mlstState As New List(Of clsComboBoxMapping)
    ''' <summary>
    ''' Created in the constructor and used for every caption and for the trigger-type display
    ''' texts.
    ''' </summary>
    Private moLanguageResource As Resources.ResourceManager
    ''' <summary>
    ''' Stays Nothing in this class, so each GetString call uses the current UI culture.
    ''' </summary>
    Private moCulture As Globalization.CultureInfo
    ''' <summary>
    ''' Set by cboWorkflow_SelectedIndexChanged while it reselects the source, destination and
    ''' target workflow, so cboSource_SelectedIndexChanged does not run FillTargetStates for each
    ''' step. The handler calls it once at the end.
    ''' </summary>
    Private mfAutoSwitch As Boolean = False
    ''' <summary>
    ''' Stays True until Load has finished, so cboWorkflow changes raised while the lists are being
    ''' filled are ignored.
    ''' </summary>
    Private mfLoad As Boolean = True
    ''' <summary>
    ''' True once FillUser has read all groups and users; only then are the permission lists saved.
    ''' </summary>
    Private mfUsersLoaded As Boolean = False
#End Region

#Region "Construktor"
    ''' <summary>
    ''' Only stores the references and opens the resource file; all vault reads happen later in the
    ''' Load handler.
    ''' </summary>
    Public Sub New(ByVal oSetting As clsSetting, ByVal oVault As EPDM.Interop.epdm.IEdmVault14, ByVal oSettingsMaster As clsSettingsMaster)
        InitializeComponent()
        moSetting = oSetting
        moVault = oVault
        moSettingsMaster = oSettingsMaster

        ' hier LanguageResource einbinden
        moLanguageResource = Resources.ResourceManager.CreateFileBasedResourceManager("JBC_Language", System.IO.Path.GetDirectoryName(
                System.Reflection.Assembly.GetCallingAssembly().Location), Nothing)
        ' Lets resource keys match regardless of letter case.
        moLanguageResource.IgnoreCase = True
    End Sub
#End Region

#Region "Language"
    ''' <summary>
    ''' Runs last in Load and overwrites the designer captions. If one lookup throws, the message is
    ''' shown and the captions after it keep their designer text.
    ''' </summary>
    Private Sub SetLanguage()
        Try
            Me.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERSETTINGS, moCulture)
            fraGeneral.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERSETTINGS_GENERAL, moCulture)
            lblTriggername.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERSETTINGS_TRIGGERNAME, moCulture)
            lblJobName.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERSETTINGS_JOBNAME, moCulture)
            lblTriggerType.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERSETTINGS_TYPE, moCulture)
            chkWriteMachineName.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERSETTINGS_WRITEMACHINENAME, moCulture)
            lblPriority.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERSETTINGS_PRIORITY, moCulture)

            grpSQL.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERSETTINGS_DATABASE, moCulture)
            lblSQLServer.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERSETTINGS_SERVER, moCulture)

            grpFiles.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERSETTINGS_FILES, moCulture)
            lblRootFolder.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERSETTINGS_FOLDER, moCulture)
            lblFileExtensions.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERSETTINGS_FILEEXTENSIONS, moCulture)

            grpMenue.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERSETTINGS_MENU, moCulture)
            lblMenuname.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERSETTINGS_MENUNAME, moCulture)

            grpPermissions.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERSETTINGS_PERMISSIONS, moCulture)
            lblGroups.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERSETTINGS_GROUPS, moCulture)
            lblUser.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERSETTINGS_USERS, moCulture)

            grpWorkflow.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERSETTINGS_TRANSITIONS, moCulture)
            lblWorkflow.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERSETTINGS_SOURCEWORKFLOW, moCulture)
            lblDestinationWorkflow.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERSETTINGS_TARGETWORKFLOW, moCulture)
            lblSourceState.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERSETTINGS_SOURCESTATE, moCulture)
            lblTargetState.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERSETTINGS_DESTINATIONSTATE, moCulture)

            cmdAdd.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERSETTINGS_ADD, moCulture)
            cmdDelete.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERSETTINGS_DELETE, moCulture)
            ' The grid column headers reuse the keys of the source and target state labels.
            colDestinationState.HeaderText = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERSETTINGS_DESTINATIONSTATE, moCulture)
            colSourcestate.HeaderText = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERSETTINGS_SOURCESTATE, moCulture)

            cmdOk.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_OK, moCulture)
            cmdCancel.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_CANCEL, moCulture)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
#End Region

#Region "DefineTrigger"
    ''' <summary>
    ''' Builds the six trigger-type entries in a fixed order, starting with Inactive, each pairing a
    ''' translated text with an eTrigger value. Any error is swallowed, which can leave the combo
    ''' with only part of the list or none.
    ''' </summary>
    Private Sub DefineTrigger()
        Try
            Dim oComboMapping As New clsComboBoxMapping
            oComboMapping.Displaymember = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERTYPE_INACTIVE, moCulture)
            oComboMapping.ValueMember = eTrigger.Inactive
            mcolTriggerTypes.Add(oComboMapping)
            ' Each entry needs a fresh instance; reusing the old one would put the same object in
            ' the list several times.
            oComboMapping = New clsComboBoxMapping
            oComboMapping.Displaymember = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERTYPE_ADD, moCulture)
            oComboMapping.ValueMember = eTrigger.Post_Add
            mcolTriggerTypes.Add(oComboMapping)

            oComboMapping = New clsComboBoxMapping
            oComboMapping.Displaymember = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERTYPE_WORKFLOW, moCulture)
            oComboMapping.ValueMember = eTrigger.Post_Transition
            mcolTriggerTypes.Add(oComboMapping)

            oComboMapping = New clsComboBoxMapping
            oComboMapping.Displaymember = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERTYPE_CHECKIN, moCulture)
            oComboMapping.ValueMember = eTrigger.Post_Checkin
            mcolTriggerTypes.Add(oComboMapping)

            oComboMapping = New clsComboBoxMapping
            oComboMapping.Displaymember = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERTYPE_BUTTON, moCulture)
            oComboMapping.ValueMember = eTrigger.Button
            mcolTriggerTypes.Add(oComboMapping)

            oComboMapping = New clsComboBoxMapping
            oComboMapping.Displaymember = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERTYPE_MENU, moCulture)
            oComboMapping.ValueMember = eTrigger.Menue
            mcolTriggerTypes.Add(oComboMapping)

            ' Binds only after the list is complete; binding selects the first entry and so raises
            ' cboTriggerType_SelectedIndexChanged for it.
            cboTriggerType.DataSource = mcolTriggerTypes
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "User"
    ''' <summary>
    ''' Gets the user manager from the vault and walks all groups, then all users, with position
    ''' cursors, turning each into a name/ID entry whose Flag stays False until LoadSettings.
    ''' mfUsersLoaded is set only after both loops finish, so a failure part-way leaves the stored
    ''' permission lists untouched on save.
    ''' </summary>
    Private Sub FillUser()
        Try
            ' Columns come from the designer; without this the grids would add a column for every
            ' property of the mapping class.
            dgvGroups.AutoGenerateColumns = False
            dgvUsers.AutoGenerateColumns = False

            Dim oUserMgr As EPDM.Interop.epdm.IEdmUserMgr5

            oUserMgr = CType(moVault.CreateUtility(EPDM.Interop.epdm.EdmUtility.EdmUtil_UserMgr), EPDM.Interop.epdm.IEdmUserMgr5)

            Dim oPos As EPDM.Interop.epdm.IEdmPos5 = oUserMgr.GetFirstUserGroupPosition()
            ' GetNextUserGroup returns the current item and advances oPos; IsNull turns True after
            ' the last one.
            Do Until oPos.IsNull
                Dim oUserGroup As EPDM.Interop.epdm.IEdmUserGroup5 = oUserMgr.GetNextUserGroup(oPos)
                Dim oCMB As New clsComboBoxMapping
                oCMB.Displaymember = oUserGroup.Name
                oCMB.ValueMember = oUserGroup.ID
                mlstGroups.Add(oCMB)
            Loop

            ' The grid is bound to the list's own objects, so edits made in the grid land on the
            ' entries SaveSettings reads.
            dgvGroups.DataSource = mlstGroups

            oPos = oUserMgr.GetFirstUserPosition()
            Do Until oPos.IsNull
                Dim oUser As EPDM.Interop.epdm.IEdmUser5 = oUserMgr.GetNextUser(oPos)
                Dim oCMB As New clsComboBoxMapping
                oCMB.Displaymember = oUser.Name
                oCMB.ValueMember = oUser.ID
                mlstUsers.Add(oCMB)
            Loop

            dgvUsers.DataSource = mlstUsers
            mfUsersLoaded = True

            Dim oWorkflowmgr As EPDM.Interop.epdm.IEdmWorkflowMgr6 = moVault.CreateUtility(EPDM.Interop.epdm.EdmUtility.EdmUtil_WorkflowMgr)
            oPos = oWorkflowmgr.GetFirstWorkflowPosition

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
#End Region

#Region "Form"
    ''' <summary>
    ''' Fills the databases before LoadSettings sets cboSQLServer.Text, the trigger types before it
    ''' sets SelectedValue, and the group and user lists before it sets flags. An exception escaping
    ''' here is swallowed and leaves mfLoad True, which keeps the cboWorkflow handler inactive.
    ''' </summary>
    Private Sub frmTriggerSetting_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            dgvWorkflow.AutoGenerateColumns = False
            FillSQLSettingsList()
            DefineTrigger()
            FillUser()
            FillWorkflows()
            LoadSettings()

            SetLanguage()
            mfLoad = False
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            ' Closes without calling SaveSettings; only transition edits have already reached the
            ' setting.
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Try
            ' SaveSettings catches its own errors, so the dialog still returns OK after a partial
            ' copy.
            SaveSettings()
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Hides all five groups, then shows the ones that belong to the chosen type, for example SQL,
    ''' workflow and files for Post_Transition, with permissions hidden. Inactive or no selection
    ''' falls to Case Else and leaves everything hidden. Suspending the flow panel's layout makes it
    ''' rearrange once instead of after each change.
    ''' </summary>
    Private Sub cboTriggerType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTriggerType.SelectedIndexChanged
        Try
            flpSettings.SuspendLayout()

            grpMenue.Visible = False
            grpSQL.Visible = False
            grpWorkflow.Visible = False
            grpFiles.Visible = False
            grpPermissions.Visible = False

            Select Case cboTriggerType.SelectedValue
                Case eTrigger.Menue
                    grpMenue.Visible = True
                    grpSQL.Visible = True
                    grpFiles.Visible = True
                    grpPermissions.Visible = True
                Case eTrigger.Post_Add
                    grpPermissions.Visible = True
                    grpFiles.Visible = True
                    grpSQL.Visible = True
                Case eTrigger.Post_Checkin
                    grpSQL.Visible = True
                    grpFiles.Visible = True
                    grpPermissions.Visible = True
                Case eTrigger.Post_Transition
                    grpSQL.Visible = True
                    grpWorkflow.Visible = True
                    grpFiles.Visible = True
                Case eTrigger.Button
                    grpSQL.Visible = True
                    grpPermissions.Visible = True
                Case Else
            End Select

            flpSettings.ResumeLayout()
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Save / Load"
    ''' <summary>
    ''' Copies the controls into the setting. Group and user IDs are rebuilt from the entries whose
    ''' Flag is True: groups 3, 7 and 9 with 3 and 9 flagged give DefinedGroupIDs {3, 9}. If
    ''' FillUser did not finish, the stored ID lists are kept as they are.
    ''' </summary>
    Private Sub SaveSettings()
        Try
            moSetting.RootFolder = mlFolderID
            moSetting.FileExtensions = txtExtensions.Text
            moSetting.JobName = txtJobName.Text
            moSetting.Triggername = txtTriggerName.Text
            moSetting.TriggerType = cboTriggerType.SelectedValue
            ' Stores the database by its name, the same text FillSQLSettingsList put into the
            ' combo.
            moSetting.SQLSetting = cboSQLServer.Text
            moSetting.MenueText = txtMenuename.Text
            If mfUsersLoaded Then
                moSetting.DefinedGroupIDs = (From oCMB In mlstGroups Where oCMB.Flag Select CInt(oCMB.ValueMember)).ToList()
                moSetting.DefinedUserIDs = (From oCMB In mlstUsers Where oCMB.Flag Select CInt(oCMB.ValueMember)).ToList()
            End If
            moSetting.WriteMachineName = chkWriteMachineName.Checked
            ' The control's Decimal value is converted with Convert.ToInt64, which rounds any
            ' fraction to the nearest integer, halves to even.
            moSetting.Priority = Convert.ToInt64(numPriority.Value)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors SaveSettings and relies on the Load order above. A stored group or user ID that
    ''' matches no vault entry gets no row, so the next save leaves it out.
    ''' </summary>
    Private Sub LoadSettings()
        Try
            mlFolderID = moSetting.RootFolder
            Dim oFolder As EPDM.Interop.epdm.IEdmFolder5
            ' If the stored folder cannot be fetched, a translated notice is shown instead of a
            ' path. mlFolderID keeps the old ID, so saving without browsing writes that ID back
            ' unchanged.
            Try
                oFolder = moVault.GetObject(EPDM.Interop.epdm.EdmObjectType.EdmObject_Folder, CInt(mlFolderID))
                txtFolder.Text = oFolder.LocalPath
            Catch ex As Exception
                txtFolder.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERSETTINGS_FOLDER_DELETED, moCulture)
            End Try

            txtExtensions.Text = moSetting.FileExtensions
            txtJobName.Text = moSetting.JobName
            txtTriggerName.Text = moSetting.Triggername
            ' Setting SelectedValue raises the trigger-type handler, so visible groups follow the
            ' stored type.
            cboTriggerType.SelectedValue = moSetting.TriggerType
            cboSQLServer.Text = moSetting.SQLSetting
            txtMenuename.Text = moSetting.MenueText

            ' Only sets flags to True; the lists are freshly built in FillUser, so none start set.
            For Each oCMB As clsComboBoxMapping In mlstGroups
                If moSetting.DefinedGroupIDs.Contains(CInt(oCMB.ValueMember)) Then
                    oCMB.Flag = True
                End If
            Next

            For Each oCMB As clsComboBoxMapping In mlstUsers
                If moSetting.DefinedUserIDs.Contains(CInt(oCMB.ValueMember)) Then
                    oCMB.Flag = True
                End If
            Next

            chkWriteMachineName.Checked = moSetting.WriteMachineName
            ' A priority outside the control's range throws here and skips RelinkTransitions,
            ' leaving the transition grid unbound.
            numPriority.Value = moSetting.Priority

            ' Refreshes transition names from the vault and binds the grid.
            RelinkTransitions()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the vault's folder browser at the stored folder, or at the vault root if that folder
    ''' cannot be fetched. A chosen folder updates only txtFolder and mlFolderID; cancelling the
    ''' browser returns Nothing and changes nothing.
    ''' </summary>
    Private Sub cmdSelectFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectFolder.Click
        Try
            Dim oFolder As EPDM.Interop.epdm.IEdmFolder5
            Dim oSelectedFolder As EPDM.Interop.epdm.IEdmFolder5

            Try
                oFolder = moVault.GetObject(EPDM.Interop.epdm.EdmObjectType.EdmObject_Folder, CInt(moSetting.RootFolder))
            Catch ex As Exception
                If oFolder Is Nothing Then
                    oFolder = moVault.RootFolder
                End If
            End Try

            oSelectedFolder = moVault.BrowseForFolder2(CInt(Me.Handle), moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERSETTINGS_SELECTFOLDER, moCulture), oFolder, 0)
            If oSelectedFolder IsNot Nothing Then
                txtFolder.Text = oSelectedFolder.LocalPath
                mlFolderID = oSelectedFolder.ID
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
#End Region

#Region "SQL-Einstellungen"
    ''' <summary>
    ''' Lists the names of all databases known to the settings master; on error the combo stays
    ''' empty.
    ''' </summary>
    Private Sub FillSQLSettingsList()
        Try
            cboSQLServer.DataSource = (From oSet In moSettingsMaster.Databases Select oSet.Name).ToList
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Workflows"
    ''' <summary>
    ''' Walks every workflow and adds the workflow objects themselves to both workflow combos, so
    ''' later code can cast SelectedItem back to a workflow. It also records name/ID entries for the
    ''' workflows and, in one flat list, for the states of all workflows.
    ''' </summary>
    Private Sub FillWorkflows()
        Try
            Dim oWorkflowmanager As EPDM.Interop.epdm.IEdmWorkflowMgr6 = moVault.CreateUtility(EPDM.Interop.epdm.EdmUtility.EdmUtil_WorkflowMgr)
            Dim oWFPos As EPDM.Interop.epdm.IEdmPos5 = oWorkflowmanager.GetFirstWorkflowPosition
            Do Until oWFPos.IsNull
                Dim oWorkflow As EPDM.Interop.epdm.IEdmWorkflow5 = oWorkflowmanager.GetNextWorkflow(oWFPos)
                cboWorkflow.Items.Add(oWorkflow)
                cboTargetWorkflow.Items.Add(oWorkflow)

                Dim oCMB As New clsComboBoxMapping
                oCMB.Displaymember = oWorkflow.Name
                oCMB.ValueMember = oWorkflow.ID
                mlstWorkflow.Add(oCMB)
                ' The same entry instance goes into both workflow lists.
                mlstTargetWorkflow.Add(oCMB)

                Dim oStatePos As EPDM.Interop.epdm.IEdmPos5 = oWorkflow.GetFirstStatePosition
                Do Until oStatePos.IsNull
                    Dim oState As EPDM.Interop.epdm.IEdmState5 = oWorkflow.GetNextState(oStatePos)
                    Dim oCMBS As New clsComboBoxMapping
                    oCMBS.Displaymember = oState.Name
                    oCMBS.ValueMember = oState.ID
                    mlstState.Add(oCMBS)
                Loop
            Loop
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' After load, refills the source and destination combos with the selected workflow's states
    ''' and tries to keep the earlier picks, falling back to the first state. It then sets the
    ''' target workflow to match and lets FillTargetStates narrow the destinations.
    ''' </summary>
    Private Sub cboWorkflow_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboWorkflow.SelectedIndexChanged
        Try
            If Not mfLoad Then
                Dim cboCurrent As ComboBox = CType(sender, ComboBox)
                Dim oWorkflow As EPDM.Interop.epdm.IEdmWorkflow6 = CType(cboCurrent.SelectedItem, EPDM.Interop.epdm.IEdmWorkflow6)


                ' Read before Clear, which removes the items and their selection.
                Dim oSelectedSource As EPDM.Interop.epdm.IEdmState5 = CType(cboSource.SelectedItem, EPDM.Interop.epdm.IEdmState5)
                Dim oSelectedDestination As EPDM.Interop.epdm.IEdmState5 = CType(cboDestination.SelectedItem, EPDM.Interop.epdm.IEdmState5)

                cboDestination.Items.Clear()
                cboSource.Items.Clear()

                Dim oStatePos As EPDM.Interop.epdm.IEdmPos5 = oWorkflow.GetFirstStatePosition
                Do Until oStatePos.IsNull
                    Dim oState As EPDM.Interop.epdm.IEdmState5 = oWorkflow.GetNextState(oStatePos)
                    cboDestination.Items.Add(oState)
                    cboSource.Items.Add(oState)
                Loop

                mfAutoSwitch = True
                If oSelectedSource IsNot Nothing Then
                    cboSource.SelectedItem = oSelectedSource

                    If cboSource.SelectedText = String.Empty Then
                        cboSource.SelectedItem = cboSource.Items(0)
                    End If
                Else
                    ' A workflow without states leaves the source combo with no selection.
                    If cboSource.Items.Count <> 0 Then
                        cboSource.SelectedItem = cboSource.Items(0)
                    End If
                End If

                If oSelectedDestination IsNot Nothing Then
                    cboDestination.SelectedItem = oSelectedDestination

                    If cboDestination.SelectedText = String.Empty Then
                        cboDestination.SelectedItem = cboDestination.Items(0)
                    End If
                Else
                    If cboDestination.Items.Count <> 0 Then
                        cboDestination.SelectedItem = cboDestination.Items(0)
                    End If
                End If

                ' Setting Text selects the target entry with the same display text, so source and
                ' target workflow start out equal; the change event this raises is muted by
                ' mfAutoSwitch.
                cboTargetWorkflow.Text = cboWorkflow.Text
                mfAutoSwitch = False

                ' Called explicitly because the handler calls were muted above.
                FillTargetStates()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds a transition from the four current selections, storing IDs and names in the form
    ''' "State (Workflow)", for example "Draft (Release)". With any combo empty the cast yields
    ''' Nothing, the property access throws, the error is swallowed and nothing is added. An
    ''' identical pair added twice gives two rows.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Try
            Dim oTransition As New clsTransition

            Dim oSourceWF As EPDM.Interop.epdm.IEdmWorkflow5 = CType(cboWorkflow.SelectedItem, EPDM.Interop.epdm.IEdmWorkflow5)
            Dim oTargetWF As EPDM.Interop.epdm.IEdmWorkflow5 = CType(cboTargetWorkflow.SelectedItem, EPDM.Interop.epdm.IEdmWorkflow5)
            oTransition.WorkflowID = oSourceWF.ID
            oTransition.TargetWorkflowID = oTargetWF.id

            Dim oSourceState As EPDM.Interop.epdm.IEdmState5 = CType(cboSource.SelectedItem, EPDM.Interop.epdm.IEdmState5)
            oTransition.SourceStateID = oSourceState.ID
            oTransition.SourceStateName = oSourceState.Name & " (" & oSourceWF.name & ")"

            Dim oTargetState As EPDM.Interop.epdm.IEdmState5 = CType(cboDestination.SelectedItem, EPDM.Interop.epdm.IEdmState5)
            oTransition.TargetStateID = oTargetState.ID
            oTransition.TargetStateName = oTargetState.Name & " (" & oTargetWF.name & ")"

            moSetting.Transitions.Add(oTransition)

            RelinkTransitions()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' For each stored transition, fetches both workflows and both states by ID. If any fetch fails
    ''' the transition is removed from the setting; otherwise its display names are rebuilt from
    ''' current vault names. The grid is then rebound to the updated list.
    ''' </summary>
    Private Sub RelinkTransitions()
        Try
            ' Loops over a copy, so removing from moSetting.Transitions inside the loop is
            ' allowed.
            For Each oTrans As clsTransition In moSetting.Transitions.ToList()
                Dim oSourceWF As EPDM.Interop.epdm.IEdmWorkflow5 = Nothing
                Dim oTargetWF As EPDM.Interop.epdm.IEdmWorkflow5 = Nothing
                Dim oSourceState As EPDM.Interop.epdm.IEdmState5 = Nothing
                Dim oTargetState As EPDM.Interop.epdm.IEdmState5 = Nothing
                ' The first failing fetch leaves it and every later variable Nothing, so the check
                ' below removes the transition.
                Try
                    oSourceWF = CType(moVault.GetObject(EPDM.Interop.epdm.EdmObjectType.EdmObject_Workflow, CInt(oTrans.WorkflowID)), EPDM.Interop.epdm.IEdmWorkflow5)
                    oTargetWF = CType(moVault.GetObject(EPDM.Interop.epdm.EdmObjectType.EdmObject_Workflow, CInt(oTrans.TargetWorkflowID)), EPDM.Interop.epdm.IEdmWorkflow5)
                    oSourceState = CType(moVault.GetObject(EPDM.Interop.epdm.EdmObjectType.EdmObject_State, CInt(oTrans.SourceStateID)), EPDM.Interop.epdm.IEdmState5)
                    oTargetState = CType(moVault.GetObject(EPDM.Interop.epdm.EdmObjectType.EdmObject_State, CInt(oTrans.TargetStateID)), EPDM.Interop.epdm.IEdmState5)
                Catch ex As Exception
                End Try

                If oSourceState Is Nothing OrElse oTargetState Is Nothing OrElse oSourceWF Is Nothing OrElse oTargetWF Is Nothing Then
                    moSetting.Transitions.Remove(oTrans)
                Else
                    oTrans.SourceStateName = oSourceState.Name & " (" & oSourceWF.name & ")"
                    oTrans.TargetStateName = oTargetState.Name & " (" & oTargetWF.name & ")"
                End If
            Next

            Dim oBind As New BindingSource
            oBind.DataSource = moSetting.Transitions

            dgvWorkflow.SuspendLayout()
            ' Clearing first drops the old binding, so the grid rebuilds its rows from the current
            ' list.
            dgvWorkflow.DataSource = Nothing
            dgvWorkflow.DataSource = oBind
            dgvWorkflow.ResumeLayout()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Removes only the first selected row's transition, even when several rows are selected, then
    ''' rebinds.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        Try
            If dgvWorkflow.SelectedRows.Count > 0 Then
                moSetting.Transitions.Remove(CType(dgvWorkflow.SelectedRows(0).DataBoundItem, clsTransition))
            End If
            RelinkTransitions()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Handles both the source state and the target workflow combo; a change to either recomputes
    ''' the destinations.
    ''' </summary>
    Private Sub cboSource_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSource.SelectedIndexChanged, cboTargetWorkflow.SelectedIndexChanged
        Try
            If Not mfAutoSwitch Then
                FillTargetStates()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fills the destination combo with states reached by transitions leaving the selected source
    ''' state, keeping only those in the selected target workflow and each state once. If Draft
    ''' leads to Review twice and to Released, the list is Review, Released. The previous
    ''' destination is kept by ID when still present, otherwise the first entry is taken, and with
    ''' no entries the combo is disabled.
    ''' </summary>
    Private Sub FillTargetStates()
        Dim onlstState As New List(Of EPDM.Interop.epdm.IEdmState5)
        Try
            Dim oTargetWF As EPDM.Interop.epdm.IEdmWorkflow5 = CType(cboTargetWorkflow.SelectedItem, EPDM.Interop.epdm.IEdmWorkflow5)
            Dim oSourceState As EPDM.Interop.epdm.IEdmState5 = CType(cboSource.SelectedItem, EPDM.Interop.epdm.IEdmState5)
            Dim oTargetPos As EPDM.Interop.epdm.IEdmPos5 = oSourceState.GetFirstTransitionPosition(True)
            Dim oSelectedTargetState As EPDM.Interop.epdm.IEdmState5 = CType(cboDestination.SelectedItem, EPDM.Interop.epdm.IEdmState5)

            cboDestination.Items.Clear()
            Do Until oTargetPos.IsNull
                Dim oTrans As EPDM.Interop.epdm.IEdmTransition5 = oSourceState.GetNextTransition(oTargetPos)
                Dim oState As EPDM.Interop.epdm.IEdmState6 = CType(oTrans.ToState, EPDM.Interop.epdm.IEdmState6)
                If oState.WorkflowID = oTargetWF.id Then
                    ' Duplicates are detected with the list's default equality on the state
                    ' objects.
                    If Not onlstState.Contains(oState) Then
                        cboDestination.Items.Add(oState)
                        onlstState.Add(oState)
                    End If
                End If
            Loop

            ' Matches by ID because the old item may be a different object than the newly added
            ' ones.
            If oSelectedTargetState IsNot Nothing Then
                For Each oItem As EPDM.Interop.epdm.IEdmState5 In cboDestination.Items
                    If oItem.ID = oSelectedTargetState.ID Then
                        cboDestination.SelectedItem = oItem
                        cboDestination.Enabled = True
                        Exit For
                    End If
                Next

                If cboDestination.SelectedItem Is Nothing Then
                    If cboDestination.Items.Count > 0 Then
                        cboDestination.SelectedItem = cboDestination.Items(0)
                        cboDestination.Enabled = True
                    Else
                        cboDestination.Enabled = False
                    End If
                End If
            Else
                If cboDestination.Items.Count <> 0 Then
                    cboDestination.SelectedItem = cboDestination.Items(0)
                    cboDestination.Enabled = True
                Else
                    cboDestination.Enabled = False
                End If
            End If

            ' Add is usable only when a destination exists, so a click through the UI finds one
            ' selected.
            cmdAdd.Enabled = cboDestination.Enabled
        Catch ex As Exception
            ' With no source state selected, the call on it throws and this message is shown,
            ' leaving the destinations unchanged.
            MsgBox(ex.Message)
        End Try
    End Sub
#End Region
End Class
