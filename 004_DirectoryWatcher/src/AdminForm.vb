' Provides the administration window for directory-watcher services. It loads the services from a
' configuration file, shows them in a tree, edits the selected service through a binding source,
' and installs, starts, stops or uninstalls it. A license or trial check runs while the form
' loads. Each service's change events set the dirty flag, which controls the Save buttons and the
' "*" marker in the title. Closing the form offers to save any pending changes.
Imports System.ComponentModel
Imports System.IO
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports System.ServiceProcess
Imports DevComponents.AdvTree
Imports SOLROTIA.FrameWork.Common
Imports QuateTor.DirectoryWatcher.Lib
Imports NLog

Public Class AdminForm

#Region "Fields"
    ''' <summary>
    ''' Holds the service list. Load fills it from the configuration file, the tree nodes reference
    ''' its items through their Tag, and SaveWatcherServiceConfiguration writes it back to _file.
    ''' </summary>
    Private ReadOnly _watcherServiceConfiguration As New WatcherServiceConfiguration
    ''' <summary>
    ''' Despite the note, this holds the expanded path of the configuration file. It is set in Load
    ''' and is the target of every later save.
    ''' </summary>
    Private _file As String = ""   ' Hält den Dienst, der geändert wird...

    ''' <summary>
    ''' The service shown in the panel, replaced on each tree selection. Because it is declared
    ''' WithEvents, the ServiceNameChangeIgnored handler always follows the currently selected
    ''' service.
    ''' </summary>
    Private WithEvents _watcherService As WatcherService

    Private _logger As Logger

    ''' <summary>
    ''' Created in Load after the configuration is read. The closing, Register and Info handlers use
    ''' it afterwards.
    ''' </summary>
    Private _license As SOLROTIA.FrameWork.Common.License
#End Region

#Region "Properties"
    ''' <summary>
    ''' The dirty flag: reading it returns the toolbar button state. Setting it changes both Save
    ''' controls and toggles a "*" before the closing bracket of the title. It expects the title to
    ''' end with "]", for example "Admin [C:\cfg.xml]" becomes "Admin [C:\cfg.xml*]" and back again.
    ''' </summary>
    Private Property SaveEnabled() As Boolean
        Get
            Return tsbSave.Enabled
        End Get
        Set
            tsmSave.Enabled = Value
            tsbSave.Enabled = Value
            If Value Then
                If Not Text.EndsWith("*]") Then
                    ' Drops the final "]" and appends "*]". If the title does not end with "]",
                    ' its last character is still cut off.
                    Text = Text.Substring(0, Text.Length - 1) + "*]"
                End If
            Else
                If Text.EndsWith("*]") Then
                    Text = Text.Substring(0, Text.Length - 2) + "]"
                End If
            End If
        End Set
    End Property
#End Region

