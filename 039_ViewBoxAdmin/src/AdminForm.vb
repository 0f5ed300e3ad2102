Imports System.ComponentModel
Imports System.IO
Imports System.Net.NetworkInformation
Imports DevComponents.AdvTree
Imports SOLROTIA.FrameWork
Imports ViewBox.Admin.My.Resources
Imports ViewBox.BaseFormTypes
Imports ViewBox.Settings
Imports ViewBox.Types

''' <summary>
''' Edits the ViewBox configuration. Classes, datasources, actions, icons, users and groups are
''' loaded from their list holders into the atSources tree, and selecting a node shows one editor
''' panel for it. Every edit is reported to AddList, which records the owning item in _changedList
''' or _deletedList and enables saving. Save commits the visible panel, checks Required properties
''' by reflection, writes each recorded item through its list's SaveToDb or DeleteFromDb, and then
''' empties both lists. _editedItem holds the owner of the current selection and is set through
''' GetMainNode. Load runs the license check, settings initialization, localization and the password
''' check before ViewBoxInit fills the tree.
''' </summary>
Public Class AdminForm

#Region "constants"
    ''' <summary>
    ''' Tag strings for the fixed helper nodes that LoadClass and NodeAddConnectedClass build under
    ''' each class. SelectionChanged, the context menu and the column and action editors dispatch on
    ''' these values by string comparison, so every value must stay distinct from the others,
    ''' CFolder included.
    ''' </summary>
    Private Const CActionsClassArea As String = "Actions_ClassArea"
    Private Const CActionsLinkArea As String = "Actions_LinkArea"
    Private Const CActionsConnected As String = "Actions_Connected"
    ''' <summary>
    ''' Also used as the Node.Name of a class's connections node, so class deletion can find it with
    ''' Nodes.Find instead of walking the children.
    ''' </summary>
    Private Const CConnections As String = "Connections"
    Private Const CClassArea As String = "ClassArea"
    Private Const CLinkArea As String = "LinkArea"
    Private Const CDetailArea As String = "DetailArea"
    ''' <summary>
    ''' Also set as Node.Name of the structures node; the context menu offers Add only on nodes
    ''' tagged CConnections or CStructures.
    ''' </summary>
    Private Const CStructures As String = "Structures"
    Private Const CStructuresItemColumns As String = "Structures_Item_Columns"
    Private Const CColumnsClassArea As String = "Columns_ClassArea"
    Private Const CColumnsDetailArea As String = "Columns_DetailArea"
    Private Const CColumnsLinkArea As String = "Columns_LinkArea"
    Private Const CColumnsConnected As String = "Columns_Connected"
    Private Const CView As String = "View"
    ''' <summary>
    ''' Tag of the folder nodes NodeAddWithFolders creates; the context menu shows no entries for
    ''' them and the delete handler ignores them.
    ''' </summary>
    Friend Const CFolder As String = "Folder"
#End Region
#Region "global variables"
    ''' <summary>
    ''' Owner of the current selection, normally the Tag of the node GetMainNode returns; inside a
    ''' class subtree this is the class, so connected-class, structured-class and column edits are
    ''' recorded against that class. LoadClass and the new/copy handlers also set it directly.
    ''' </summary>
    Private _editedItem As IViewBox

    ' list with changed items since last save
    Private ReadOnly _changedList As New List(Of IViewBox)

    ' list with deleted items since last save
    Private ReadOnly _deletedList As New List(Of IViewBox)
    ''' <summary>
    ''' One-shot flag: SelectedObjectsChanged sets it in categorized sort, and the next
    ''' SelectedGridItemChanged consumes it to jump to an empty required property.
    ''' </summary>
    Private _propertyGridSelectedObjectChanged As Object = False
#End Region
#Region "form events"
    ''' <summary>
    ''' Applies the saved language before InitializeComponent and before any Language resource
    ''' lookup in this form, then restores the last window placement.
    ''' </summary>
    Public Sub New()

        ' language on startup: 
        If Not String.IsNullOrEmpty(ViewBoxUserSettings.Language) Then
            ' set application default language to the always != neutral language of ViewBoxUserSettings:
            Dim culture = New Globalization.CultureInfo(ViewBoxUserSettings.Language)
            ' CurrentUICulture drives resource lookup and CurrentCulture drives number and date
            ' formatting, so both follow the saved language.
            System.Threading.Thread.CurrentThread.CurrentUICulture = culture
            System.Threading.Thread.CurrentThread.CurrentCulture = culture
        End If

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' setup window position from last call
        If Not String.IsNullOrEmpty(ViewBoxUserSettings.AdminWindow) Then
            ' Any exception from parsing the stored placement string is swallowed and the designer
            ' position is kept; StartPosition becomes Manual only after the placement was applied,
            ' so the restored location is not overridden.
            Try
                Common.Window.SetPositionAndSize(Me, ViewBoxUserSettings.AdminWindow)
                Me.StartPosition = FormStartPosition.Manual
            Catch
                ' nothing
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Startup sequence: trial information or disabled trial registration, then settings
    ''' validation, localization, password check, tree loading and the options-closed subscription.
    ''' A failed or cancelled step closes the form before the tree is filled.
    ''' </summary>
    Private Sub AdminForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' show selfmade license dialog for trials: 
        Select Case ViewBoxSettings.LicenseMode
        ' Testlizenz
            Case ViewBoxSettings.LicenseModeEnum.Test
                ' In trial mode the About dialog shows the trial text formatted with the allowed
                ' class count, the same text that blocks new classes and copies once the limit is
                ' reached.
                Common.About.Show(My.Application.Info.Title,
                                  String.Format(Language.Msg_TestlizenzDescription, ViewBoxSettings.LicenseTestClassCount.ToString),
                                  My.Application.Info.Version.ToString,
                                  My.Application.Info.Copyright,
                                  My.Application.Info.ProductName,
                                  My.Application.Info.Trademark,
                                  "",
                                  Nothing,
                                  Threading.Thread.CurrentThread.CurrentUICulture, Me)

                ' Lizenz registrieren disabled:
            Case ViewBoxSettings.LicenseModeEnum.Release
                ' A released license cannot be replaced by a trial registration, so the menu entry
                ' is disabled.
                tsmRegisterTest.Enabled = False

        End Select

        ' Run validate settings with all neccessary checks
        ' repeat until the settings are valid or the user cancels the datasource dialog
        While Not ViewBoxSettings.Initialize()
            ' Initialize returns False while the settings are invalid; each failure shows the
            ' datasource dialog again, so the loop ends only with valid settings or a cancelled
            ' dialog.
            If OptionsForm.ShowDataSourceDialog = DialogResult.Cancel Then
                ' Close does not stop this method, so Exit Sub is needed to keep localization and
                ' tree loading from running on a closing form.
                Me.Close()
                Exit Sub
            End If
        End While


        ' Run Localization
        FormLocalization()


        ' Datenbankpasswortschutz:
        ' freigabe, wenn korrektes PW eingegeben

        If Not AdminProtection.Check(Me) Then
            ' cancel
            Me.Close()
            ' Same reason as above: without Exit Sub, ViewBoxInit would load data after the
            ' password was refused.
            Exit Sub
        End If

        ' admin clear, load Viewbox
        ViewBoxInit()

        ' set up notification of change in optionen
        AddHandler OptionsForm.FormClosed, AddressOf OptionsFormClosed

        ' disable save button at start
        SaveEnabled = False

    End Sub

    ''' <summary>
    ''' Rebuilds the tree from the list holders. AddItemNode picks the parent node from the item's
    ''' type, so each loop only fixes the order within its group. Deselecting first makes
    ''' SelectionChanged clear the panels before the nodes they show are removed.
    ''' </summary>
    Private Sub ViewBoxInit()
        ' fill the ViewBox-Nodes

        ' reset with deselect
        atSources.SelectedNode = Nothing

        ' Classes
        NodeClasses.Nodes.Clear()
        ' AddItemNode calls LoadClass for each class, and LoadClass sets _editedItem, so after
        ' this loop _editedItem is the last class until the selection changes.
        For Each cls In ClassList.List
            AddItemNode(cls)
        Next

        ' Datenquellen
        NodeDatasources.Nodes.Clear()
        ' Each datasource is typed as IDatasource so AddItemNode's type test files it under
        ' NodeDatasources.
        For Each data As IDatasource In DatasourceList.List
            AddItemNode(data)
        Next

        ' Funktionen
        NodeActions.Nodes.Clear()
        ' Actions carry a Folder path, so these nodes may end up inside folder nodes rather than
        ' directly under NodeActions.
        For Each act In ActionList.List
            AddItemNode(act)
        Next

        ' Icons
        NodeIcons.Nodes.Clear()
        For Each ico In IconList.List
            AddItemNode(ico)
        Next

        ' Users
        NodeUsers.Nodes.Clear()
        For Each usr In UserList.List
            AddItemNode(usr)
        Next

        ' Groups
        NodeGroups.Nodes.Clear()
        ' Groups and users are both children of NodeUsersGroups, which is why new-item dispatch
        ' passes NodeUsersGroups to GetRootNode.
        For Each grp In GroupList.List
            AddItemNode(grp)
        Next

        ' add actions settings node to actions node: 
        NodeActions.Tag = ActionList.ActionsSettings

        ' AllowDrop of the control is switched off here, drag of nodes stays enabled as copy
        atSources.AllowDrop = False
        ' With AllowDrop off the tree rejects drops, while nodes can still be dragged out as
        ' copies to other controls.
        atSources.DragDropNodeCopyEnabled = True

        ' save disable
        SaveEnabled = False

    End Sub

    ''' <summary>
    ''' SaveChangesQuery returns Cancel when the user cancels the prompt or when a confirmed save
    ''' fails; in both cases closing is aborted and the window placement is not stored.
    ''' </summary>
    Private Sub AdminForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' Save changes
        If SaveChangesQuery(True) = MsgBoxResult.Cancel Then
            ' no Exit
            e.Cancel = True
            Exit Sub
        End If

        ' save window position for next call
        ViewBoxUserSettings.AdminWindow = Common.Window.GetPositionAndSize(Me)
        ' Placement is persisted only on a real close, after the save question was answered.
        ViewBoxUserSettings.Save()
    End Sub

    Private Sub AdminForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' OptionsForm is reached through its type name, so it can outlive this form; the handler
        ' is removed to stop OptionsFormClosed from running against a closed form.
        RemoveHandler OptionsForm.FormClosed, AddressOf OptionsFormClosed
    End Sub

    ''' <summary>
    ''' Places node under parentNode, first walking or creating one folder level per
    ''' backslash-separated segment of folder, matched case-insensitively by text. Example: folder
    ''' "Tools\Export" under NodeActions reuses an existing "tools" child or creates "Tools", then
    ''' does the same for "Export", and adds node there. Empty or Nothing folder adds node directly.
    ''' </summary>
    Private Sub NodeAddWithFolders(parentNode As Node, node As Node, folder As String)
        Dim lParent As Node = parentNode
        ' if folder specified, add node in folder-nodes
        If Not String.IsNullOrEmpty(folder) Then
            ' Split keeps segments in path order, so deeper folders are created beneath the ones
            ' before them.
            Dim arr() As String = Split(folder, "\")
            For Each s In arr
                ' The loop variable is copied so the lambda below captures a per-iteration value.
                Dim x = s
                ' The query is lazy: Count and folders(0) each re-run it over the current
                ' children; folders(0) uses VB's default-member access, which resolves to
                ' ElementAtOrDefault.
                Dim folders = lParent.Nodes.Cast(Of Object)().Select(Function(n) CType(n, Node)).Where(Function(n) n.Text.Equals(x, StringComparison.OrdinalIgnoreCase))
                ' add an appropriate sub-node if none found:
                If folders Is Nothing OrElse folders.Count = 0 Then
                    Dim nodeFolder As New Node(x)
                    nodeFolder.Image = My.Resources.FolderOpen_16x
                    nodeFolder.Tag = CFolder

                    ' add a folder-node
                    lParent.Nodes.Add(nodeFolder)
                    ' Continue from the new folder so the next segment becomes its child.
                    lParent = nodeFolder
                Else
                    lParent = folders(0)
                End If
            Next
        End If

        ' add node with tag to parent-node
        lParent.Nodes.Add(node)

    End Sub

    ''' <summary>
    ''' Reloads everything only when the options dialog was closed by the user with OK and the
    ''' datasource changed. Pending changes are discarded without a save prompt, since they belong
    ''' to the previous data, and the password is required again for the new datasource.
    ''' </summary>
    Private Sub OptionsFormClosed(sender As Object, e As FormClosedEventArgs)
        If e.CloseReason = CloseReason.UserClosing AndAlso OptionsForm.DialogResult = DialogResult.OK _
            AndAlso OptionsForm.DatasourceChanged Then
            ' start initialisation all components, because maybe completele new DB selected
            ' reset db and relogin
            _changedList.Clear()
            _deletedList.Clear()
            ' The result of Initialize is not checked here; the reload relies on the options
            ' dialog having accepted the new datasource.
            ViewBoxSettings.Initialize()
            ' Clearing the protection state forces Check to ask for the password again rather than
            ' reusing the earlier login.
            AdminProtection.Clear()

            ' freigabe, wenn korrektes PW eingegeben
            If Not AdminProtection.Check(Me) Then
                Me.Close()
                Exit Sub
            End If

            ' new load Viewbox
            ViewBoxInit()
        End If
    End Sub

