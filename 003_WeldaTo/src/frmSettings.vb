' Shows two lists from a shared clsSettingsMaster: trigger settings in tvaSettings and database
' definitions in tgvDBServer. The user adds, edits and deletes entries through child dialogs, and
' each change goes straight into the master's collections, after which RefreshNodes rebuilds both
' tree models from scratch. Captions and messages are looked up in a file-based resource set by
' keys from basLanguage. Save and Cancel only set DialogResult and close, leaving the caller to
' act on the master. Each handler wraps its work in a Try whose empty Catch ends it without a
' message.
Imports Aga.Controls.Tree
Public Class frmSettings

    ''' <summary>
    ''' Resource lookup for all captions and message boxes; it is built in the constructor, so it
    ''' exists before Load runs.
    ''' </summary>
    Private moLanguageResource As Resources.ResourceManager
    ''' <summary>
    ''' It is never assigned in this class, so it stays Nothing and each GetString call falls back
    ''' to the current UI culture.
    ''' </summary>
    Private moCulture As Globalization.CultureInfo

#Region "New Variables"
    ''' <summary>
    ''' Holds the trigger and database collections and the Vault; every handler reads and changes it
    ''' in place.
    ''' </summary>
    Private moSettingsMaster As clsSettingsMaster
#End Region

#Region "Constructor"
    Public Sub New(ByVal oSettingsMaster As clsSettingsMaster)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

        moSettingsMaster = oSettingsMaster

        ' Reads the "JBC_Language" resource files from the folder of the assembly that called this
        ' constructor; IgnoreCase lets keys match regardless of letter case.
        moLanguageResource = Resources.ResourceManager.CreateFileBasedResourceManager("JBC_Language", System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetCallingAssembly.Location), Nothing)
        moLanguageResource.IgnoreCase = True
    End Sub
#End Region