#Region "UI Ausprägung"
    ''' <summary>
    ''' Reads the settings first, because the configured language must be applied to the thread
    ''' before InitializeComponent loads the localized resources.
    ''' </summary>
    Public Sub New()
        ReadOptions()

        Dim ui As String = Options.Enviroment.General.Language
        If ui IsNot Nothing AndAlso ui.Length > 0 Then
            ' An invalid culture name throws here, before any control exists.
            Dim cultureInfo = New System.Globalization.CultureInfo(ui)
            System.Threading.Thread.CurrentThread.CurrentUICulture = cultureInfo
            System.Threading.Thread.CurrentThread.CurrentCulture = cultureInfo
        End If

        InitializeComponent()

        ' Stores "Admin" in the NLog global context, so log layouts that use this key can tell
        ' this process apart from the services.
        GlobalDiagnosticsContext.Set("ServiceName", "Admin")
    End Sub

    ''' <summary>
    ''' Pushes pending edits to the source, but only for the first binding of each direct child of
    ''' the tab control. Nested controls are not visited.
    ''' </summary>
    Public Sub AcceptChanges()
        For Each control As System.Windows.Forms.Control In TabControl1.Controls
            If control.DataBindings.Count > 0 Then
                control.DataBindings(0).WriteValue()
            End If
        Next

    End Sub

    Private Sub AdminForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Läd die Übersetzungen
        FormLocalization()

        ' Dragging is turned off, so nodes can only be added or removed through the context menu.
        atSources.AllowDrop = False

        atSources.DragDropNodeCopyEnabled = False

        ' Binds the list from StartModeList: the enum value is stored and the text is shown.
        cobStartMode.DisplayMember = "Value"
        cobStartMode.ValueMember = "Key"
        cobStartMode.DataSource = StartModeList()

        Try
            Dim pfad As String = My.Settings.ConfigPath
            ' Expands variables such as %ProgramData% so that relative or variable-based settings
            ' become a real path.
            pfad = Environment.ExpandEnvironmentVariables(pfad)
            _file = pfad

            If Not File.Exists(_file) Then
            ' Es existiert noch keine Konfiguration.

                _watcherServiceConfiguration.Save(_file)

                ' The ACL is only widened when the file lies under the common application data
                ' folder, which ordinary users usually cannot read.
                If _file.StartsWith(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), StringComparison.OrdinalIgnoreCase) Then
                    SetFileAccess(_file)
                End If
            Else
                _watcherServiceConfiguration.Load(_file)
            End If

            ' Checks the stored serial against a key derived from this computer. When the check
            ' fails, the trial path below runs.
            _license = New SOLROTIA.FrameWork.Common.License(_watcherServiceConfiguration.ApplicationId, SOLROTIA.FrameWork.Common.License.GetKey1ForComputer(False), WatcherServiceSettings.License, False)

            If Not _license.CheckLicenseKey Then
                Dim strAuth As String = WatcherServiceSettings.Auth
                Dim strDev As String = My.Settings.Dev
                ' Both stored trial keys are empty only on first use. In that case the user is
                ' asked whether to start a 5-day trial, and declining closes the form.
                If String.IsNullOrEmpty(strAuth) AndAlso String.IsNullOrEmpty(strDev) Then
                    If MsgBox(String.Format(My.Resources.Language.Msg_TrialStart, 5), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, My.Resources.Language.Global_Title) = MsgBoxResult.Yes Then
                        ' Turns possible Nothing values into empty strings before they are passed
                        ' to Init.
                        strAuth = ""
                        strDev = ""
                    Else
                        Close()
                        Return
                    End If
                End If

                ' The trial length of 5 days matches the number shown in the start prompt.
                _license.TimeBomb.Init(strAuth, strDev, 5)

                ' An expired or invalid trial forces registration. A successful registration
                ' stores the serial, and a refusal closes the form.
                If Not _license.TimeBomb.Ok Then
                    If _license.Register(System.Threading.Thread.CurrentThread.CurrentUICulture, Me) Then
                        WatcherServiceSettings.License = _license.Sn
                        WatcherServiceSettings.Save()
                    Else
                        Close()
                        Return
                    End If

                Else
                    ' Stores the refreshed trial keys in two separate settings stores, then shows
                    ' the About box with the remaining days.
                    WatcherServiceSettings.Auth = _license.TimeBomb.Key(1)
                    My.Settings.Dev = _license.TimeBomb.Key(2)
                    WatcherServiceSettings.Save()
                    My.Settings.Save()

                    Dim strDescription As String = My.Application.Info.Description & vbCrLf &
                                               String.Format(My.Resources.Language.Msg_TestlizenzDescription, _license.TimeBomb.DaysLeft().ToString)
                    About.Show(My.Application.Info.Title, strDescription, My.Application.Info.Version.ToString, My.Application.Info.Copyright, My.Application.Info.ProductName, My.Application.Info.Trademark, "", Nothing, System.Threading.Thread.CurrentThread.CurrentUICulture, Me)
                End If
            End If

            Dim fileName As String = System.IO.Path.GetFullPath(_file)


            ' The title format is expected to put the path inside brackets, which the SaveEnabled
            ' marker logic relies on.
            Text = String.Format(My.Resources.Language.AdminForm_Title, fileName)


            TreeShow()
        Catch ex As Exception
            ' Any load or license failure shows the message and closes the form. Execution still
            ' continues below the Try block.
            MsgBox(String.Format(My.Resources.Language.Msg_ErrorLoadWatcherServiceConfiguration, ex.Message), MsgBoxStyle.Critical, "Directory Watcher")
            Close()
        End Try

        ' The editing panel stays disabled until a service is selected.
        TabControl1.Enabled = False
        EnableServiceButtons(Nothing)


        _logger = LogManager.GetCurrentClassLogger()
        _logger.Debug("FormLoad beendet!")

    End Sub

    ''' <summary>
    ''' Adds an Allow rule for reading to the existing ACL for the Authenticated Users SID. Existing
    ''' rules are kept.
    ''' </summary>
    Private Sub SetFileAccess(ByVal file As String)
        ' Create a new FileInfo object.
        Dim fInfo As FileInfo = New FileInfo(file)

        ' Get a FileSecurity object that represents the 
        ' current security settings.
        Dim fSecurity As FileSecurity = fInfo.GetAccessControl()

        ' Add the FileSystemAccessRule to the security settings. 
        Dim user = New SecurityIdentifier(WellKnownSidType.AuthenticatedUserSid, Nothing)
        fSecurity.AddAccessRule(New FileSystemAccessRule(user, FileSystemRights.Read, AccessControlType.Allow))

        ' Set the new access settings.
        fInfo.SetAccessControl(fSecurity)

    End Sub

    ''' <summary>
    ''' Returns key/value pairs for the start-mode combo box: the enum value is the key and the
    ''' German display text is the value.
    ''' </summary>
    Public Shared Function StartModeList() As IList
        Dim values As New ArrayList From {
            New KeyValuePair(Of [Enum], String)(ServiceStartMode.Automatic, "Automatisch"),
            New KeyValuePair(Of [Enum], String)(ServiceStartMode.Disabled, "Deaktiviert"),
            New KeyValuePair(Of [Enum], String)(ServiceStartMode.Manual, "Manuell")
        }
        Return values
    End Function

    Private Sub AdminForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' A Cancel result (prompt cancelled or write failed) keeps the form open. Every other
        ' result lets it close.
        If SaveWatcherServiceConfiguration(True) = Save.Cancel Then
            e.Cancel = True
        Else
            Dim strAuth As String = WatcherServiceSettings.Auth
            Dim strDev As String = My.Settings.Dev
            ' Only when the first trial key is set and the second is empty are the keys rewritten.
            ' A valid license clears both, otherwise the current trial keys are stored again.
            If Not String.IsNullOrEmpty(strAuth) AndAlso String.IsNullOrEmpty(strDev) Then
                If _license.CheckLicenseKey Then
                    WatcherServiceSettings.Auth = ""
                    My.Settings.Dev = ""
                Else
                    WatcherServiceSettings.Auth = _license.TimeBomb.Key(1)
                    My.Settings.Dev = _license.TimeBomb.Key(2)
                End If
                WatcherServiceSettings.Save()
                My.Settings.Save()
            End If
        End If
    End Sub