#End Region
#Region "FormLocalization"
    ''' <summary>
    ''' Sets all visible texts from the Language resources, which resolve against the UI culture set
    ''' in the constructor; it runs only after settings were validated in Load.
    ''' </summary>
    Private Sub FormLocalization()
        'Menu
        Me.Text = Language.AdminForm_Title

        tsmFile.Text = Language.Menu_File
        tsmTools.Text = Language.Menu_Tools
        tsmHelp.Text = Language.Menu_Help

        tsmSave.Text = Language.Menu_Save
        tsmSave.ToolTipText = Language.Menu_SaveT
        tsmExit.Text = Language.Menu_Exit
        tsmExit.ToolTipText = Language.Menu_ExitT
        tsmOptions.Text = Language.Menu_Options
        tsmRegister.Text = Language.Menu_Register
        tsmRegisterTest.Text = Language.Menu_Register_Test
        tsmRegisterFull.Text = Language.Menu_Register_Full
        tsmShowHelp.Text = Language.Menu_HelpShow
        tsmInfo.Text = Language.Menu_Info

        ' Toolbar button and menu item share the same text and tooltip, matching the shared Click
        ' handler below.
        tsbSave.Text = Language.Menu_Save
        tsbSave.ToolTipText = Language.Menu_SaveT

        ' context-Menu in left tree
        cmsNew.Text = Language.Menu_New
        cmsEdit.Text = Language.Menu_Edit
        cmsDelete.Text = Language.Menu_Delete

        cmsAdd.Text = Language.Menu_Add
        cmsCopy.Text = Language.Menu_Copy
        cmsShowInViewBox.Text = Language.Menu_ShowInViewBox
        cmsFolderNew.Text = Language.Menu_FolderNew

        ' init atSources Nodes
        NodeClasses.Text = Language.AdminForm_Node_Classes
        ' The root nodes come from the designer; only their captions are localized here, their
        ' Tags and children are filled in ViewBoxInit.
        NodeDatasources.Text = Language.AdminForm_Node_Datas
        NodeActions.Text = Language.AdminForm_Node_Actions
        NodeIcons.Text = Language.AdminForm_Node_Icons

        NodeUsersGroups.Text = Language.AdminForm_Node_UsersGroups
        NodeUsers.Text = Language.AdminForm_Node_Users
        NodeGroups.Text = Language.AdminForm_Node_Groups

        ' Tooltip
        ToolTipText.SetToolTip(txtFilter, Language.AdminForm_txtFilterT)
        ToolTipText.SetToolTip(cmdClear, Language.AdminForm_cmdClearT)

    End Sub
#End Region
#Region "Toolbar and Menüstrip"
    ''' <summary>
    ''' One handler serves several menu and toolbar items; Select Case True runs the first Case
    ''' whose sender test is True. Save's result is not used, since Save already shows its own
    ''' messages. Exit goes through Close, so FormClosing still asks about unsaved changes.
    ''' </summary>
    Private Sub tsmAdmin_Click(sender As Object, e As EventArgs) Handles tsmSave.Click, tsbSave.Click, tsmOptions.Click, tsmExit.Click
        ' Save and Exit

        Select Case True
            Case sender Is tsbSave, sender Is tsmSave
                Save()

            Case sender Is tsmOptions
                ' After this modal dialog closes, OptionsFormClosed decides whether the data must
                ' be reloaded.
                OptionsForm.ShowDialog()

            Case sender Is tsmExit
                Me.Close()

        End Select
    End Sub
#End Region
#Region "Register (ribbon)"
    ''' <summary>
    ''' Builds a full-license request from the application id, a computer key and the current
    ''' license; Register runs the registration dialog. On success the new serial is stored and the
    ''' application restarts, so Load evaluates the new LicenseMode.
    ''' </summary>
    Private Sub tsmRegisterFull_Click(sender As Object, e As EventArgs) Handles tsmRegisterFull.Click
        ' Vollversion registrieren
        Dim licenseNew = New Common.License(ViewBoxSettings.ApplicationIdFull, Common.License.GetKey1ForComputer(True), ViewBoxSettings.License, False)
        If licenseNew.Register(Threading.Thread.CurrentThread.CurrentUICulture, Me) Then
            ' done - save new licensekey
            ViewBoxSettings.License = licenseNew.Sn
            ViewBoxSettings.Save()
            MsgBox(Language.Msg_Restart, MsgBoxStyle.Information)

            ' restart application
            Application.Restart()
        End If
    End Sub


    ''' <summary>
    ''' Same flow with the trial application id and trial flag, but without a restart; the new
    ''' serial is saved for the next start.
    ''' </summary>
    Private Sub tsmRegisterTest_Click(sender As Object, e As EventArgs) Handles tsmRegisterTest.Click
        ' Testversion registrieren
        Dim licenseNew = New Common.License(ViewBoxSettings.ApplicationIdTest, Common.License.GetKey1ForComputer(True), ViewBoxSettings.License, True)
        If licenseNew.Register(Threading.Thread.CurrentThread.CurrentUICulture, Me) Then
            ' done - save new licensekey
            ViewBoxSettings.License = licenseNew.Sn
            ViewBoxSettings.Save()
        End If

    End Sub

    ''' <summary>
    ''' Released licenses show the normal description; any other mode shows the trial text with the
    ''' class limit, as at startup.
    ''' </summary>
    Private Sub tsmInfo_Click(sender As Object, e As EventArgs) Handles tsmInfo.Click
        ' show info like on start of app, with eventually expired days
        If ViewBoxSettings.LicenseMode = ViewBoxSettings.LicenseModeEnum.Release Then
            Common.About.Show(My.Application.Info.Title,
                              My.Application.Info.Description,
                              My.Application.Info.Version.ToString,
                              My.Application.Info.Copyright,
                              My.Application.Info.ProductName,
                              My.Application.Info.Trademark,
                              "",
                              Nothing,
                              Threading.Thread.CurrentThread.CurrentUICulture, Me)
        Else
            Common.About.Show(My.Application.Info.Title,
                              String.Format(Language.Msg_TestlizenzDescription, ViewBoxSettings.LicenseTestClassCount.ToString),
                              My.Application.Info.Version.ToString,
                              My.Application.Info.Copyright,
                              My.Application.Info.ProductName,
                              My.Application.Info.Trademark,
                              "",
                              Nothing,
                              Threading.Thread.CurrentThread.CurrentUICulture, Me)
        End If
    End Sub

#End Region