#Region "Form Methods"
    Private Sub frmSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The trees are filled before the captions are set; both steps run once per Load.
            RefreshNodes()
            SetLanguage()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Try
            ' Nothing is written here. The caller reads OK and acts on the master, whose
            ' collections already hold every add, edit and delete made in this form; Cancel does
            ' not undo them either.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNew.Click

        Try
            ' The new setting is added to the master only if the dialog returns OK, so a cancelled
            ' dialog simply drops it; Using disposes the dialog either way.
            Dim oSetting As New clsSetting(moSettingsMaster.Vault)
            Using oSettingform As New frmTriggerSetting(oSetting, moSettingsMaster.Vault, moSettingsMaster)

            If oSettingform.ShowDialog = Windows.Forms.DialogResult.OK Then
                moSettingsMaster.SettingAdd(oSetting)

                RefreshNodes()
            End If
            End Using
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds both trees from the master, using a fresh TreeModel per tree and one bridge node
    ''' per setting in collection order. Setting Model to Nothing before assigning the new one
    ''' detaches the old model. ExpandAll shows child nodes at once, and Suspend/ResumeLayout keep
    ''' the control from laying out mid-update.
    ''' </summary>
    Private Sub RefreshNodes()
        Dim oModel As TreeModel
        Dim oNode As clsNodeBridge
        Dim oDBNode As clsNodeBridgeDBSetting
        Try

            'Treeviews anzeigen
            oModel = New TreeModel

            For Each oSetting As clsSetting In moSettingsMaster.Settings
                oNode = New clsNodeBridge(oSetting, moSettingsMaster.Vault)
                oModel.Nodes.Add(oNode)
            Next

            tvaSettings.SuspendLayout()
            tvaSettings.Model = Nothing
            tvaSettings.Model = oModel
            tvaSettings.ExpandAll()
            tvaSettings.ResumeLayout(True)

            oModel = New TreeModel

            For Each oDBSetting As clsSetting_Database In moSettingsMaster.Databases
                oDBNode = New clsNodeBridgeDBSetting(oDBSetting)
                oModel.Nodes.Add(oDBNode)
            Next

            tgvDBServer.SuspendLayout()
            tgvDBServer.Model = Nothing
            tgvDBServer.Model = oModel
            tgvDBServer.ExpandAll()
            tgvDBServer.ResumeLayout(True)


        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit.Click
        Try
            Dim oNode As clsNodeBridge

            ' The Tag of the selected node holds the clsNodeBridge added in RefreshNodes. With
            ' nothing selected, SelectedNode is Nothing, the access throws, and the Catch ends the
            ' handler with no change.
            oNode = tvaSettings.SelectedNode.Tag
            ' The dialog is handed the existing setting object, so after OK only a refresh is
            ' needed and nothing is re-added.
            Using oSettingform As New frmTriggerSetting(oNode.Setting, moSettingsMaster.Vault, moSettingsMaster)

            If oSettingform.ShowDialog = Windows.Forms.DialogResult.OK Then
                RefreshNodes()
            End If
            End Using
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdNewDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNewDatabase.Click
        ' Created outside the Try and added to the master only when the dialog returns OK.
        Dim oSetting As New clsSetting_Database

        Try
            Using oSettingform As New frmDatabaseSetting(oSetting)

            If oSettingform.ShowDialog = Windows.Forms.DialogResult.OK Then
                moSettingsMaster.DatabaseAdd(oSetting)
                RefreshNodes()
            End If
            End Using

        Catch ex As Exception

        End Try

    End Sub

    Private Sub cmdEditDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditDatabase.Click
        Dim sOldValue As String = String.Empty
        Try
            Dim oNode As clsNodeBridgeDBSetting
            oNode = tgvDBServer.SelectedNode.Tag

            '#### 14.04.2015
            '#### Namensänderung fix
            sOldValue = oNode.Setting.Name
            '#### End
            Using oSettingform As New frmDatabaseSetting(oNode.Setting)
            If oSettingform.ShowDialog = Windows.Forms.DialogResult.OK Then

                ' The old name was captured before the dialog because the dialog works on this
                ' same object. On a rename, every trigger setting whose SQLSetting held the old
                ' name is pointed at the new one, so those triggers stay linked. For example,
                ' renaming "Prod" to "Main" changes each SQLSetting of "Prod" to "Main".
                If oNode.Setting.Name <> sOldValue Then

                    For Each tagSetting As clsSetting In moSettingsMaster.Settings.Where(Function(oSet As clsSetting) oSet.SQLSetting = sOldValue)
                        tagSetting.SQLSetting = oNode.Setting.Name
                    Next

                End If
                RefreshNodes()
            End If
            End Using
        Catch ex As Exception

        End Try

    End Sub
    Private Sub cmdDeleteDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteDatabase.Click
        Dim oNode As clsNodeBridgeDBSetting
        Try
            oNode = tgvDBServer.SelectedNode.Tag

            ' A database definition is removed only while no trigger setting names it in
            ' SQLSetting. With one or more references, the in-use message is shown and nothing is
            ' deleted.
            If moSettingsMaster.Settings.Where(Function(oSet As clsSetting) oSet.SQLSetting = oNode.Name).Count = 0 Then
                If MsgBox(moLanguageResource.GetString(basLanguage.sLANGUAGE_MESSAGE_DATABASEDEFINITION_DELETE, moCulture), vbOKCancel) = MsgBoxResult.Ok Then
                    ' Removal happens only after the user confirms with OK.
                    moSettingsMaster.Databases.Remove(oNode.Setting)
                    RefreshNodes()
                End If
            Else
                MsgBox(moLanguageResource.GetString(basLanguage.sLANGUAGE_MESSAGE_DATABASEDEFINITION_INUSE, moCulture), vbCritical)
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        Try
            Dim oNode As clsNodeBridge

            oNode = tvaSettings.SelectedNode.Tag
            If MsgBox(moLanguageResource.GetString(basLanguage.sLANGUAGE_MESSAGE_TRIGGER_DELETE, moCulture), vbOKCancel) = MsgBoxResult.Ok Then
                ' Trigger settings are removed after confirmation, without any reference check.
                moSettingsMaster.Settings.Remove(oNode.Setting)
                RefreshNodes()
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Assigns every caption from the resource set. Both New buttons share one key, as do both Edit
    ''' buttons and both Delete buttons.
    ''' </summary>
    Private Sub SetLanguage()
        Try

            Me.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_OVERVIEW, moCulture)

            colJobname.Header = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERSETTINGS_JOBNAME, moCulture)
            colFolder.Header = moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERSETTINGS_FOLDER, moCulture)
            colDBName.Header = moLanguageResource.GetString(basLanguage.sLANGUAGE_SQLSETTINGNAME, moCulture)

            cmdNew.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_OVERVIEW_NEW, moCulture)
            cmdNewDatabase.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_OVERVIEW_NEW, moCulture)

            cmdCancel.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_CANCEL, moCulture)

            cmdDeleteDatabase.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_OVERVIEW_DELETE, moCulture)
            cmdEditDatabase.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_OVERVIEW_EDIT, moCulture)

            cmdDelete.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_OVERVIEW_DELETE, moCulture)
            cmdEdit.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_OVERVIEW_EDIT, moCulture)

            cmdSave.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_OVERVIEW_SAVE, moCulture)
            tabTrigger.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_OVERVIEW_TRIGGER, moCulture)
            tabDatabases.Text = moLanguageResource.GetString(basLanguage.sLANGUAGE_OVERVIEW_DATABASES, moCulture)

            colDBName.Header = moLanguageResource.GetString(basLanguage.sLANGUAGE_SQLSETTINGNAME, moCulture)
            colServername.Header = moLanguageResource.GetString(basLanguage.sLANGUAGE_SQLSERVERNAME, moCulture)

            colSQLSetting.Header = moLanguageResource.GetString(basLanguage.sLANGUAGE_SQLSETTINGNAME, moCulture)
        Catch ex As Exception

        End Try
    End Sub
#End Region


    Private Sub tgvDBServer_NodeMouseDoubleClick(ByVal sender As System.Object, ByVal e As Aga.Controls.Tree.TreeNodeAdvMouseEventArgs) Handles tgvDBServer.NodeMouseDoubleClick

    End Sub

    Private Sub tvaSettings_NodeMouseDoubleClick(ByVal sender As System.Object, ByVal e As Aga.Controls.Tree.TreeNodeAdvMouseEventArgs) Handles tvaSettings.NodeMouseDoubleClick

    End Sub
End Class