#End Region

#Region "Einstellungen"
    Private Sub ReadOptions()
        ' After a version change, the user settings of the previous version are copied over once,
        ' and then the flag is cleared.
        If My.Settings.UpdateRequired Then
            My.Settings.Upgrade()
            My.Settings.UpdateRequired = False
        End If


        Options.Enviroment.General.Language = My.Settings.Language
    End Sub

    Private Sub WriteOptions()
        My.Settings.Language = Options.Enviroment.General.Language
        My.Settings.Save()
    End Sub

#End Region

#Region "Übersetzung"
    Private Sub FormLocalization()
    End Sub

#End Region

#Region "Menu und ToolStrip"

    Private Sub tsbSave_Click(sender As Object, e As EventArgs) Handles tsbSave.Click
        SaveWatcherServiceConfiguration()
    End Sub

    Private Sub tsmExit_Click(sender As Object, e As EventArgs) Handles tsmExit.Click
        Close()
    End Sub

    Private Sub tsmOptions_Click(sender As Object, e As EventArgs) Handles tsmOptions.Click
        ' The options are only persisted when the dialog is confirmed with OK.
        If OptionsForm.ShowDialog() = DialogResult.OK Then
            WriteOptions()
        End If
    End Sub

    Private Sub tsmRegister_Click(sender As Object, e As EventArgs) Handles tsmRegister.Click
        If _license.Register(System.Threading.Thread.CurrentThread.CurrentUICulture, Me) Then
            ' The settings are only written when the registered serial differs from the stored
            ' one.
            If Not WatcherServiceSettings.License.Equals(_license.Sn) Then
                WatcherServiceSettings.License = _license.Sn
                WatcherServiceSettings.Save()
            End If
        End If
    End Sub

    Private Sub tsmInfo_Click(sender As Object, e As EventArgs) Handles tsmInfo.Click

        ' Without a valid license, the About text also shows the remaining trial days.
        If _license.CheckLicenseKey Then
            About.Show(My.Application.Info.Title, My.Application.Info.Description, My.Application.Info.Version.ToString, My.Application.Info.Copyright, My.Application.Info.ProductName, My.Application.Info.Trademark, "", Nothing, System.Threading.Thread.CurrentThread.CurrentUICulture, Me)
        Else
            About.Show(My.Application.Info.Title,
               My.Application.Info.Description & vbCrLf &
               String.Format(My.Resources.Language.Msg_TestlizenzDescription, _license.TimeBomb.DaysLeft().ToString),
               My.Application.Info.Version.ToString, My.Application.Info.Copyright, My.Application.Info.ProductName, My.Application.Info.Trademark, "", Nothing, System.Threading.Thread.CurrentThread.CurrentUICulture, Me)
        End If

    End Sub