#Region "treeSources (atSource)"
    ''' <summary>
    ''' The toolbar button's Enabled state doubles as the unsaved-changes flag read by
    ''' SaveChangesQuery; the setter keeps the menu item in step with it.
    ''' </summary>
    Private Property SaveEnabled As Boolean
        Get
            Return tsbSave.Enabled
        End Get
        Set(value As Boolean)
            tsbSave.Enabled = value
            tsmSave.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' Decides which context menu entries to show for the selected node, or cancels the menu. All
    ''' entries are hidden first, then the first matching Case reveals some. Order matters: the
    ''' Nothing test guards the later Tag accesses, and root nodes are tested before Tag types, so
    ''' NodeActions (whose Tag is ActionsSettings) gets New rather than being matched by type.
    ''' </summary>
    Private Sub ContextMenuStripActions_Opening(sender As Object, e As CancelEventArgs) _
        Handles ContextMenuStripActions.Opening
        ' Check selected node if has actions:
        ' The contextmenue should open only for the nodes listed!

        Dim selectedViewboxClass As IViewBox = Nothing

        If atSources.SelectedNode IsNot Nothing Then
            ' TryCast leaves this Nothing for String tags and non-IViewBox tags, which the later
            ' Case for Nothing uses to cancel.
            selectedViewboxClass = TryCast(atSources.SelectedNode.Tag, IViewBox)
        End If

        ' out all possible items as false
        cmsDelete.Visible = False
        cmsNew.Visible = False
        cmsAdd.Visible = False
        cmsFolderNew.Visible = False
        tsmContextDivider1.Visible = False
        tsmContextDividerShowInViewBox.Visible = False
        cmsShowInViewBox.Visible = False
        cmsCopy.Visible = False

        ' show menus:
        Select Case True
            ' No selection means no target for any entry, so the menu is suppressed.
            Case atSources.SelectedNode Is Nothing
                e.Cancel = True

            Case atSources.SelectedNode Is NodeClasses,
                 atSources.SelectedNode Is NodeDatasources,
                 atSources.SelectedNode Is NodeIcons,
                 atSources.SelectedNode Is NodeUsers,
                 atSources.SelectedNode Is NodeGroups
                ' new item
                cmsNew.Visible = True

            Case atSources.SelectedNode Is NodeActions
                cmsNew.Visible = True
            ' String tags mark helper nodes; only the connections and structures nodes accept Add.
            ' Folder nodes open an empty menu, and the other helper nodes cancel it.
            Case TypeOf atSources.SelectedNode.Tag Is String
                ' detail node: subnode of class: 
                Select Case CStr(atSources.SelectedNode.Tag)
                    Case CFolder
                        ' folder: no action

                    Case CConnections, CStructures
                        cmsAdd.Visible = True

                    Case Else
                        ' without action:
                        ' unknow item selected
                        e.Cancel = True

                End Select

            ' Actions, icons, connected classes, users and groups can only be deleted; the delete
            ' handler then checks whether they are still used.
            Case TypeOf atSources.SelectedNode.Tag Is Action
                cmsDelete.Visible = True

            Case TypeOf atSources.SelectedNode.Tag Is Icon
                cmsDelete.Visible = True

            Case TypeOf atSources.SelectedNode.Tag Is ConnectedClass
                cmsDelete.Visible = True

            Case TypeOf atSources.SelectedNode.Tag Is User
                cmsDelete.Visible = True

            Case TypeOf atSources.SelectedNode.Tag Is Group
                cmsDelete.Visible = True

            Case selectedViewboxClass Is Nothing
                ' no action
                e.Cancel = True

            ' Only top-level classes can be copied or opened in the ViewBox application;
            ' structured classes can be copied but not opened.
            Case TypeOf selectedViewboxClass Is [Class]
                cmsDelete.Visible = True
                cmsCopy.Visible = True
                tsmContextDividerShowInViewBox.Visible = True
                cmsShowInViewBox.Visible = True

            Case TypeOf selectedViewboxClass Is StructuredClass
                cmsDelete.Visible = True
                cmsCopy.Visible = True

            Case TypeOf selectedViewboxClass Is IDatasource, TypeOf selectedViewboxClass Is Action
                cmsDelete.Visible = True

            Case Else
                ' other elements without action yet
                e.Cancel = True

        End Select

    End Sub

    ''' <summary>
    ''' Creates a new item in the group under the selected root. Each branch creates the item
    ''' through its list's factory and gives it a unique default name. It adds the item to the list
    ''' and to the tree and selects the node. Then it sets _editedItem, marks the item changed and
    ''' shows the property grid. The grid is shown after selecting because the selection change
    ''' clears all panels.
    ''' </summary>
    Private Sub tsmContextNew_Click(sender As Object, e As EventArgs) Handles cmsNew.Click
        ' create new Aktion, Datenquelle or Klasse

        Select Case True
            ' GetRootNode without a stop node returns the top-level node above the selection.
            Case GetRootNode(atSources.SelectedNode) Is NodeActions

                ' create new action
                Dim act = ActionList.NewAction
                act.Name = GetNewActionName()
                ActionList.List.Add(act)
                Dim nodeNewItem = AddItemNode(act)
                atSources.SelectedNode = nodeNewItem

                _editedItem = act
                AddList(_editedItem, AddListEnum.Change)

                ' show properties
                ShowPropertyGrid(act)

            Case GetRootNode(atSources.SelectedNode) Is NodeIcons

                ' create new an icon
                Dim ico = IconList.NewIcon
                ico.Name = GetNewIconName()
                ' A new icon starts with a default image so it has a picture before the user picks
                ' one.
                ico.Icon = My.Resources.Icons_16x
                IconList.List.Add(ico)
                Dim nodeNewItem = AddItemNode(ico)
                atSources.SelectedNode = nodeNewItem

                _editedItem = ico
                AddList(_editedItem, AddListEnum.Change)

                ' show properties
                ShowPropertyGrid(ico)

            Case GetRootNode(atSources.SelectedNode) Is NodeDatasources

                ' create new datasource
                Dim ds = DatasourceList.NewDatasource
                ds.Name = GetNewDatasourceName()
                DatasourceList.List.Add(ds)
                Dim nodeNewItem = AddItemNode(ds)
                atSources.SelectedNode = nodeNewItem

                ' save datasource in property grid
                _editedItem = ds
                AddList(_editedItem, AddListEnum.Change)

                ' show properties
                ShowPropertyGrid(ds)

            ' Outside release mode the class count is capped: with a limit of 5 and 5 existing
            ' classes, the trial text is shown and no class is created.
            Case GetRootNode(atSources.SelectedNode) Is NodeClasses

                If ViewBoxSettings.LicenseMode <> ViewBoxSettings.LicenseModeEnum.Release AndAlso
                   ClassList.List.Count >= ViewBoxSettings.LicenseTestClassCount Then
                    MsgBox(String.Format(Language.Msg_TestlizenzDescription, ViewBoxSettings.LicenseTestClassCount.ToString), MsgBoxStyle.Information, Language.Global_Title)

                Else
                    ' create new class
                    Dim cls = ClassList.NewClass
                    cls.Name = GetNewClassName()

                    ' New classes get the ChangeItem special action in their link area when that
                    ' action exists.
                    Dim act As Action = ActionList.GetSpecialAction(SpecialActionEnum.ChangeItem)
                    If act IsNot Nothing Then
                        Dim actitem As New ActionItem(act)
                        cls.ActionsLinkArea.Add(actitem)
                    End If

                    ' DeleteEntry is added only when the class's datasource has a ViewWrite set,
                    ' since an empty value leaves the class without the delete action.
                    act = ActionList.GetSpecialAction(SpecialActionEnum.DeleteEntry)
                    If act IsNot Nothing AndAlso Not String.IsNullOrEmpty(cls.Datasource.ViewWrite) Then
                        Dim actitem As New ActionItem(act)
                        cls.ActionsLinkArea.Add(actitem)
                    End If

                    ClassList.List.Add(cls)
                    Dim nodeNewItem = AddItemNode(cls)
                    ' Expanded so the generated View and Connections subnodes are visible at once.
                    nodeNewItem.Expand()
                    atSources.SelectedNode = nodeNewItem

                    ' save class in property grid
                    _editedItem = cls
                    AddList(_editedItem, AddListEnum.Change)

                    ' show properties
                    ShowPropertyGrid(cls)
                End If

            ' Passing NodeUsersGroups stops the climb one level early, so a selected NodeUsers or
            ' NodeGroups is returned itself instead of NodeUsersGroups.
            Case GetRootNode(atSources.SelectedNode, NodeUsersGroups) Is NodeUsers

                ' create new user
                Dim usr = UserList.NewUser
                usr.Name = GetNewUserName()
                UserList.List.Add(usr)
                Dim nodeNewItem = AddItemNode(usr)
                atSources.SelectedNode = nodeNewItem

                _editedItem = usr
                AddList(_editedItem, AddListEnum.Change)

                ' show properties
                ShowPropertyGrid(usr)

            ' create new group
            Case GetRootNode(atSources.SelectedNode, NodeUsersGroups) Is NodeGroups

                Dim grp = GroupList.NewGroup
                grp.Name = GetNewGroupName()
                GroupList.List.Add(grp)
                Dim nodeNewItem = AddItemNode(grp)
                atSources.SelectedNode = nodeNewItem

                _editedItem = grp
                AddList(_editedItem, AddListEnum.Change)

                ' show properties
                ShowPropertyGrid(grp)
            Case Else

        End Select

    End Sub

    ''' <summary>
    ''' Creates a tree node tagged with item, chooses its 16x16 image and parent root by the item's
    ''' type, and places it through NodeAddWithFolders. Items without their own picture fall back to
    ''' a stock image. Only actions pass a folder; for every other type the null-conditional yields
    ''' Nothing and the node goes directly under the root.
    ''' </summary>
    Private Function AddItemNode(item As IViewBox) As Node
        ' add a sorted item to node
        Dim pict As Image = Nothing
        Dim node As Node = Nothing

        Dim newNode As New Node(item.Name)
        newNode.Tag = item
        Select Case True
            Case TypeOf item Is Action
                pict = CType(item, Action).GetPicture(16, 16)
                If pict Is Nothing Then pict = My.Resources.Button_16x
                node = NodeActions

            Case TypeOf item Is Icon
                pict = CType(item, Icon).Picture(16, 16)
                If pict Is Nothing Then pict = My.Resources.Icons_16x
                node = NodeIcons

            Case TypeOf item Is IDatasource
                pict = My.Resources.Database_16x
                node = NodeDatasources

            Case TypeOf item Is [Class]
                pict = CType(item, [Class]).GetPicture(16, 16)
                If pict Is Nothing Then pict = My.Resources.Class_16x
                node = NodeClasses
                ' Classes get their whole detail subtree at once; as a side effect LoadClass sets
                ' _editedItem to this class.
                LoadClass(CType(item, [Class]), newNode)

            Case TypeOf item Is User
                pict = My.Resources.User_16x
                node = NodeUsers

            Case TypeOf item Is Group
                pict = My.Resources.Group_16x
                node = NodeGroups

        End Select
        newNode.Image = pict
        NodeAddWithFolders(node, newNode, TryCast(item, Action)?.Folder)

        Return newNode
    End Function

    ''' <summary>
    ''' Deletes the selected item after a usage check and a confirmation. It records the item in
    ''' _deletedList, which also drops it from _changedList. It then removes the item from its list
    ''' holder and its node from the tree. The database is changed only by the next Save.
    ''' </summary>
    Private Sub tsmContextDelete_Click(sender As Object, e As EventArgs) Handles cmsDelete.Click
        ' delete selected Aktion, Datenquelle or Klasse 
        Dim item As Object = atSources.SelectedNode.Tag

        Select Case True
            ' The Action case applies only to an action node sitting directly under NodeActions.
            Case TypeOf item Is Action AndAlso atSources.SelectedNode.Parent Is NodeActions

                ' check for usage in 
                If ActionUsed(NodeClasses, CType(item, Action)) Then
                    MsgBox(Language.Msg_ActionInUse, MsgBoxStyle.Information, Language.Global_Title)

                ElseIf MsgBox(Language.Msg_DeleteAction,
                              MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Language.Global_Title) = MsgBoxResult.Yes Then
                    AddList(CType(item, IViewBox), AddListEnum.Delete)

                    ' delete changes
                    If ActionList.Exists(CType(item, Action)) Then
                        ActionList.List.Remove(CType(item, Action))
                    End If

                    ' delete node
                    atSources.SelectedNode.Parent.Nodes.Remove(atSources.SelectedNode)
                End If

            Case TypeOf item Is Icon

                ' check for usage in 
                If IconUsed(NodeClasses, CType(item, Icon)) OrElse IconUsed(NodeActions, CType(item, Icon)) Then
                    MsgBox(Language.Msg_IconInUse, MsgBoxStyle.Information, Language.Global_Title)

                ElseIf MsgBox(Language.Msg_DeleteIcon,
                              MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Language.Global_Title) = MsgBoxResult.Yes Then
                    AddList(CType(item, IViewBox), AddListEnum.Delete)

                    ' delete changes
                    If IconList.Exists(CType(item, Icon)) Then
                        IconList.List.Remove(CType(item, Icon))
                    End If

                    ' delete node
                    atSources.SelectedNode.Parent.Nodes.Remove(atSources.SelectedNode)
                End If

            Case TypeOf item Is User

                If MsgBox(Language.Msg_DeleteUser,
                          MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Language.Global_Title) = MsgBoxResult.Yes Then
                    AddList(CType(item, IViewBox), AddListEnum.Delete)

                    ' delete changes
                    If UserList.Exists(CType(item, User)) Then
                        UserList.List.Remove(CType(item, User))
                    End If

                    ' delete node
                    atSources.SelectedNode.Parent.Nodes.Remove(atSources.SelectedNode)
                End If

            Case TypeOf item Is Group

                ' check for usage in 
                If GroupUsed(NodeClasses, CType(item, Group)) Then
                    MsgBox(Language.Msg_GroupInUse, MsgBoxStyle.Information, Language.Global_Title)

                ElseIf MsgBox(Language.Msg_DeleteGroup,
                              MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Language.Global_Title) = MsgBoxResult.Yes Then
                    AddList(CType(item, IViewBox), AddListEnum.Delete)

                    ' delete changes
                    If GroupList.Exists(CType(item, Group)) Then
                        GroupList.List.Remove(CType(item, Group))
                    End If

                    ' delete node
                    atSources.SelectedNode.Parent.Nodes.Remove(atSources.SelectedNode)
                End If

            ' --- Type = Datasource
            Case TypeOf item Is IDatasource

                ' check for usage in 
                If DatasourceUsed(NodeClasses, CType(item, IDatasource)) Then
                    MsgBox(Language.Msg_DatasourceInUse, MsgBoxStyle.Information, Language.Global_Title)

                ElseIf MsgBox(Language.Msg_DeleteDatasource,
                              MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Language.Global_Title) = MsgBoxResult.Yes Then
                    AddList(CType(item, IViewBox), AddListEnum.Delete)

                    ' delete changes
                    If DatasourceList.Exists(CType(item, IDatasource)) Then
                        DatasourceList.List.Remove(CType(item, IDatasource))
                    End If

                    ' delete node
                    atSources.SelectedNode.Parent.Nodes.Remove(atSources.SelectedNode)
                End If

            Case TypeOf item Is [Class]

                If MsgBox(Language.Msg_DeleteClass,
                          MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Language.Global_Title) = MsgBoxResult.Yes Then
                    AddList(item, AddListEnum.Delete)

                    ' delete changes
                    If ClassList.Exists(item) Then
                        ClassList.List.Remove(CType(item, [Class]))
                    End If

                    ' remove all connections too
                    For Each node As Node In nodeClasses.Nodes
                        Dim cls = TryCast(node.Tag, [Class])
                        ' The deleted class itself is skipped, since its own node is removed
                        ' below.
                        If cls IsNot Nothing AndAlso Not cls.Guid.Equals(TryCast(item, [Class]).Guid, StringComparison.OrdinalIgnoreCase) Then
                            Dim connectionNode = node.Nodes.Find(CConnections, False)
                            If connectionNode IsNot Nothing AndAlso connectionNode.Count > 0 Then
                                For Each nodeconcls As Node In connectionNode(0).Nodes
                                    Dim tagconcls = TryCast(nodeconcls.Tag, ConnectedClass)
                                    If tagconcls IsNot Nothing AndAlso tagconcls.Guid.Equals(TryCast(item, [Class]).Guid, StringComparison.OrdinalIgnoreCase) Then
                                        cls.ConnectedClasses.Remove(tagconcls)
                                        AddList(cls, AddListEnum.Change)
                                        connectionNode(0).Nodes.Remove(nodeconcls)
                                        ' Only one connection per target class exists
                                        ' (ShowClassSelection refuses duplicates), and leaving
                                        ' right after Remove stops the loop from going on over the
                                        ' changed collection.
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                    Next

                    ' delete node
                    atSources.SelectedNode.Parent.Nodes.Remove(atSources.SelectedNode)
                End If

            ' --- Type = ConnectedClass
            Case TypeOf item Is ConnectedClass
                If MsgBox(Language.Msg_DeleteConnectedClass,
                          MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Language.Global_Title) = MsgBoxResult.Yes Then
                    Dim concls = TryCast(item, ConnectedClass)
                    ' _editedItem is the class enclosing the selected connection, because
                    ' GetMainNode skips non-class tags inside the class subtree.
                    Dim cls = TryCast(_editedItem, [Class])
                    cls.ConnectedClasses.Remove(concls)
                    AddList(cls, AddListEnum.Change)

                    ' delete node
                    atSources.SelectedNode.Parent.Nodes.Remove(atSources.SelectedNode)
                End If

            Case TypeOf item Is StructuredClass
                If MsgBox(Language.Msg_DeleteStructuredClass,
                          MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Language.Global_Title) = MsgBoxResult.Yes Then
                    Dim stc = TryCast(item, StructuredClass)
                    ' Structured classes belong to the class set as _editedItem by the selection,
                    ' so that class is changed and recorded.
                    Dim cls = TryCast(_editedItem, [Class])
                    cls.StructuredClasses.Remove(stc)
                    AddList(cls, AddListEnum.Change)

                    ' delete node
                    atSources.SelectedNode.Parent.Nodes.Remove(atSources.SelectedNode)
                End If

            Case Else

                ' configured folders cannot be deleted

        End Select

    End Sub

    ''' <summary>
    ''' Only the connections and structures helper nodes (String tags) reach this handler.
    ''' Connections opens the class picker. Structures appends a new StructuredClass with a fresh
    ''' Guid and a name unique within the structures node, tied to the owning class's Guid.
    ''' </summary>
    Private Sub tsmContextAdd_Click(sender As Object, e As EventArgs) Handles cmsAdd.Click
        ' not an item, add connection or structuredclass

        ' selected is a detail node, not an item
        If TypeOf atSources.SelectedNode.Tag Is String Then
            Dim item As Object = atSources.SelectedNode.Tag

            Select Case item

                ' --- Type = Connection
                Case CConnections
                    ' show dialog with classes to add
                    ShowClassSelection()

                ' --- Type = StructuredClass
                Case CStructures
                    Dim cls = TryCast(_editedItem, [Class])
                    Dim stc = New StructuredClass(Guid.NewGuid.ToString, GetNewStructuredClassName(atSources.SelectedNode), cls?.Guid)
                    cls.StructuredClasses.Add(stc)
                    Dim nodenew = NodeAddStructuredClass(atSources.SelectedNode, stc)
                    AddList(cls, AddListEnum.Change)
                    ' Selecting the new node shows its structured-class editor through
                    ' SelectionChanged.
                    atSources.SelectedNode = nodenew
            End Select

        End If

    End Sub

    ''' <summary>
    ''' Copies a class or a structured class. A class copy is limited by the trial class count like
    ''' a new class, gets a unique copy name, and is added to ClassList and to the tree with its
    ''' detail subtree. A structured-class copy is added to the same main class's list, next to the
    ''' original.
    ''' </summary>
    Private Sub tsmContextCopy_Click(sender As Object, e As EventArgs) Handles cmsCopy.Click
        ' copies selected class
        Select Case True

            ' --- Type = Class
            Case TypeOf atSources.SelectedNode.Tag Is [Class]
                If ViewBoxSettings.LicenseMode <> ViewBoxSettings.LicenseModeEnum.Release AndAlso
                   ClassList.List.Count >= ViewBoxSettings.LicenseTestClassCount Then
                    MsgBox(String.Format(Language.Msg_TestlizenzDescription, ViewBoxSettings.LicenseTestClassCount.ToString), MsgBoxStyle.Information, Language.Global_Title)

                Else
                    Dim old As [Class] = TryCast(atSources.SelectedNode.Tag, [Class])
                    Dim name As String = GetNewClassName(old.Name)
                    Dim cls As [Class] = old.Copy(name)
                    ClassList.List.Add(cls)
                    ' The node is built here rather than by AddItemNode, so it always shows the
                    ' stock class image instead of the class's own picture.
                    Dim nodeNewItem As Node = New Node(cls.Name)
                    nodeNewItem.Tag = cls
                    nodeNewItem.Image = My.Resources.Class_16x
                    nodeClasses.Nodes.Add(nodeNewItem)
                    LoadClass(cls, nodeNewItem)
                    nodeNewItem.Expand()
                    atSources.SelectedNode = nodeNewItem

                    _editedItem = cls
                    AddList(_editedItem, AddListEnum.Change)

                    ' show properties
                    ShowPropertyGrid(cls)
                End If

            Case TypeOf atSources.SelectedNode.Tag Is StructuredClass
                Dim old As StructuredClass = TryCast(atSources.SelectedNode.Tag, StructuredClass)
                Dim folderNode = atSources.SelectedNode.Parent
                ' The name is checked against the parent structures node, so it is unique only
                ' among that class's structured classes.
                Dim name As String = GetNewStructuredClassName(folderNode, old.Name)
                Dim stc As StructuredClass = old.Copy(name)
                old.MainClass.Class.StructuredClasses.Add(stc)
                Dim nodeNewItem As Node = New Node(stc.Name)
                nodeNewItem.Tag = stc
                nodeNewItem.Image = My.Resources.Structure_16x
                folderNode.Nodes.Add(nodeNewItem)
                atSources.SelectedNode = nodeNewItem

                ' _editedItem is the owning class of the selection, so the class holding the copy
                ' is recorded as changed.
                AddList(_editedItem, AddListEnum.Change)

                ' show properties
                ShowStructuredConfiguration(stc)


        End Select

    End Sub

    ''' <summary>
    ''' Starts the ViewBox GUI from this program's folder with /Class and the class Guid. Cancel in
    ''' the save prompt stops the launch, while No starts it without saving, so the GUI then sees
    ''' the data as last saved.
    ''' </summary>
    Private Sub tsmContextShowInViewBox_Click(sender As Object, e As EventArgs) Handles cmsShowInViewBox.Click
        ' open Viewbox for selected class
        Dim item As Object = atSources.SelectedNode.Tag

        Select Case True

            ' --- Type = Class
            Case TypeOf item Is [Class]
                ' save in DB
                If SaveChangesQuery(True) <> MsgBoxResult.Cancel Then
                    Dim cls As [Class] = TryCast(item, [Class])
                    ' start ViewBox with the class as parameter
                    Shell($"{Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "ViewBox.Gui.WPF.exe")} /Class {cls.Guid}", AppWinStyle.NormalFocus)
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Returns True when action is referenced by reference in a class's class-area or link-area
    ''' action items, or in any connected class's action items. For a class node only these lists
    ''' are checked and its children are not searched. Any other node recurses into its children, so
    ''' starting from NodeClasses covers every class.
    ''' </summary>
    Private Function ActionUsed(node As Node, action As Action) As Boolean
        ' Search Action in Node: 
        ' seach in class and ConnectedClass in all actions
        ' if node is folder: look deeper

        If TypeOf node.Tag Is [Class] Then
            Dim cls = TryCast(node.Tag, [Class])

            ' search in Actions: 
            If cls.ActionsClassArea.Find(Function(ai) ai.Action Is action) IsNot Nothing Then
                Return True
            ElseIf cls.ActionsLinkArea.Find(Function(ai) ai.Action Is action) IsNot Nothing Then
                Return True
            End If
            For Each conCls In cls.ConnectedClasses
                If conCls.Actions.Find(Function(ai) ai.Action Is action) IsNot Nothing Then
                    Return True
                End If
            Next

        ElseIf node IsNot Nothing AndAlso node.Nodes.Count > 0 Then
            If node.Nodes.Cast(Of Object).Any(Function(subNode) ActionUsed(CType(subNode, Node), action)) Then
                Return True
            End If
        End If

        ' beendet bei erster gefundener Verwendung
        Return False
    End Function

    ''' <summary>
    ''' Returns True when a direct child node is this icon instance, or when a child class or action
    ''' has an IconGuid equal to the icon's Guid; otherwise it recurses into each child. If() takes
    ''' the class's IconGuid when present, else the action's, and a Nothing result never matches.
    ''' </summary>
    Private Function IconUsed(node As Node, ico As Icon) As Boolean
        ' Search Icon in Node: 
        ' if node is folder: look deeper

        If node.Nodes _
            .Cast(Of Object) _
            .Select(Function(n) CType(n, Node)) _
            .Where(Function(n) n.Tag IsNot Nothing AndAlso (TypeOf n.Tag Is Icon AndAlso TryCast(n.Tag, Icon) Is ico OrElse ico.Guid.Equals(If(TryCast(n.Tag, [Class])?.IconGuid, TryCast(n.Tag, Action)?.IconGuid)))).Count() > 0 Then
            ' icon used: 
            Return True
        ElseIf node IsNot Nothing AndAlso
                node.Nodes.Count > 0 AndAlso
                node.Nodes.Cast(Of Object).Any(Function(subNode) IconUsed(CType(subNode, Node), ico)) Then
            Return True
        End If

        ' beendet bei erster gefundener Verwendung
        Return False
    End Function

    ''' <summary>
    ''' Same walk as ActionUsed, but an action item matches when its Groups list contains grp, so
    ''' the group is still used by a class or connected-class action.
    ''' </summary>
    Private Function GroupUsed(node As Node, grp As Group) As Boolean
        ' Search Group in Node: 
        ' seach in class and connectedclasses in all actions
        ' if node is folder: look deeper

        If TypeOf node.Tag Is [Class] Then
            Dim cls = TryCast(node.Tag, [Class])

            ' search in Actions: 
            If cls.ActionsClassArea.Find(Function(ai) ai.Groups.Contains(grp)) IsNot Nothing Then
                Return True
            ElseIf cls.ActionsLinkArea.Find(Function(ai) ai.Groups.Contains(grp)) IsNot Nothing Then
                Return True
            End If
            For Each conCls In cls.ConnectedClasses
                If conCls.Actions.Find(Function(ai) ai.Groups.Contains(grp)) IsNot Nothing Then
                    Return True
                End If
            Next

        ElseIf node IsNot Nothing AndAlso node.Nodes.Count > 0 AndAlso node.Nodes.Cast(Of Object).Any(Function(subNode) GroupUsed(CType(subNode, Node), grp)) Then
            Return True
        End If

        ' beendet bei erster gefundener Verwendung
        Return False
    End Function

    ''' <summary>
    ''' Matches any descendant whose Tag is a Datasource with HasInstance(datasource) True. Example:
    ''' NodeClasses has no such child, so it recurses into a class node, whose data child (tagged
    ''' with the class's datasource) is tested there.
    ''' </summary>
    Private Function DatasourceUsed(node As Node, datasource As IDatasource) As Boolean
        ' Search Datasource in Node: 
        ' if node is folder: look deeper

        If node.Nodes.Cast(Of Object).Select(Function(n) CType(n, Node)).Where(Function(n) n.Tag IsNot Nothing AndAlso (TypeOf n.Tag Is Datasource AndAlso TryCast(n.Tag, Datasource).HasInstance(datasource))).Count() > 0 Then
            ' datasource used: 
            Return True
        ElseIf node IsNot Nothing AndAlso node.Nodes.Count > 0 AndAlso node.Nodes.Cast(Of Object).Any(Function(subNode) DatasourceUsed(CType(subNode, Node), datasource)) Then
            Return True
        End If

        ' beendet bei erster gefundener Verwendung
        Return False

    End Function

    ''' <summary>
    ''' Case-insensitive text search over the whole subtree, so names inside action folders and
    ''' inside class detail subtrees also count as taken.
    ''' </summary>
    Private Function NodeExists(node As Node, nodeText As String) As Boolean
        ' Search Node in Node: 
        ' if node is folder: look deeper

        If node.Nodes.Cast(Of Object).Select(Function(n) CType(n, Node)).Where(Function(n) n.Text.Equals(nodeText, StringComparison.OrdinalIgnoreCase)).Count() > 0 Then
            ' node used: 
            Return True
        ElseIf _
            node IsNot Nothing AndAlso node.Nodes.Count > 0 AndAlso
            node.Nodes.Cast(Of Object).Any(Function(subNode) NodeExists(CType(subNode, Node), nodeText)) Then
            Return True
        End If

        ' beendet bei erster gefundener Verwendung
        Return False

    End Function

    ''' <summary>
    ''' Tries the localized base name, then appends " (n)" and retries with n+1 until NodeExists
    ''' finds no match under NodeActions. Example: with base "B" and "B" already present, the result
    ''' is "B (1)"; if that exists too, "B (2)". The recursion depth equals the number of
    ''' collisions.
    ''' </summary>
    Private Function GetNewActionName(Optional number As Integer = 0) As String
        ' create new Action name

        Dim defaultName As String = Language.NewAction
        If number > 0 Then
            defaultName = defaultName & String.Format(" ({0})", number.ToString)
        End If

        ' check if name exists:
        If NodeExists(NodeActions, defaultName) Then
            ' exists, look for new name recursive
            Return GetNewActionName(number + 1)
        Else
            ' name available
            Return defaultName
        End If
    End Function

    ''' <summary>
    ''' Same numbering scheme as GetNewActionName, checked against the whole icons subtree.
    ''' </summary>
    Private Function GetNewIconName(Optional number As Integer = 0) As String
        ' create new Icon name

        Dim defaultName As String = Language.NewIcon
        If number > 0 Then
            defaultName = defaultName & String.Format(" ({0})", number.ToString)
        End If

        ' check if name exists:
        If NodeExists(NodeIcons, defaultName) Then
            ' exists, look for new name recursive
            Return GetNewIconName(number + 1)
        Else
            ' name available
            Return defaultName
        End If
    End Function

    ''' <summary>
    ''' Liefert einen neuen Namen der StructuredClass
    ''' </summary>
    ''' <param name="structuredNode">Node, darin soll der Name als subnode verfügbar sein</param>
    ''' <param name="structuredClassNameForCopy">Optional: Namensteil für Kopie einer StructuredClass</param>
    ''' <param name="number">Zählnummer eines neu benannten</param>
    ''' <returns>Der erste verfügbare Name des untersuchten Bereichs</returns>
    Private Function GetNewStructuredClassName(structuredNode As Node, Optional structuredClassNameForCopy As String = "", Optional number As Integer = 0) As String
        ' create new StructuredClass name

        Dim defaultName As String = If(String.IsNullOrEmpty(structuredClassNameForCopy),
                                       Language.NewStructuredClass, structuredClassNameForCopy & " - " & Language.CopyClass)
        ' For a copy the base is "<original> - <CopyClass text>", and the counter goes after it,
        ' e.g. "S - <CopyClass text> (1)".
        If number > 0 Then
            defaultName = defaultName & String.Format(" ({0})", number.ToString)
        End If

        ' check if name exists:
        If NodeExists(structuredNode, defaultName) Then
            ' exists, look for new name recursive
            Return GetNewStructuredClassName(structuredNode, structuredClassNameForCopy, number + 1)
        Else
            ' name available
            Return defaultName
        End If
    End Function

    ''' <summary>
    ''' Same numbering scheme as GetNewActionName, checked against the users subtree.
    ''' </summary>
    Private Function GetNewUserName(Optional number As Integer = 0) As String
        ' create new User name

        Dim defaultName As String = Language.NewUser
        If number > 0 Then
            defaultName = defaultName & String.Format(" ({0})", number.ToString)
        End If

        ' check if name exists:
        If NodeExists(NodeUsers, defaultName) Then
            ' exists, look for new name recursive
            Return GetNewUserName(number + 1)
        Else
            ' name available
            Return defaultName
        End If
    End Function

    ''' <summary>
    ''' Same numbering scheme as GetNewActionName, checked against the groups subtree.
    ''' </summary>
    Private Function GetNewGroupName(Optional number As Integer = 0) As String
        ' create new Group name

        Dim defaultName As String = Language.NewGroup
        If number > 0 Then
            defaultName = defaultName & String.Format(" ({0})", number.ToString)
        End If

        ' check if name exists:
        If NodeExists(NodeGroups, defaultName) Then
            ' exists, look for new name recursive
            Return GetNewGroupName(number + 1)
        Else
            ' name available
            Return defaultName
        End If
    End Function

    ''' <summary>
    ''' Unlike the names above, only the direct children of NodeDatasources are compared; the
    ''' counter grows by recursion the same way.
    ''' </summary>
    Private Function GetNewDatasourceName(Optional number As Integer = 0) As String
        ' create new data name

        Dim defaultName As String = Language.NewDatasource
        If number > 0 Then
            defaultName = defaultName & String.Format(" ({0})", number.ToString)
        End If

        ' check if name exists:
        If NodeDatasources.Nodes.Cast(Of Object) _
            .Select(Function(n) CType(n, Node)) _
            .Where(Function(n) n.Text.Equals(defaultName, StringComparison.OrdinalIgnoreCase)).Count > 0 Then
            ' exists, search
            defaultName = GetNewDatasourceName(number + 1)
        End If

        Return defaultName

    End Function

    ''' <summary>
    ''' Compares only the direct children of NodeClasses. With classNameForCopy "Orders", the first
    ''' candidate is "Orders - &lt;CopyClass text&gt;", then the same with " (1)", " (2)" and so on.
    ''' </summary>
    Private Function GetNewClassName(Optional classNameForCopy As String = "", Optional number As Integer = 0) As String
        ' create new class name

        Dim defaultName As String = If(String.IsNullOrEmpty(classNameForCopy), Language.NewClass, classNameForCopy & " - " & Language.CopyClass)

        If number > 0 Then
            defaultName = defaultName & String.Format(" ({0})", number.ToString)
        End If

        ' check if name exists:
        If nodeClasses.Nodes.Cast(Of Object) _
            .Select(Function(n) CType(n, Node)) _
            .Where(Function(n) n.Text.Equals(defaultName, StringComparison.OrdinalIgnoreCase)).Count > 0 Then
            ' exists, search
            defaultName = GetNewClassName(classNameForCopy, number + 1)
        End If

        Return defaultName

    End Function

    Private Sub atSources_BeforeExpand(sender As Object, e As AdvTreeNodeCancelEventArgs) Handles atSources.BeforeExpand
    End Sub

    ''' <summary>
    ''' Switches the editor panel to the selected node. All panels and the description are cleared.
    ''' The description is filled from an IViewBox tag, and _editedItem becomes the main node's
    ''' item. String-tagged helper nodes open the column, action, area or structured editor, and
    ''' object nodes open the members, action settings or property grid panel. A node without a Tag
    ''' matches no case and leaves the panels empty.
    ''' </summary>
    Private Sub atSources_SelectionChanged(sender As Object, e As EventArgs) Handles atSources.SelectionChanged
        ' node selected
        ' atSources.SelectedNode may be null, wenn kein Eintrag selektiert

        If atSources.SelectedNode Is Nothing Then
            PanelClear()
            txtDescription.Text = ""
            Exit Sub
        End If

        ' The main node is computed before panels are cleared; it decides which item later edits
        ' are recorded against.
        Dim mainNode As Node = GetMainNode(atSources.SelectedNode)
        PanelClear()
        txtDescription.Text = ""

        ' set actual item:
        Dim selItem = TryCast(atSources.SelectedNode.Tag, IViewBox)
        If selItem IsNot Nothing Then
            SetDescription(selItem.Name, selItem.Description)
        End If

        If mainNode Is Nothing Then
            _editedItem = Nothing
        Else
            _editedItem = TryCast(mainNode.Tag, IViewBox)
        End If

        Dim node As String

        ' --- TEST FOR DETAILED NODES
        ' check if node is user-generated
        If atSources.SelectedNode.Tag Is Nothing OrElse
           (Not atSources.SelectedNode.Tag Is Nothing AndAlso atSources.SelectedNode.Tag.GetType() Is GetType(String)) Then
            ' User Node
            node = TryCast(atSources.SelectedNode.Tag, String)

            Select Case node
            Case CColumnsClassArea, CColumnsDetailArea, CColumnsLinkArea, CColumnsConnected

                ShowColumnsConfiguration(CStr(atSources.SelectedNode.Tag))

            Case CActionsClassArea, CActionsLinkArea, CActionsConnected

                ShowActionsConfiguration(CStr(atSources.SelectedNode.Tag))

            ' The class area and link area are edited through a ClassGuiHelper that presents the
            ' enclosing class for one area in the property grid.
            Case CClassArea
                Dim co = TryCast(_editedItem, [Class])
                Dim cco = New ClassGuiHelper(co, ClassGuiHelper.AreaEnum.ClassArea)
                ShowPropertyGrid(cco)

            Case CLinkArea
                Dim co = TryCast(_editedItem, [Class])
                Dim cco = New ClassGuiHelper(co, ClassGuiHelper.AreaEnum.LinkArea)
                ShowPropertyGrid(cco)

            Case CStructuresItemColumns
                ' The Columns node under a structured class is tagged with a string, so the
                ' structured class is taken from its parent node.
                ShowStructuredConfiguration(CType(atSources.SelectedNode.Parent.Tag, IViewBox))
            End Select

        Else
            ' Objekt Node
            Dim selNode As Object = atSources.SelectedNode.Tag
            ' show user (membersconfiguration)
            If selNode IsNot Nothing Then
                ' Users and groups open the membership editor with their own linked list and all
                ' items of the other kind as choices.
                If TypeOf selNode Is User Then
                    ShowMembersConfiguration(CType(selNode, IViewBox), CType(selNode, User).Groups, GroupList.List)
                ElseIf TypeOf selNode Is Group Then
                    ShowMembersConfiguration(CType(selNode, IViewBox), CType(selNode, Group).Users, UserList.List)
                ElseIf TypeOf selNode Is ActionsSettings Then
                    ' Reached when NodeActions itself is selected, since ViewBoxInit tags it with
                    ' ActionList.ActionsSettings.
                    ShowActionsSettingsConfiguration(CType(selNode, IViewBox))
                ElseIf TypeOf selNode Is Action AndAlso TypeOf _editedItem Is [Class] Then
                    ' nothing
                Else
                    ShowPropertyGrid(selNode)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clicking empty tree space clears the selection, which fires SelectionChanged with no node
    ''' and empties the panels.
    ''' </summary>
    Private Sub atSources_Click(sender As Object, e As EventArgs) Handles atSources.Click
        ' Deselected, no Node selected
        If atSources.MouseOverNode Is Nothing Then
            atSources.SelectedNodes.Clear()
            atSources.SelectedNode = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Climbs from node to the first ancestor (or node itself) whose Tag is an IViewBox. Under
    ''' NodeClasses, non-class tags are skipped so the class is returned. Example: a Columns node
    ''' under connected class X in class C climbs past X and the Connections node to C's node.
    ''' Returns Nothing at the top, e.g. for NodeUsersGroups.
    ''' </summary>
    Private Function GetMainNode(node As Node, Optional rootNode As Node = Nothing) As Node
        ' get main node with Defined Tag
        ' if node Is the subnode of the specific main node: 
        '   The main node is needed to detect the changes and save operation and
        '   the grouping of change-items for property grid

        If node Is Nothing Then Return Nothing

        ' The root is computed once on the first call and passed down, so every level uses the
        ' same rule.
        If rootNode Is Nothing Then rootNode = GetRootNode(node)

        If node.Tag Is Nothing Then
            Return GetMainNode(node.Parent, rootNode)

        ElseIf rootNode Is NodeClasses AndAlso Not TypeOf node.Tag Is [Class] Then
            ' if Tag is no class: look for main class in parents
            Return GetMainNode(node.Parent, rootNode)

        ElseIf TypeOf node.Tag Is IViewBox Then
            Return node

        Else
            Return GetMainNode(node.Parent, rootNode)
        End If

    End Function

    ''' <summary>
    ''' Climbs to the node whose parent is parentNode, but parentNode is compared only at the first
    ''' step; the recursion continues with Nothing. So it returns node itself when its parent is
    ''' parentNode, and otherwise the top-level node. Example: NodeUsers with NodeUsersGroups
    ''' returns NodeUsers. node must not be Nothing.
    ''' </summary>
    Private Function GetRootNode(node As Node, Optional parentNode As Node = Nothing) As Node
        ' get Top-main node with parent no node
        If node.Parent IsNot parentNode Then
            Return GetRootNode(node.Parent)
        Else
            Return node
        End If
    End Function

#Region "Search"

    ''' <summary>
    ''' Selects the first node in tree order whose text contains the filter, ignoring case. InStr
    ''' returns 1 for an empty search string, so clearing the filter selects the first top-level
    ''' node. Selecting it fires SelectionChanged, which swaps the editor panel.
    ''' </summary>
    Private Sub txtFilter_TextChanged(sender As Object, e As EventArgs) Handles txtFilter.TextChanged
        ' Search in Node-Text for Text
        Dim node = FindNodeByText(atSources.Nodes, txtFilter.Text)
        If node IsNot Nothing AndAlso atSources.SelectedNode IsNot node Then
            atSources.SelectedNode = node
        End If

    End Sub

    ''' <summary>
    ''' Depth-first, parents before their children, and returns the first hit; Nothing when no
    ''' node's text contains searchText.
    ''' </summary>
    Private Function FindNodeByText(nodes As NodeCollection, searchText As String) As Node
        ' Search all nodes recursive for searchText in Nodetext
        For Each node As Node In nodes
            If InStr(node.Text, searchText, CompareMethod.Text) > 0 Then
                ' Found: 
                Return node
            Else
                If node.HasChildNodes Then
                    ' look deeper
                    Dim subNode = FindNodeByText(node.Nodes, searchText)
                    If subNode IsNot Nothing Then
                        Return subNode
                    End If
                End If
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Setting the text raises TextChanged, so clearing also selects the first top-level node.
    ''' </summary>
    Private Sub cmdClear_Click(sender As Object, e As EventArgs) Handles cmdClear.Click
        ' clear search Textbox
        txtFilter.Text = ""
        txtFilter.Focus()
    End Sub

#End Region

#End Region
#Region "Configurations"
#Region "ObjectDescription"
    ''' <summary>
    ''' Writes title and description into the rich text box and bolds the title line. The whole text
    ''' is first reset to regular, then the first title.Length characters are made bold. The
    ''' character offset is set while the title is still selected, so it applies to the title; the
    ''' selection is then collapsed.
    ''' </summary>
    Private Sub SetDescription(title As String, description As String)
        ' fill text in box
        ' make bold until first endofline

        Me.txtDescription.Text = title & vbCrLf & description

        ' select complete text
        Me.txtDescription.SelectionStart = 0
        Me.txtDescription.SelectionLength = Me.txtDescription.Text.Length

        ' fit regular font
        Me.txtDescription.SelectionFont = New Font(Me.txtDescription.Font, FontStyle.Regular)

        ' formating first line as selected Bold
        Me.txtDescription.SelectionStart = 0
        Me.txtDescription.SelectionLength = title.Length
        Me.txtDescription.SelectionFont = New Font(Me.txtDescription.Font, FontStyle.Bold)

        ' reset selection:
        Me.txtDescription.SelectionCharOffset = 5
        Me.txtDescription.SelectionLength = 0
    End Sub
#End Region
#Region "Class Configurations"
    ''' <summary>
    ''' Rebuilds the detail subtree of a class node. It adds a Data node tagged with the class's
    ''' datasource object and a View node with the class, structures, detail and link areas and
    ''' their Actions and Columns nodes. Last comes a Connections node with one child per connected
    ''' class. Existing children are cleared first, so calling it again rebuilds the subtree. It
    ''' also sets _editedItem to cls.
    ''' </summary>
    Private Sub LoadClass(cls As [Class], nodeClass As Node)

        _editedItem = cls

        nodeClass.Nodes.Clear()

        ' create data-node
        Dim nodeData = New Node(Language.AdminForm_Node_Data)
        nodeData.Image = My.Resources.Database_16x
        ' Tagged with the datasource object itself, so selecting it opens that datasource in the
        ' property grid and DatasourceUsed can find it.
        nodeData.Tag = cls.Datasource
        nodeClass.Nodes.Add(nodeData)

        ' add view-node
        Dim nodeView = New Node(Language.AdminForm_Node_View)
        nodeView.Image = My.Resources.Surface
        ' CView matches no case in SelectionChanged and cancels the context menu, so the node only
        ' groups its children.
        nodeView.Tag = CView
        nodeView.Expand()
        nodeClass.Nodes.Add(nodeView)

        ' create classarea-node
        Dim nodeClassArea = New Node(Language.AdminForm_Node_ClassArea)
        nodeClassArea.Image = My.Resources.Ansicht_Klassenbereich
        nodeClassArea.Tag = CClassArea
        nodeView.Nodes.Add(nodeClassArea)

        ' create classarea-actions-node
        Dim nodeClassAreaActions = New Node(Language.AdminForm_Node_Actions)
        nodeClassAreaActions.Image = My.Resources.Buttons_16x
        nodeClassAreaActions.Tag = CActionsClassArea
        nodeClassArea.Nodes.Add(nodeClassAreaActions)

        ' create classarea-columns-node
        Dim nodeClassAreaColumns = New Node(Language.AdminForm_Node_Columns)
        nodeClassAreaColumns.Image = My.Resources.Columns_16x
        nodeClassAreaColumns.Tag = CColumnsClassArea
        nodeClassArea.Nodes.Add(nodeClassAreaColumns)

        ' create structuredarea-node with subnodes structures
        If New List(Of String) From {
            "corp.example",
            "customer-one.example",
            "customer-two.example"
            }.Contains(
                IPGlobalProperties.GetIPGlobalProperties()?.DomainName, StringComparer.OrdinalIgnoreCase) Then
            ' The structures node is created only when this machine's DNS domain name, from
            ' IPGlobalProperties, is in the fixed list above (case-insensitive). Otherwise the
            ' class keeps its StructuredClasses, but none are shown in the tree.
            Dim nodeClassAreaStructuredArea = New Node(Language.AdminForm_Node_Structured)
            nodeClassAreaStructuredArea.Image = My.Resources.Structures_16x
            nodeClassAreaStructuredArea.Tag = CStructures
            nodeClassAreaStructuredArea.Name = CStructures
            nodeView.Nodes.Add(nodeClassAreaStructuredArea)
            ' add existing structures
            For Each stc In cls.StructuredClasses
                NodeAddStructuredClass(nodeClassAreaStructuredArea, stc)
            Next
        End If

        ' create detailarea-node
        Dim nodeDetailArea = New Node(Language.AdminForm_Node_DetailArea)
        nodeDetailArea.Image = My.Resources.Ansicht_Detailbereich
        nodeDetailArea.Tag = CDetailArea
        nodeView.Nodes.Add(nodeDetailArea)

        ' create detailarea-columns-node
        Dim nodeDetailAreaColumns = New Node(Language.AdminForm_Node_Columns)
        nodeDetailAreaColumns.Image = My.Resources.Columns_16x
        nodeDetailAreaColumns.Tag = CColumnsDetailArea
        nodeDetailArea.Nodes.Add(nodeDetailAreaColumns)

        ' create linkarea-node
        Dim nodeLinkArea = New Node(Language.AdminForm_Node_LinkArea)
        nodeLinkArea.Image = My.Resources.Ansicht_Verknüpfungsbereich
        nodeLinkArea.Tag = CLinkArea
        nodeView.Nodes.Add(nodeLinkArea)

        ' create linkarea-actions-node
        Dim nodeLinkAreaActions = New Node(Language.AdminForm_Node_Actions)
        nodeLinkAreaActions.Image = My.Resources.Buttons_16x
        nodeLinkAreaActions.Tag = CActionsLinkArea
        nodeLinkArea.Nodes.Add(nodeLinkAreaActions)

        ' create linkarea-columns-node
        Dim nodeLinkAreaColumns = New Node(Language.AdminForm_Node_Columns)
        nodeLinkAreaColumns.Image = My.Resources.Columns_16x
        nodeLinkAreaColumns.Tag = CColumnsLinkArea
        nodeLinkArea.Nodes.Add(nodeLinkAreaColumns)

        ' create connections-node
        Dim nodeClassConnections = New Node(Language.AdminForm_Node_Connections)
        nodeClassConnections.Image = My.Resources.Connections_16x
        nodeClassConnections.Tag = CConnections
        ' The Name lets class deletion find this node with Nodes.Find(CConnections, False) on each
        ' class node.
        nodeClassConnections.Name = CConnections
        nodeClassConnections.Expand()
        nodeClass.Nodes.Add(nodeClassConnections)

        ' create class-nodes expanded
        For Each concls In cls.ConnectedClasses
            NodeAddConnectedClass(nodeClassConnections, concls)
        Next
    End Sub

    ''' <summary>
    ''' Adds a node labelled "&lt;connection name&gt; (&lt;target class name&gt;)", e.g. "A (B)",
    ''' with Actions and Columns children. Their string tags make the editors read the
    ''' ConnectedClass from this node's Tag through the parent link.
    ''' </summary>
    Private Sub NodeAddConnectedClass(node As Node, cc As ConnectedClass)
        ' create a node for connected class 
        Dim ccNode = New Node(String.Format("{0} ({1})", cc.Name, cc.Class.Name))
        ccNode.Image = My.Resources.Connection_16x
        ccNode.Tag = cc
        node.Nodes.Add(ccNode)

        ' with actions
        Dim ccNodeActions = New Node(Language.AdminForm_Node_Actions)
        ccNodeActions.Image = My.Resources.Buttons_16x
        ccNodeActions.Tag = CActionsConnected
        ccNode.Nodes.Add(ccNodeActions)

        ' with columns for this connection
        Dim ccNodeColumns = New Node(Language.AdminForm_Node_Columns)
        ccNodeColumns.Image = My.Resources.Columns_16x
        ccNodeColumns.Tag = CColumnsConnected
        ccNode.Nodes.Add(ccNodeColumns)

    End Sub

    ''' <summary>
    ''' Adds a structured-class node with a Columns child and returns the new node so callers can
    ''' select it. SelectionChanged resolves the Columns child back to this structured class through
    ''' its parent.
    ''' </summary>
    Private Function NodeAddStructuredClass(node As Node, stc As StructuredClass) As Node
        ' create a node for structured class 
        Dim stcNode = New Node(stc.Name)
        stcNode.Image = My.Resources.Structure_16x
        stcNode.Tag = stc
        node.Nodes.Add(stcNode)

        Dim stcNodeColumns = New Node(Language.AdminForm_Node_Columns)
        stcNodeColumns.Image = My.Resources.Columns_16x
        stcNodeColumns.Tag = CStructuresItemColumns
        stcNode.Nodes.Add(stcNodeColumns)
        Return stcNode
    End Function

    ''' <summary>
    ''' Lets the user connect classes to the class in _editedItem. The dialog gets shallow copies
    ''' (text, image, tag) of masterNode's top-level children, so the main tree's nodes are never
    ''' moved into it. Each chosen class whose Guid is not already connected becomes a
    ''' ConnectedClass on the owning class, marks it changed, and is added under the selected
    ''' Connections node.
    ''' </summary>
    Private Sub ShowClassSelection(Optional masterNode As Node = Nothing)
        ' load all classes in a selectionform with a different node-list
        ' show dialog to select classes
        ' add only selected classes to nodes of given selectedClasses-Node

        If masterNode Is Nothing Then masterNode = NodeClasses
        Dim list As New List(Of Node)

        For Each nd As Node In masterNode.Nodes
            Dim ndNew As New Node(nd.Text)
            ndNew.Image = nd.Image
            ndNew.Tag = nd.Tag
            list.Add(ndNew)
        Next

        Using dialog = New SelectionTreeForm
            dialog.SetNodeForSelection(list,
                                       True,
                                       Language.NodeForSelection_AddClass,
                                       Language.NodeForSelection_NoUnusedClass)

            If dialog.ShowDialog(Me) = DialogResult.OK Then
                For Each sel In dialog.SelectedItems
                    ' sel is IViewBox, but only Classes are shown
                    Dim concls = New ConnectedClass(_editedItem.Guid, _editedItem.Name, sel.Guid, sel.Name)

                    ' add to class, if connected class not exists
                    Dim cls As [Class] = TryCast(_editedItem, [Class])
                    If Not cls.ConnectedClasses.Exists(Function(concls1 As ConnectedClass) concls1.Guid = sel.Guid) Then
                        cls.ConnectedClasses.Add(concls)
                        AddList(cls, AddListEnum.Change)

                        ' add to Treenode
                        NodeAddConnectedClass(atSources.SelectedNode, concls)
                        atSources.SelectedNode.Expand()
                    End If
                Next
            End If
        End Using
    End Sub

#End Region
#Region "PropertyGrid"
    ''' <summary>
    ''' Hides and undocks every editor panel and empties their contents; each Show method then makes
    ''' exactly one panel visible with Fill docking.
    ''' </summary>
    Private Sub PanelClear()
        ' hide all Panels
        PropertyGrid1.Visible = False
        PropertyGrid1.Dock = DockStyle.None

        ColumnsConfiguration1.Visible = False
        ColumnsConfiguration1.Dock = DockStyle.None

        ActionsConfiguration1.Visible = False
        ActionsConfiguration1.Dock = DockStyle.None

        MembersConfiguration1.Visible = False
        MembersConfiguration1.Dock = DockStyle.None

        ActionsSettingsConfiguration1.Visible = False
        ActionsSettingsConfiguration1.Dock = DockStyle.None

        StructuredConfiguration1.Visible = False
        StructuredConfiguration1.Dock = DockStyle.None

        ' clear all
        ClearPropertyGrid()
        ClearColumnsConfiguration()
        ClearActionsConfiguration()
        ClearMembersConfiguration()
        ClearStructuredConfiguration()
    End Sub

    ''' <summary>
    ''' Site and SelectedObject are cleared and the grid disabled, so no stale object stays editable
    ''' while hidden.
    ''' </summary>
    Private Sub ClearPropertyGrid()
        PropertyGrid1.Site = Nothing
        PropertyGrid1.SelectedObject = Nothing
        PropertyGrid1.Enabled = False
    End Sub

    ''' <summary>
    ''' Wraps item in a CustomPropertyGrid.CustomClass filled from it and shows that wrapper
    ''' together with its site, enabling the grid only after both are set.
    ''' </summary>
    Private Sub ShowPropertyGrid(ByVal item As Object)
        ' show property grid und stelle sie dar 
        PropertyGrid1.Visible = True
        PropertyGrid1.Dock = DockStyle.Fill   ' nimm die ganze Panelbreite

        ' create Object for PropertyGrid, required for Combobox-should all items can selected from list
        Dim custom As New CustomPropertyGrid.CustomClass
        custom.Fill(item, Nothing)

        ' fill PropertyGrid
        PropertyGrid1.Site = custom.GetSite
        PropertyGrid1.SelectedObject = custom

        PropertyGrid1.Enabled = True
    End Sub

    ''' <summary>
    ''' Runs only once after a categorized object change: it finds the root item and selects the
    ''' first required property left empty. The flag is reset first, so the Select call inside
    ''' SearchRequiredGridItem, which fires this event again, does not repeat the search.
    ''' </summary>
    Private Sub PropertyGrid1_SelectedGridItemChanged(sender As Object, e As SelectedGridItemChangedEventArgs) Handles PropertyGrid1.SelectedGridItemChanged
        ' detect requirement property is empty, then select this and make error window
        If _propertyGridSelectedObjectChanged = True Then
            _propertyGridSelectedObjectChanged = False

            ' After Focus (clicking Item or Tab) form Propertygrid check and focus required property
            Dim griditem = GetRootGridItem(CType(sender, PropertyGrid))
            If griditem IsNot Nothing Then
                SearchRequiredGridItem(griditem)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clearing the grid also raises this event with no object, which must not arm the flag;
    ''' alphabetical sort never arms it.
    ''' </summary>
    Private Sub PropertyGrid1_SelectedObjectsChanged(sender As Object, e As EventArgs) Handles PropertyGrid1.SelectedObjectsChanged
        ' if propertysort changed: add this to notice for selectedGridItemChanged

        ' only propertysort changed
        If PropertyGrid1.SelectedObject Is Nothing Then Exit Sub
        Select Case PropertyGrid1.PropertySort
            Case PropertySort.Categorized, PropertySort.CategorizedAlphabetical
                _propertyGridSelectedObjectChanged = True
        End Select
    End Sub

    ''' <summary>
    ''' Records _editedItem as changed for every edit, even one that is rejected and undone below,
    ''' then keeps the tree in step with the new value. Under NodeClasses it renames nodes,
    ''' refreshes the description or image, and refuses duplicate class names. Elsewhere it handles
    ''' icon identification, icon name and image, and action and datasource names. Accepted names
    ''' are also copied to matching action nodes inside classes.
    ''' </summary>
    Private Sub PropertyGrid1_PropertyValueChanged(s As Object, e As PropertyValueChangedEventArgs) Handles PropertyGrid1.PropertyValueChanged
        ' Any Property in PropertyGrid was changed: Add CHANGE (Properties will not be deleted in PropertyGrid)
        '  Falls MainNodes-TAG bearbeitet wird, muss im Baum der Name und Picture immer aktualisiert werden

        AddList(_editedItem, AddListEnum.Change)

        If atSources.SelectedNode IsNot Nothing Then
            If GetRootNode(atSources.SelectedNode) Is NodeClasses Then
                ' can change Name, Picture, Default-ViewType for all
                Select Case True
                    ' --- Actions ---
                    Case TypeOf atSources.SelectedNode.Tag Is Action
                        ' Name is editable
                        If e.ChangedItem.PropertyDescriptor.Name.ToLower = "Name".ToLower Then atSources.SelectedNode.Text = CStr(e.ChangedItem.Value)

                    ' --- Classes ---
                    Case TypeOf atSources.SelectedNode.Tag Is [Class]
                        Dim cls = TryCast(atSources.SelectedNode.Tag, [Class])
                        Select Case e.ChangedItem.PropertyDescriptor.Name.ToLower
                            ' Name
                            Case "Name".ToLower
                                ' Duplicate check ignores case and the class itself: renaming to
                                ' "orders" while a class "Orders" exists shows the message and
                                ' writes the old value back through the property descriptor.
                                If ClassList.List.Where(Function(c As [Class]) _
                                    c.Name.Equals(TryCast(e.ChangedItem.Value, String), StringComparison.OrdinalIgnoreCase) And c IsNot cls).Count > 0 Then
                                    ' Name exists already
                                    MsgBox(Language.Msg_NameAllreadyExists, MsgBoxStyle.Information, Language.Global_Title)

                                    ' restore old value 
                                    e.ChangedItem.PropertyDescriptor.SetValue(PropertyGrid1.SelectedObject, e.OldValue)
                                    PropertyGrid1.Refresh()
                                    ' Leaving here keeps the rejected name out of the node text
                                    ' and the description.
                                    Exit Sub
                                Else
                                    atSources.SelectedNode.Text = CStr(e.ChangedItem.Value)
                                    SetDescription(cls.Name, cls.Description)
                                End If

                            ' Description
                            Case "Description".ToLower
                                SetDescription(cls.Name, cls.Description)

                            ' Icon
                            Case "Icon".ToLower
                                atSources.SelectedNode.Image = cls.GetPicture(16, 16)

                        End Select
                    ' --- Datasource ---
                    Case TypeOf atSources.SelectedNode.Tag Is Datasource
                        ' Name is editable
                        If e.ChangedItem.PropertyDescriptor.Name.ToLower = "Name".ToLower Then atSources.SelectedNode.Text = CStr(e.ChangedItem.Value)

                    ' --- StructuredClasses ---
                    Case TypeOf atSources.SelectedNode.Tag Is StructuredClass
                        If e.ChangedItem.PropertyDescriptor.Name.ToLower = "Name".ToLower Then atSources.SelectedNode.Text = CStr(e.ChangedItem.Value)

                End Select

            Else

                ' searching for main-node of this tagitem and if changes are in main node, must reshow node
                ' searching in whole mainnode for item should reload changes in all related nodes
                ' example: change of action name
                ' for icon too
                Dim ivbSelected As IViewBox = TryCast(atSources.SelectedNode.Tag, IViewBox)

                Select Case True
                    ' --- Actions ---
                    Case TypeOf ivbSelected Is Action
                        ' only current node will be be changed
                        If e.ChangedItem.PropertyDescriptor.Name.ToLower = "Icon".ToLower Then
                            atSources.SelectedNode.Image = TryCast(ivbSelected, Action).GetPicture(16, 16)
                        End If

                    ' --- Icon ---
                    Case TypeOf ivbSelected Is Icon
                        Select Case e.ChangedItem.PropertyDescriptor.Name.ToLower
                            ' An empty identification is allowed; a non-empty one must not match
                            ' another icon's, ignoring case, or the old value is restored.
                            Case "Identification".ToLower
                                ' check if name exists, do not change automatically by selection
                                If Not String.IsNullOrEmpty(CStr(e.ChangedItem.Value)) AndAlso
                                    IconList.List.Where(Function(c As Icon) _
                                                        c.Identification.Equals(TryCast(e.ChangedItem.Value, String), StringComparison.OrdinalIgnoreCase) And c IsNot ivbSelected).Count > 0 Then
                                    ' Name exists already
                                    MsgBox(Language.Msg_IdentificationAllreadyExists, MsgBoxStyle.Information, Language.Global_Title)

                                    ' restore old value 
                                    e.ChangedItem.PropertyDescriptor.SetValue(PropertyGrid1.SelectedObject, e.OldValue)
                                    PropertyGrid1.Refresh()
                                End If

                            Case "Name".ToLower
                                atSources.SelectedNode.Text = CStr(e.ChangedItem.Value)

                            Case "Image".ToLower
                                Dim icon As Icon = TryCast(ivbSelected, Icon)
                                atSources.SelectedNode.Image = icon.Picture(16, 16)

                        End Select
                End Select

                If ivbSelected IsNot Nothing Then
                    ' --- Objekt Node
                    Select Case e.ChangedItem.PropertyDescriptor.Name.ToLower
                        Case "Name".ToLower
                            ' check if name exists:
                            Dim nameExists = False

                            Select Case True

                                ' Only actions and datasources are checked for duplicate names
                                ' here; other types keep nameExists False and are always accepted.
                                Case TypeOf ivbSelected Is Action
                                    nameExists = ActionList.List _
                                        .Where(Function(c As Action) _
                                            c.Name.Equals(TryCast(e.ChangedItem.Value, String), StringComparison.OrdinalIgnoreCase) AndAlso c IsNot ivbSelected).Any

                                Case TypeOf ivbSelected Is IDatasource
                                    nameExists = DatasourceList.List _
                                        .Where(Function(c As IDatasource) _
                                            c.Name.Equals(TryCast(e.ChangedItem.Value, String), StringComparison.OrdinalIgnoreCase) AndAlso c IsNot ivbSelected).Any
                            End Select

                            If nameExists Then
                                ' Name exists already
                                MsgBox(Language.Msg_NameAllreadyExists, MsgBoxStyle.Information, Language.Global_Title)

                                ' restore old value 
                                e.ChangedItem.PropertyDescriptor.SetValue(PropertyGrid1.SelectedObject, e.OldValue)
                                PropertyGrid1.Refresh()
                            Else
                                atSources.SelectedNode.Text = CStr(e.ChangedItem.Value)
                                ' search in full class for all children to change name
                                ' well only name and picture
                                SearchInSubnodesAndChange(NodeClasses, ivbSelected, True, False)
                                SetDescription(ivbSelected.Name, ivbSelected.Description)
                            End If

                        Case "Picture".ToLower
                            SearchInSubnodesAndChange(NodeClasses, ivbSelected, False, True)

                        Case "Description".ToLower
                            SetDescription(ivbSelected.Name, ivbSelected.Description)

                    End Select
                End If

            End If

        End If
    End Sub

    ''' <summary>
    ''' Depth-first over expandable grid items. It selects and returns True at the first
    ''' non-expandable item with a RequiredAttribute whose value is Nothing or has an empty string
    ''' form. Returns False when there is nothing to flag or gridItem is Nothing.
    ''' </summary>
    Private Function SearchRequiredGridItem(gridItem As GridItem) As Boolean
        ' leere Pflicht-Textfelder aufdecken
        ' WICHTIG anschliessend SelectedItem anzeigen

        If gridItem IsNot Nothing Then
            If gridItem.Expandable Then
                ' recursive
                For Each item As GridItem In gridItem.GridItems
                    If SearchRequiredGridItem(item) Then
                        Return True
                    End If
                Next
            Else
                If gridItem.PropertyDescriptor.Attributes(GetType(RequiredAttribute)) IsNot Nothing Then
                    If gridItem.Value Is Nothing OrElse gridItem.Value.ToString.Length = 0 Then
                        gridItem.Select()
                        Return True
                    End If
                End If
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Climbs parents until the Root grid item; returns Nothing when the grid has no selected item.
    ''' </summary>
    Private Function GetRootGridItem(pb As PropertyGrid) As GridItem
        ' liefert rootItem zum ausgewählten Gridobject zurück
        Dim selectedGridItem = pb.SelectedGridItem()

        If selectedGridItem IsNot Nothing Then
            While selectedGridItem.GridItemType <> GridItemType.Root
                selectedGridItem = selectedGridItem.Parent
            End While
        End If

        Return selectedGridItem
    End Function

#End Region
#Region "helper-methods for configurations"
    ''' <summary>
    ''' Walks every descendant of node depth-first. Only for an Action item, each node tagged with
    ''' that same instance gets the item's Name and/or Picture, so the tree mirrors a change already
    ''' made on the item.
    ''' </summary>
    Private Sub SearchInSubnodesAndChange(node As Node, item As IViewBox, changeName As Boolean, changePicture As Boolean)
        ' change item in existing nodes (e.g. for action-names)
        ' only change name in node, because item already updated in changed items
        If node.HasChildNodes Then
            For Each subnode As Node In node.Nodes()
                SearchInSubnodesAndChange(subnode, item, changeName, changePicture)
                ' change the name and Picture:
                If TypeOf item Is Action Then
                    ' search treenodes with action as Tag
                    Dim nodeAction = TryCast(subnode.Tag, Action)
                    If nodeAction IsNot Nothing AndAlso nodeAction Is item Then
                        If changeName Then
                            subnode.Text = item.Name
                        End If
                        If changePicture Then
                            subnode.Image = TryCast(item, Action).Picture
                        End If
                    End If
                End If
            Next
        End If
    End Sub

#Region "Columns"
    Private Sub ClearColumnsConfiguration()
        ColumnsConfiguration1.Clear()
    End Sub

    ''' <summary>
    ''' Chooses the columns list and its origin for the selected Columns node. The three class areas
    ''' read from the class in _editedItem; a connected class's columns come from the parent node's
    ''' ConnectedClass. ColumnAutorefresh is switched on before the columns are handed to the
    ''' editor, and an unknown tag leaves the panel shown but empty.
    ''' </summary>
    Private Sub ShowColumnsConfiguration(nodeTag As String)
        ColumnsConfiguration1.Visible = True
        ColumnsConfiguration1.Dock = DockStyle.Fill   ' nimm die ganze Panelbreite

        Dim cols As Columns = Nothing
        Dim origin As ColumnConfiguration.ColumnsOriginEnum = ColumnConfiguration.ColumnsOriginEnum.ClassArea

        Select Case nodeTag
            Case CColumnsClassArea  ' cls.Columns
                TryCast(_editedItem, [Class]).ColumnAutorefresh = True
                cols = TryCast(_editedItem, [Class]).ColumnsClassArea
                origin = ColumnConfiguration.ColumnsOriginEnum.ClassArea

            Case CColumnsDetailArea
                TryCast(_editedItem, [Class]).ColumnAutorefresh = True
                cols = TryCast(_editedItem, [Class]).ColumnsDetailArea
                origin = ColumnConfiguration.ColumnsOriginEnum.DetailArea

            Case CColumnsLinkArea
                TryCast(_editedItem, [Class]).ColumnAutorefresh = True
                cols = TryCast(_editedItem, [Class]).ColumnsLinkArea
                origin = ColumnConfiguration.ColumnsOriginEnum.LinkArea

            Case CColumnsConnected
                TryCast(atSources.SelectedNode.Parent.Tag, ConnectedClass).ColumnAutorefresh = True
                cols = TryCast(atSources.SelectedNode.Parent.Tag, ConnectedClass).Columns
                origin = ColumnConfiguration.ColumnsOriginEnum.Connected

        End Select

        If cols IsNot Nothing Then
            ColumnsConfiguration1.SetColumns(cols, origin)
        End If
    End Sub

    ''' <summary>
    ''' Column edits, including those of a connected class, are recorded against _editedItem, the
    ''' enclosing class, which is what Save writes.
    ''' </summary>
    Private Sub ColumnConfiguration1_Changed() Handles ColumnsConfiguration1.Changed
        AddList(_editedItem, AddListEnum.Change)
    End Sub
#End Region
#Region "Actions"
    Private Sub ClearActionsConfiguration()
        ColumnsConfiguration1.Clear()
    End Sub

    ''' <summary>
    ''' Picks the action list for the selected Actions node as ShowColumnsConfiguration does;
    ''' NodeActions is passed so the editor can offer the defined actions.
    ''' </summary>
    Private Sub ShowActionsConfiguration(nodeTag As String)
        ActionsConfiguration1.Visible = True
        ActionsConfiguration1.Dock = DockStyle.Fill

        Dim actions As List(Of ActionItem) = Nothing

        Select Case nodeTag

            Case CActionsClassArea
                actions = TryCast(_editedItem, [Class]).ActionsClassArea

            Case CActionsLinkArea
                actions = TryCast(_editedItem, [Class]).ActionsLinkArea

            Case CActionsConnected
                actions = TryCast(atSources.SelectedNode.Parent.Tag, ConnectedClass).Actions

        End Select

        If actions IsNot Nothing Then
            ActionsConfiguration1.SetActions(actions, NodeActions)
        End If
    End Sub

    ''' <summary>
    ''' Action item edits are recorded against the enclosing class, or against ActionsSettings when
    ''' that is the main node.
    ''' </summary>
    Private Sub ActionsConfiguration1_Changed(sender As Object, e As EventArgs) Handles ActionsConfiguration1.Changed
        AddList(_editedItem, AddListEnum.Change)
    End Sub

    ''' <summary>
    ''' Selects the tree node of the action referenced by the clicked action item, searching only
    ''' the direct children of NodeActions and matching by instance.
    ''' </summary>
    Private Sub ActionsConfiguration1_GotoAction(sender As Object, e As ActionsConfiguration.GotoEventArgs) Handles ActionsConfiguration1.GotoAction
        ' select action in tree
        Dim nodes = NodeActions.Nodes.Cast(Of Object) _
            .Select(Function(n) CType(n, Node)) _
            .Where(Function(n) n.Tag Is e.ActionItem.Action)
        If nodes.Count > 0 Then
            atSources.SelectedNode = nodes(0)
        End If
    End Sub
#End Region
#Region "Members"
    Private Sub ClearMembersConfiguration()
        ' selected item User or Group
        MembersConfiguration1.SelectedObject = Nothing
    End Sub

    ''' <summary>
    ''' Selected and available lists are set before SelectedObject. The list captions are fixed
    ''' German texts chosen by whether a user or a group is shown, not taken from Language.
    ''' </summary>
    Private Sub ShowMembersConfiguration(item As IViewBox, listSelected As Object, listAll As Object)
        ' selected item User or Group
        MembersConfiguration1.Visible = True
        MembersConfiguration1.Dock = DockStyle.Fill

        MembersConfiguration1.SelectedItems = listSelected
        MembersConfiguration1.AllItems = listAll
        MembersConfiguration1.SelectedObject = item

        If TypeOf item Is User Then
            MembersConfiguration1.AllListName = "verfügbare Gruppen"
            MembersConfiguration1.SelectedListName = "zugehörige Gruppen"
        End If
        If TypeOf item Is Group Then
            MembersConfiguration1.AllListName = "verfügbare Anwender"
            MembersConfiguration1.SelectedListName = "zugehörige Anwender"
        End If

    End Sub

    Private Sub MembersConfiguration1_Changed(s As Object, e As EventArgs) Handles MembersConfiguration1.Changed
        AddList(_editedItem, AddListEnum.Change)
    End Sub

    ''' <summary>
    ''' Handles edits of a user or group in the membership editor. The node text follows a Name
    ''' change at once, and a duplicate name within the same list, ignoring case, is refused: the
    ''' old value is written back and the node text reverted.
    ''' </summary>
    Private Sub MembersConfiguration1_PropertyValueChanged(s As Object, e As PropertyValueChangedEventArgs) Handles MembersConfiguration1.PropertyValueChanged
        ' Detect changes of User/Group in MembersConfiguration
        ' check if Name changed, root node of tree must rename same

        Dim ivbSelected As IViewBox = TryCast(atSources.SelectedNode.Tag, IViewBox)

        AddList(_editedItem, AddListEnum.Change)

        If atSources.SelectedNode IsNot Nothing Then
            ' The node text is updated before the duplicate check, which reverts it when the name
            ' is taken.
            If e.ChangedItem.PropertyDescriptor.Name.ToLower = "Name".ToLower Then atSources.SelectedNode.Text = CStr(e.ChangedItem.Value)

            If ivbSelected IsNot Nothing Then
                ' --- Objekt Node
                Select Case e.ChangedItem.PropertyDescriptor.Name.ToLower
                    Case "Name".ToLower
                        ' check if name exists:
                        Dim nameExists = False

                        Select Case True

                            Case TypeOf ivbSelected Is User
                                nameExists = UserList.List _
                                    .Where(Function(c As User) _
                                               c.Name.Equals(TryCast(e.ChangedItem.Value, String),
                                                             StringComparison.OrdinalIgnoreCase) _
                                               And c IsNot ivbSelected).Count > 0

                            Case TypeOf ivbSelected Is Group
                                nameExists = GroupList.List _
                                    .Where(Function(c As Group) _
                                               c.Name.Equals(TryCast(e.ChangedItem.Value, String),
                                                             StringComparison.OrdinalIgnoreCase) _
                                               And c IsNot ivbSelected).Count > 0
                        End Select

                        If nameExists Then
                            ' Name exists already
                            MsgBox(Language.Msg_NameAllreadyExists, MsgBoxStyle.Information, Language.Global_Title)

                            ' restore old value 
                            e.ChangedItem.PropertyDescriptor.SetValue(MembersConfiguration1.SelectedObject, e.OldValue)
                            atSources.SelectedNode.Text = CStr(e.OldValue)
                            MembersConfiguration1.Refresh()
                        Else
                            atSources.SelectedNode.Text = CStr(e.ChangedItem.Value)
                            SetDescription(ivbSelected.Name, ivbSelected.Description)
                        End If


                    Case "Description".ToLower
                        SetDescription(ivbSelected.Name, ivbSelected.Description)

                End Select
            End If

        End If

    End Sub

    ''' <summary>
    ''' Membership is stored in User.Groups in both directions. When a group is selected the added
    ''' user is changed and recorded; when a user is selected the user itself is.
    ''' </summary>
    Private Sub MembersConfiguration1_ItemAdded(s As Object, e As Members.MembersItemEventArgs) Handles MembersConfiguration1.ItemAdded
        ' if group new, link the user and group together
        If atSources.SelectedNode IsNot Nothing Then
            Dim iv As IViewBox = TryCast(atSources.SelectedNode.Tag, IViewBox)

            If TypeOf iv Is Group AndAlso TypeOf e.Item Is User Then
                CType(e.Item, User).Groups.Add(CType(iv, Group))
                AddList(e.Item, AddListEnum.Change)
                Exit Sub
            End If

            If TypeOf iv Is User AndAlso TypeOf e.Item Is Group Then
                CType(iv, User).Groups.Add(CType(e.Item, Group))
                AddList(iv, AddListEnum.Change)
                Exit Sub
            End If

        End If
    End Sub

    ''' <summary>
    ''' Mirror of ItemAdded: the link is removed from User.Groups and the user is recorded as
    ''' changed.
    ''' </summary>
    Private Sub MembersConfiguration1_ItemRemoved(s As Object, e As Members.MembersItemEventArgs) Handles MembersConfiguration1.ItemRemoved
        ' if group removed, unlink the user and group
        If atSources.SelectedNode IsNot Nothing Then
            Dim iv As IViewBox = TryCast(atSources.SelectedNode.Tag, IViewBox)

            If TypeOf iv Is Group AndAlso TypeOf e.Item Is User Then
                CType(e.Item, User).Groups.Remove(CType(iv, Group))
                AddList(e.Item, AddListEnum.Change)
                Exit Sub
            End If

            If TypeOf iv Is User AndAlso TypeOf e.Item Is Group Then
                CType(iv, User).Groups.Remove(CType(e.Item, Group))
                AddList(iv, AddListEnum.Change)
                Exit Sub
            End If

        End If
    End Sub
#End Region
#Region "ActionSettings"

    ''' <summary>
    ''' item is not used; the editor always receives ActionList.ActionsSettings, the same object
    ''' that tags NodeActions.
    ''' </summary>
    Private Sub ShowActionsSettingsConfiguration(item As IViewBox)
        ActionsSettingsConfiguration1.Visible = True
        ActionsSettingsConfiguration1.Dock = DockStyle.Fill
        ActionsSettingsConfiguration1.SetActionsSettings(ActionList.ActionsSettings)
    End Sub

    Private Sub ActionsSettingsConfiguration1_Changed(s As Object, e As EventArgs) Handles ActionsSettingsConfiguration1.Changed
        ' With NodeActions selected, GetMainNode returns it, so _editedItem is ActionsSettings and
        ' Save takes its ActionsSettings branch.
        AddList(_editedItem, AddListEnum.Change)
    End Sub

#End Region
#Region "StructuredClass"
    Private Sub ClearStructuredConfiguration()
        StructuredConfiguration1.SelectedObject = Nothing
    End Sub

    Private Sub ShowStructuredConfiguration(item As IViewBox)
        StructuredConfiguration1.Visible = True
        StructuredConfiguration1.Dock = DockStyle.Fill
        StructuredConfiguration1.SelectedObject = item
    End Sub

    Private Sub StructuredConfiguration1_Changed(s As Object, e As EventArgs) Handles StructuredConfiguration1.Changed
        AddList(_editedItem, AddListEnum.Change)
    End Sub

    ''' <summary>
    ''' Handles edits of a structured class in its editor. A name must be unique, ignoring case,
    ''' among the StructuredClasses of the class in _editedItem; a duplicate restores the old value
    ''' and node text.
    ''' </summary>
    Private Sub StructuredConfiguration1_PropertyValueChanged(s As Object, e As PropertyValueChangedEventArgs) Handles StructuredConfiguration1.PropertyValueChanged
        ' Detect changes if Structured-Class in StructuredConfiguration
        ' check if Name changed, root node of tree must rename same

        Dim ivbSelected As IViewBox = TryCast(atSources.SelectedNode.Tag, IViewBox)

        AddList(_editedItem, AddListEnum.Change)

        If atSources.SelectedNode IsNot Nothing Then
            If e.ChangedItem.PropertyDescriptor.Name.ToLower = "Name".ToLower Then atSources.SelectedNode.Text = CStr(e.ChangedItem.Value)

            If ivbSelected IsNot Nothing Then
                ' --- Objekt Node
                Select Case e.ChangedItem.PropertyDescriptor.Name.ToLower
                    Case "Name".ToLower
                        ' check if name exists:
                        If TryCast(_editedItem, [Class]).StructuredClasses.Where(
                                    Function(stc As StructuredClass) _
                                        stc.Name.Equals(TryCast(e.ChangedItem.Value, String),
                                                        StringComparison.OrdinalIgnoreCase) _
                                        And stc IsNot ivbSelected).Any Then
                            ' Name exists already
                            MsgBox(Language.Msg_NameAllreadyExists, MsgBoxStyle.Information, Language.Global_Title)

                            ' restore old value 
                            e.ChangedItem.PropertyDescriptor.SetValue(StructuredConfiguration1.SelectedObject, e.OldValue)
                            atSources.SelectedNode.Text = CStr(e.OldValue)
                            StructuredConfiguration1.Refresh()
                        Else
                            atSources.SelectedNode.Text = CStr(e.ChangedItem.Value)
                            SetDescription(ivbSelected.Name, ivbSelected.Description)
                        End If

                    Case "Description".ToLower
                        SetDescription(ivbSelected.Name, ivbSelected.Description)

                End Select
            End If

        End If

    End Sub
#End Region
#End Region
#End Region
#Region "speichern und ändern von Daten"

    ''' <summary>
    ''' Asks about unsaved changes only while saving is enabled; otherwise it returns Ok without a
    ''' prompt. No returns Ok and leaves the pending lists as they are. Yes returns Cancel when Save
    ''' fails, so callers stop just as for a cancelled prompt. withCancel False only drops the
    ''' Cancel button.
    ''' </summary>
    Private Function SaveChangesQuery(withCancel As Boolean) As MsgBoxResult
        ' Query for save changes, withCancel - shows yes, No,Cancel

        Dim reply = MsgBoxResult.Ok

        If SaveEnabled Then
            Dim form = MsgBoxStyle.YesNoCancel
            If Not withCancel Then form = MsgBoxStyle.YesNo
            Dim answer = MsgBox(Language.Msg_Save, MsgBoxStyle.Question Or form)
            If answer = MsgBoxResult.Cancel Then
                Return MsgBoxResult.Cancel
            ElseIf answer = MsgBoxResult.Yes Then
                ' Save Data
                If Not Save() Then Return MsgBoxResult.Cancel
            End If
        End If

        Return reply
    End Function

    ''' <summary>
    ''' Validates every changed item that still has a node in the tree. Classes are checked
    ''' recursively through their subtree. Datasources, actions and icons have each readable public
    ''' property marked Required tested for Nothing or empty text. The first failure selects the
    ''' node, shows a message and returns False.
    ''' </summary>
    Private Function CheckItemsToSave() As Boolean
        ' check all changed Items, root-nodes, mandatory inputs if available

        For Each node As Node In ListChangedMainNodes()
            Dim viewBoxObj As IViewBox = CType(node.Tag, IViewBox)
            ' check mandatory
            ' check for class
            Select Case True
                Case TypeOf viewBoxObj Is [Class]
                    If Not CheckItemsFromClassNode(node) Then
                        Return False
                    End If

                Case TypeOf viewBoxObj Is IDatasource, TypeOf viewBoxObj Is Action, TypeOf viewBoxObj Is Icon

                    ' GetProperties without binding flags returns the public properties, so
                    ' non-public ones are never checked.
                    For Each pi As System.Reflection.PropertyInfo In viewBoxObj.GetType().GetProperties()
                        If pi.CanRead Then
                            If pi.GetCustomAttributes(GetType(RequiredAttribute), False).Count > 0 Then
                                ' contains required
                                Dim reqValue = pi.GetValue(viewBoxObj, Nothing)
                                If reqValue Is Nothing OrElse reqValue.ToString.Length = 0 Then
                                    ' Error empty Pflichtfeld
                                    atSources.SelectedNode = node
                                    atSources.SelectedNode.EnsureVisible()
                                    MsgBox(Language.Msg_RequiredInput,
                                           MsgBoxStyle.Exclamation, Language.Global_Title)

                                    Return False
                                End If
                            End If
                        End If
                    Next

            End Select

        Next
        Return True
    End Function

    ''' <summary>
    ''' Collects tree nodes whose Tag is in _changedList. The recursion passes only through nodes
    ''' whose Tag is Nothing or a String. A node with an object Tag is either collected or ends the
    ''' descent there, so class subtrees are not entered.
    ''' </summary>
    Private Function ListChangedMainNodes(Optional node As Node = Nothing) As List(Of Node)
        ' collect all changed mainnodes to check changes in them
        Dim listNodes As New List(Of Node)

        ' recursive for sub-object-nodes
        Dim nodes As NodeCollection
        If node Is Nothing Then
            nodes = atSources.Nodes
        Else
            nodes = node.Nodes
        End If

        If nodes IsNot Nothing Then
            For Each n As Node In nodes
                If n.Tag Is Nothing OrElse TypeOf n.Tag Is String Then
                    ' subnode, look for others
                    Dim changedSubNodes = ListChangedMainNodes(n)
                    If changedSubNodes.Count > 0 Then
                        listNodes.AddRange(changedSubNodes)
                    End If
                Else
                    If TypeOf n.Tag Is IViewBox AndAlso _changedList.Contains(CType(n.Tag, IViewBox)) Then
                        listNodes.Add(n)
                    End If
                End If
            Next
        End If

        Return listNodes
    End Function

    ''' <summary>
    ''' Checks node and all its descendants for empty Required properties. String-tagged helper
    ''' nodes are skipped but their children are visited. Action tags count only directly under
    ''' NodeActions. On the first empty value the node is selected, which opens its editor, and the
    ''' visible grid is focused on the offending item before the message.
    ''' </summary>
    Private Function CheckItemsFromClassNode(node As Node) As Boolean
        ' Check Class Items for required input

        ' check class obj own properties
        If node.Tag IsNot Nothing AndAlso Not TypeOf node.Tag Is String Then
            Dim classView As Object = node.Tag

            If TypeOf classView Is Action AndAlso Not node.Parent Is NodeActions Then
                ' do nothing
            Else
                For Each pi As System.Reflection.PropertyInfo In classView.GetType().GetProperties()
                    If pi.CanRead Then
                        If pi.GetCustomAttributes(GetType(RequiredAttribute), False).Count > 0 Then
                            ' contains required
                            Dim reqValue = pi.GetValue(classView, Nothing)
                            If reqValue Is Nothing OrElse reqValue.ToString.Length = 0 Then
                                ' Error empty Pflichtfeld
                                atSources.SelectedNode = node
                                atSources.SelectedNode.EnsureVisible()

                                ' select propertygrid and search all subitems for required error
                                Select Case True
                                    ' Select Case True takes the first visible panel; a datasource
                                    ' node opens in PropertyGrid1, a user or group in the members
                                    ' editor's own grid.
                                    Case PropertyGrid1.Visible
                                        PropertyGrid1.Focus()
                                        SearchRequiredGridItem(GetRootGridItem(PropertyGrid1))

                                    Case MembersConfiguration1.Visible
                                        MembersConfiguration1.SolrotiaPropertyGrid1.Focus()
                                        SearchRequiredGridItem(GetRootGridItem(MembersConfiguration1.SolrotiaPropertyGrid1))
                                End Select

                                MsgBox(Language.Msg_RequiredInput,
                                       MsgBoxStyle.Exclamation, Language.Global_Title)
                                Return False
                            End If
                        End If
                    End If

                Next
            End If
        End If

        ' check subnodes for required sub-objects:
        If node.HasChildNodes Then
            For Each subnode In node.Nodes()
                If Not CheckItemsFromClassNode(CType(subnode, Node)) Then
                    Return False
                End If

            Next
        End If

        Return True
    End Function

    ''' <summary>
    ''' Commits the pending edit of the visible column, action or structured editor, where a failed
    ''' EndEdit aborts, then validates. After that it writes all changed items, then all deleted
    ''' ones, through their list holders. ViewBoxSettings is flagged modified only when something
    ''' was pending. Both lists are cleared only on success, so a failure keeps everything for a
    ''' retry.
    ''' </summary>
    Private Function Save() As Boolean
        ' Save all changes in database

        Select Case True
            Case ColumnsConfiguration1.Visible
                If Not ColumnsConfiguration1.EndEdit() Then Return False
            Case ActionsConfiguration1.Visible
                If Not ActionsConfiguration1.EndEdit() Then Return False
            Case StructuredConfiguration1.Visible
                If Not StructuredConfiguration1.EndEdit() Then Return False
            ' The property grid needs no commit step here, so its Case is empty.
            Case PropertyGrid1.Visible
        End Select

        ' check required, empty-inputs
        If CheckItemsToSave() Then
            ' save changes

            For Each ivb As IViewBox In _changedList
                Select Case True
                    Case TypeOf ivb Is [Class]
                        ClassList.SaveToDb(CType(ivb, [Class]))
                    Case TypeOf ivb Is IDatasource
                        DatasourceList.SaveToDb(CType(ivb, IDatasource))
                    Case TypeOf ivb Is Action
                        ActionList.SaveToDb(CType(ivb, Action))
                    Case TypeOf ivb Is Icon
                        IconList.SaveToDb(CType(ivb, Icon))
                    Case TypeOf ivb Is User
                        UserList.SaveToDb(CType(ivb, User))
                    Case TypeOf ivb Is Group
                        GroupList.SaveToDb(CType(ivb, Group))
                    ' ActionsSettings is saved through its own method rather than a list call.
                    Case TypeOf ivb Is ActionsSettings
                        ActionList.ActionsSettings.SaveToDb()

                End Select
            Next

            For Each ivb As IViewBox In _deletedList
                Select Case True
                    Case TypeOf ivb Is [Class]
                        ClassList.DeleteFromDb(CType(ivb, [Class]))
                    Case TypeOf ivb Is IDatasource
                        DatasourceList.DeleteFromDb(CType(ivb, IDatasource))
                    Case TypeOf ivb Is Action
                        ActionList.DeleteFromDb(CType(ivb, Action))
                    Case TypeOf ivb Is Icon
                        IconList.DeleteFromDb(CType(ivb, Icon))
                    Case TypeOf ivb Is User
                        UserList.DeleteFromDb(CType(ivb, User))
                    Case TypeOf ivb Is Group
                        GroupList.DeleteFromDb(CType(ivb, Group))
                End Select

            Next

            ' set modified 
            If _changedList.Count > 0 OrElse _deletedList.Count > 0 Then
                ViewBoxSettings.SetModified()
            End If

            ' clear modified entries
            _changedList.Clear()
            _deletedList.Clear()

            ' clear save Button
            SaveEnabled = False

            Return True
        End If
        Return False
    End Function
#End Region
#Region "add changed items"
    ''' <summary>
    ''' Selects which pending list AddList updates.
    ''' </summary>
    Private Enum AddListEnum
        Change
        Delete
    End Enum

    ''' <summary>
    ''' Records item as pending and always enables saving, even for an item already listed. Change
    ''' adds it to _changedList once. Delete adds it to _deletedList once and takes it out of
    ''' _changedList, so an item that is edited and then deleted is only deleted at Save.
    ''' </summary>
    Private Sub AddList(item As IViewBox, e As AddListEnum)
        SaveEnabled = True

        Select Case e
            Case AddListEnum.Change
                If Not _changedList.Contains(item) Then
                    _changedList.Add(item)
                End If

            Case AddListEnum.Delete
                If Not _deletedList.Contains(item) Then
                    _deletedList.Add(item)
                    If _changedList.Contains(item) Then
                        _changedList.Remove(item)
                    End If
                End If
        End Select
    End Sub
#End Region

#Region "export and import"

    Private Sub Export()
    End Sub

    Private Sub Import()
    End Sub

#End Region

End Class