#End Region

#Region "Tree"
    ''' <summary>
    ''' Selects the node under the mouse before the menu opens, so the menu acts on what was
    ''' right-clicked. A click on empty space clears the selection.
    ''' </summary>
    Private Sub ContextMenuStripActions_Opening(sender As Object, e As CancelEventArgs) Handles ContextMenuStripActions.Opening
        e.Cancel = False

        Dim nodeOver As Node = atSources.MouseOverNode

        If nodeOver Is Nothing Then
            atSources.SelectedNodes.Clear()
            atSources.SelectedNode = Nothing
        ElseIf atSources.SelectedNode IsNot nodeOver Then

            atSources.SelectedNodes.Clear()
            atSources.SelectedNode = nodeOver
        End If

        tsmContextNew.Visible = False
        tsmContextDelete.Visible = False


        Dim selected As Boolean = True

        ' Empty space offers only New, and a service node offers only Delete. Nodes with any other
        ' tag suppress the menu.
        If selected = (atSources.SelectedNode Is Nothing) Then
            ' Kein Knoten ausgewählt
            tsmContextNew.Visible = True

        ElseIf selected = (TypeOf atSources.SelectedNode.Tag Is WatcherService) Then

            tsmContextDelete.Visible = True
        Else
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Runs only with no node selected. It creates a service with a unique name, adds it to the
    ''' configuration and the tree, shows it, marks the form dirty, and subscribes to its events the
    ''' same way TreeShow does.
    ''' </summary>
    Private Sub tsmContextNew_Click(sender As Object, e As EventArgs) Handles tsmContextNew.Click

        Dim selected As Boolean = True

        If selected = (atSources.SelectedNode Is Nothing) Then

            Dim watcher As WatcherService = New WatcherService()
            watcher.Name = GetNewWatcherServiceName
            _watcherServiceConfiguration.Services.Add(watcher)

            Dim nodeNew = New DevComponents.AdvTree.Node(watcher.Name)
            nodeNew.Tag = watcher
            nodeNew.Image = My.Resources.services_16x

            ' The column order is name (node text), status, start mode. PropertyChanged updates
            ' Cells(0..2) by these indexes.
            nodeNew.Cells.Add(New Cell(watcher.Status))
            nodeNew.Cells.Add(New Cell(watcher.StartModeName))
            atSources.Nodes.Add(nodeNew)
            atSources.SelectedNode = nodeNew


            ShowWatcherServiceConfiguration(watcher)
            SaveEnabled = True

            AddHandler watcher.PropertyChanged, AddressOf PropertyChanged
            AddHandler watcher.ServiceStatusChanged, AddressOf ServiceStatusChanged
        End If

    End Sub

    Private Sub tsmContextDelete_Click(sender As Object, e As EventArgs) Handles tsmContextDelete.Click

        Dim selected As Boolean = True

        ' Requires a selected service node and a Yes to the confirmation prompt.
        If selected = (atSources.SelectedNode IsNot Nothing) AndAlso
            selected = (TypeOf atSources.SelectedNode.Tag Is WatcherService) AndAlso
            MsgBox(My.Resources.Language.Msg_DeleteWatcherService, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, My.Resources.Language.Global_Title) = MsgBoxResult.Yes Then
            Dim deleteItem As WatcherService = TryCast(atSources.SelectedNode.Tag, WatcherService)
            ' An installed service is stopped if running, then uninstalled before its entry is
            ' dropped.
            If deleteItem.IsInstalled Then
                If deleteItem.IsStarted Then
                    deleteItem.StopService()
                End If

                deleteItem.UnInstallService()
            End If

            ' The form is only marked dirty when the configuration really held the item. The tree
            ' node is removed in both cases.
            If _watcherServiceConfiguration.Services.Contains(atSources.SelectedNode.Tag) Then
                _watcherServiceConfiguration.Services.Remove(atSources.SelectedNode.Tag)
                SaveEnabled = True
            End If
            atSources.Nodes.Remove(atSources.SelectedNode)
        End If

    End Sub

    ''' <summary>
    ''' Appends " (n)" until no top-level node has that text (case-insensitive). For example, if "X"
    ''' and "X (1)" already exist: 0 matches, 1 matches, and 2 returns "X (2)".
    ''' </summary>
    Private Function GetNewWatcherServiceName(Optional number As Integer = 0) As String
        Dim name As String = My.Resources.Language.NewWatcherService
        If number > 0 Then
            name &= String.Format(" ({0})", number.ToString())
        End If

        If atSources.Nodes.Cast(Of Node)().Count(Function(n) n.Text.Equals(name, StringComparison.OrdinalIgnoreCase)) > 0 Then
            Return GetNewWatcherServiceName(number + 1)
        End If

        Return name
    End Function

    Private Sub atSources_Click(sender As Object, e As EventArgs) Handles atSources.Click
        ' A click on empty space clears the selection, which leads to SelectionChanged and the
        ' panel being disabled.
        If atSources.MouseOverNode Is Nothing Then
            atSources.SelectedNodes.Clear()
            atSources.SelectedNode = Nothing
        End If
    End Sub

    Private Sub atSources_SelectionChanged(sender As Object, e As EventArgs) Handles atSources.SelectionChanged
        If atSources.SelectedNode Is Nothing Then
            PanelClear()
        ElseIf atSources.SelectedNode.Tag Is Nothing OrElse atSources.SelectedNode.Tag.GetType() Is GetType(String) Then
            txtDescription.Text = ""
        ElseIf TypeOf atSources.SelectedNode.Tag Is WatcherService Then
            ' Switches the WithEvents target and rebinds the panel to this service. The credential
            ' boxes are then set from the bound radio button.
            _watcherService = CType(atSources.SelectedNode.Tag, WatcherService)
            ShowWatcherServiceConfiguration(_watcherService)
            ChangeCredentialTxtBoxStates()
        Else
            PanelClear()
            txtDescription.Text = ""
        End If
    End Sub
#End Region

#Region "Panel"


    Private Sub SetDescription(title As String, description As String)
        ' Title and description go on separate lines, so the title occupies the first title.Length
        ' characters.
        txtDescription.Text = title & vbCrLf & description

        ' Nur so funktioniert es.
        txtDescription.SelectionStart = 0
        ' Resets the whole text to regular first, so the bold style from the previous service does
        ' not carry over.
        txtDescription.SelectionLength = txtDescription.Text.Length
        txtDescription.SelectionFont = New System.Drawing.Font(txtDescription.Font, System.Drawing.FontStyle.Regular)

        ' Markierung setzen
        txtDescription.SelectionStart = 0
        txtDescription.SelectionLength = title.Length
        txtDescription.SelectionFont = New System.Drawing.Font(txtDescription.Font, System.Drawing.FontStyle.Bold)
        ' Raises the bold title 5 pixels above the baseline. The zero length afterwards removes
        ' the visible highlight.
        txtDescription.SelectionCharOffset = 5
        txtDescription.SelectionLength = 0

    End Sub
#End Region

#Region "Tree"

    Private Sub TreeClear()
        atSources.Nodes.Clear()
    End Sub

#End Region

#Region "Service"
    ''' <summary>
    ''' Rebuilds the tree from the configuration and subscribes to both events of each service.
    ''' </summary>
    Private Sub TreeShow()
        TreeClear()
        For Each watcher As WatcherService In _watcherServiceConfiguration.Services

            Dim nodeNew = New DevComponents.AdvTree.Node(watcher.Name)

            nodeNew.Tag = watcher
            nodeNew.Image = My.Resources.services_16x
            nodeNew.Cells.Add(New Cell(watcher.Status))
            nodeNew.Cells.Add(New Cell(watcher.StartModeName))
            atSources.Nodes.Add(nodeNew)

            AddHandler watcher.PropertyChanged, AddressOf PropertyChanged
            AddHandler watcher.ServiceStatusChanged, AddressOf ServiceStatusChanged
        Next
    End Sub

#End Region

#Region "Panel"
    Private Sub PanelClear()
        ClearWatcherServiceConfiguration()
    End Sub

    ''' <summary>
    ''' An ArgumentException thrown while disabling is ignored.
    ''' </summary>
    Private Sub ClearWatcherServiceConfiguration()
        Try
            TabControl1.Enabled = False
        Catch ex As ArgumentException

        End Try

    End Sub

    ''' <summary>
    ''' The description and buttons are set first. Assigning the DataSource then fills the bound
    ''' controls with the values of this item.
    ''' </summary>
    Private Sub ShowWatcherServiceConfiguration(item As WatcherService)

        SetDescription(item.Name, item.Description)
        EnableServiceButtons(item)

        TabControl1.Enabled = True
        WatcherServiceBindingSource.DataSource = item

    End Sub

    ''' <summary>
    ''' Nothing disables all three buttons. Otherwise: Uninstall when installed, Start when not
    ''' running, Stop when running and installed. For example, installed and stopped gives Uninstall
    ''' on, Start on, Stop off.
    ''' </summary>
    Private Sub EnableServiceButtons(ByVal item As WatcherService)
        If item Is Nothing Then
            tsbServiceStart.Enabled = False
            tsbServiceStop.Enabled = False
            tsbUninstallService.Enabled = False
        Else
            Dim installed As Boolean = item.IsInstalled
            Dim started As Boolean = item.IsStarted
            ' Uninstall
            tsbUninstallService.Enabled = installed
            ' Start
            tsbServiceStart.Enabled = Not started
            ' Stop
            tsbServiceStop.Enabled = started And installed
        End If
    End Sub

    Private Enum Save
        Ok
        Cancel
    End Enum

    ''' <summary>
    ''' Returns Save.Cancel when the user cancels the prompt or writing the file fails. The other paths return Save.Ok or
    ''' the value -1, which matches no member, so callers should only test for Cancel.
    ''' </summary>
    Private Function SaveWatcherServiceConfiguration(Optional withSaveQuery As Boolean = False) As Save
        ' Nothing is pending, so there is nothing to write.
        If Not SaveEnabled Then

            Return CType(-1, Save)
        Else

            If withSaveQuery Then
                Dim result As MsgBoxResult = MsgBox(My.Resources.Language.AdminForm_SaveWatcherServiceConfiguration_Save, MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question)
                ' Cancel aborts. No discards the changes by clearing the flag. Yes falls through
                ' to the write below.
                Select Case result
                    Case MsgBoxResult.Cancel
                        Return Save.Cancel
                    Case MsgBoxResult.No
                        SaveEnabled = False
                        Return Save.Ok
                End Select

            End If

            ' CheckItemsToSave returns True, so this branch always writes the file.
            If Not CheckItemsToSave() Then
                Return Save.Ok
            Else
                Try
                    ' Collects the names of services that are running and have changed properties.
                    ' They are collected before the file is written.
                    Dim changedRunningServices As List(Of String) = _watcherServiceConfiguration.Services.Where(Function(service) service.IsStarted = True And service.PropertiesChanged = True).Select(Function(service) service.Name).ToList()


                    _watcherServiceConfiguration.Save(_file)

                    Dim str As String = String.Empty
                    ' Joins the names, each followed by a line break, for example ["A","B"] gives
                    ' "A\r\nB\r\n". An empty result skips the notice.
                    str = changedRunningServices.Aggregate(str, Function(current, entry) current + (entry & vbCrLf))
                    If str.Length > 0 Then
                        ' Running services keep their old settings until they are restarted, so
                        ' the user is told which ones are affected.
                        MsgBox("Folgende Dienstkonfigurationen wurden gespeichert während die jeweiligen Dienste laufen:" & vbCrLf &
                               str & vbCrLf &
                               "Änderungen werden erst bei Neustart der Dienste übernommen.")
                    End If

                    SaveEnabled = False
                Catch ex As Exception
                    MsgBox(String.Format(My.Resources.Language.Msg_ErrorSaveWatcherServiceConfiguration, ex.Message))
                    ' A failed write keeps the form dirty and returns Cancel, so a pending close
                    ' is stopped.
                    Return Save.Cancel
                End Try
            End If
        End If


        Return CType(-1, Save)

    End Function

    Private Function CheckItemsToSave() As Boolean
        Return True
    End Function


    Private Sub cmdDir_Click(sender As Object, e As EventArgs) Handles cmdDir.Click
        ' A trailing backslash is added so the dialog opens inside the current folder.
        Dim f As SOLROTIA.FrameWork.Common.Dialogs.FolderBrowserDialog = New SOLROTIA.FrameWork.Common.Dialogs.FolderBrowserDialog() With {.SelectedPath = If(txtDir.Text.EndsWith("\"), txtDir.Text, txtDir.Text & "\")}

        ' The dialog returns a nullable result, and Nothing counts as not confirmed.
        If f.ShowDialog().GetValueOrDefault() Then
            txtDir.Text = f.SelectedPath
        End If
        f = Nothing
    End Sub

    Private Sub cmdJobAdd_Click(sender As Object, e As EventArgs) Handles cmdJobAdd.Click
        txtJobAdd.Text = GetJobFromUser(txtJobAdd.Text)
    End Sub

    Private Sub cmdJobChange_Click(sender As Object, e As EventArgs) Handles cmdJobChange.Click
        txtJobChange.Text = GetJobFromUser(txtJobChange.Text)
    End Sub

    Private Sub cmdJobDelete_Click(sender As Object, e As EventArgs) Handles cmdJobDelete.Click
        txtJobDelete.Text = GetJobFromUser(txtJobDelete.Text)
    End Sub

    Private Sub cmdJobInitial_Click(sender As Object, e As EventArgs) Handles cmdJobInitial.Click
        txtJobInitial.Text = GetJobFromUser(txtJobInitial.Text)
    End Sub

    Private Sub cmdJobRename_Click(sender As Object, e As EventArgs) Handles cmdJobRename.Click
        txtJobRename.Text = GetJobFromUser(txtJobRename.Text)
    End Sub

    ''' <summary>
    ''' Opens the job file picker with the current text preselected. The dialog result is not
    ''' checked, so the value returned is whatever FileName holds afterwards.
    ''' </summary>
    Private Function GetJobFromUser(file As String) As String

        Dim openFileDialog1 As OpenFileDialog = New System.Windows.Forms.OpenFileDialog() With {.FileName = file, .Filter = "QuateTor Job (*.dpsjob)|*.dpsjob"}


        openFileDialog1.ShowDialog()

        Return openFileDialog1.FileName
    End Function

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        txtJobTimer.Text = GetJobFromUser(txtJobTimer.Text)
    End Sub

    ''' <summary>
    ''' The button state is refreshed right after each action, because the service state has just
    ''' changed.
    ''' </summary>
    Private Sub cmdStartService_Click(sender As Object, e As EventArgs)
        _watcherService.StartService()

        EnableServiceButtons(_watcherService)
    End Sub

    Private Sub cmdStopService_Click(sender As Object, e As EventArgs)
        _watcherService.StopService()
        EnableServiceButtons(_watcherService)
    End Sub

    Private Sub cmdInstallService_Click(sender As Object, e As EventArgs)
        _watcherService.InstallService()
        EnableServiceButtons(_watcherService)
    End Sub

    Private Sub cmdUninstallService_Click(sender As Object, e As EventArgs)

        _watcherService.UnInstallService()
        EnableServiceButtons(_watcherService)

    End Sub

#End Region

#Region "Events"

    ''' <summary>
    ''' Any change to a subscribed service marks the form dirty. The selected node's three cells are
    ''' then refreshed from the currently selected service.
    ''' </summary>
    Private Sub PropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        SaveEnabled = True
        If atSources.SelectedNode IsNot Nothing Then
            atSources.SelectedNode.Cells(0).Text = _watcherService.Name
            atSources.SelectedNode.Cells(1).Text = _watcherService.Status
            atSources.SelectedNode.Cells(2).Text = _watcherService.StartModeName
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the status and start-mode columns of the selected node, then the toolbar buttons.
    ''' </summary>
    Private Sub ServiceStatusChanged()
        If atSources.SelectedNode IsNot Nothing Then
            atSources.SelectedNode.Cells(1).Text = _watcherService.Status
            atSources.SelectedNode.Cells(2).Text = _watcherService.StartModeName
        End If
        EnableServiceButtons(_watcherService)
    End Sub

    ''' <summary>
    ''' The button state is not refreshed here. That happens in ServiceStatusChanged.
    ''' </summary>
    Private Sub tsbServiceStart_Click(sender As Object, e As EventArgs) Handles tsbServiceStart.Click
        _watcherService.StartService()
    End Sub

    Private Sub tsbServiceStop_Click(sender As Object, e As EventArgs) Handles tsbServiceStop.Click
        _watcherService.StopService()
    End Sub

    ''' <summary>
    ''' The service rejected a rename because it is installed, so the old name is put back into the
    ''' text box.
    ''' </summary>
    Private Sub ws_ServiceNameChangeIgnored() Handles _watcherService.ServiceNameChangeIgnored
        MsgBox("Der Name eines installierten Dienstes kann nicht geändert werden. Bitte deinstallieren sie vorher den Dienst.")
        txtName.Text = _watcherService.Name
    End Sub

    ''' <summary>
    ''' A running service is stopped before it is uninstalled.
    ''' </summary>
    Private Sub tsbUninstallService_Click(sender As Object, e As EventArgs) Handles tsbUninstallService.Click
        If _watcherService.IsStarted Then
            _watcherService.StopService()
        End If
        _watcherService.UnInstallService()
    End Sub

    Private Sub rdbUserAccount_CheckedChanged(sender As Object, e As EventArgs) Handles rdbUserAccount.CheckedChanged
        ChangeCredentialTxtBoxStates()
    End Sub

    ''' <summary>
    ''' User name and password can only be edited when a user account is selected.
    ''' </summary>
    Private Sub ChangeCredentialTxtBoxStates()
        txtUser.Enabled = rdbUserAccount.Checked
        txtPassword.Enabled = rdbUserAccount.Checked
    End Sub

    ''' <summary>
    ''' Runs on every keystroke. A name already used by another service is rejected and the old name
    ''' restored. For example, with the current name "Alpha" and an existing "Beta", typing "beta"
    ''' is reverted, while "ALPHA" is accepted because the case-insensitive compare with the own
    ''' name gives 0.
    ''' </summary>
    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged
        Dim newname As String = txtName.Text
        If _watcherServiceConfiguration.NameExists(newname) And String.Compare(_watcherService.Name, newname, True) <> 0 Then
            MsgBox("Bitte geben Sie einen eindeutigen Namen ein.")
            ' Putting the old text back raises this event again. That second pass succeeds because
            ' the name equals the current one.
            txtName.Text = _watcherService.Name
        Else
            _watcherService.Name = newname
        End If
    End Sub

#End Region

End Class
