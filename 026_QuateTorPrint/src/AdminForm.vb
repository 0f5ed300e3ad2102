' Edits a print configuration through a tree on the left and a property editor on the right, and
' loads and saves it as a file. Each tree node is tagged either with a string constant that marks
' a category heading or with the model object it stands for. The context menu, the selection
' handler and the save check all branch on that tag. Adding or deleting a node changes the
' matching list in _printConfiguration and the tree together, so the two stay in step. Every edit
' sets SaveEnabled, which is the unsaved-changes flag. Closing the form, opening another file or
' starting a new configuration asks to save first while that flag is set.
Imports System.IO
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports DevComponents.AdvTree

Public Class AdminForm
  ''' <summary>
  ''' Tag values for the fixed category nodes, assigned in AdminForm_Load. The context menu and
  ''' tsmContextNew_Click compare node tags against these strings to decide which kind of item a
  ''' heading holds.
  ''' </summary>
  Private Const CUsersGroups As String = "Users_Groups"
  Private Const CGroups As String = "Groups"
  Private Const CUsers As String = "Users"
  Private Const CInputFormats As String = "Input_Formats"
  Private Const COutput As String = "Output"
  Private Const COutputFormats As String = "OutputFormats"
  Private Const COutputGroups As String = "OutputGroups"
  ''' <summary>
  ''' Configuration being edited. Tree node tags point at objects in its lists, so replacing it must
  ''' always be followed by TreeShow or TreeClear.
  ''' </summary>
  Private _printConfiguration As PrintConfiguration
  ''' <summary>
  ''' Folder used as the starting directory of the open and save dialogs. It is updated from the
  ''' command-line file and from each file chosen in a dialog.
  ''' </summary>
  Private _lastPath As String = ""
  ''' <summary>
  ''' Standard konstruktor
  ''' </summary>
  Public Sub New()
    ' Settings are read and the culture is applied before InitializeComponent, so the designer
    ' code already loads its resources in the chosen UI language. An empty or missing language
    ' keeps the thread's default culture.
    ReadOptions()
    If Options.Environment.General.Language IsNot Nothing AndAlso Options.Environment.General.Language.Length > 0 Then
      Dim myCulture As New System.Globalization.CultureInfo(Options.Environment.General.Language)
      Threading.Thread.CurrentThread.CurrentUICulture = myCulture
      Threading.Thread.CurrentThread.CurrentCulture = myCulture
    End If
    ' Diese Anrufung ist für den Designer erforderlich.
    InitializeComponent()
  End Sub
  ''' <summary>
  ''' Hauptform laden
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  Private Sub AdminForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    ' Tags the fixed headings. nodeOutput and nodeUsersGroups get tags too, but those tags are not
    ' in the context menu's list, so right-clicking them cancels the menu.
    FormLocalization()
    nodeInputFormats.Tag = CInputFormats
    nodeOutput.Tag = COutput
    nodeOutputFormats.Tag = COutputFormats
    nodeOutputGroups.Tag = COutputGroups
    nodeUsersGroups.Tag = CUsersGroups
    nodeUsers.Tag = CUsers
    nodeGroups.Tag = CGroups
    ' Turns off drag and drop, so nodes can only be added or removed through the context menu,
    ' which keeps the tree matched to the model lists.
    atSources.AllowDrop = False
    atSources.DragDropNodeCopyEnabled = False
    ' Übergabeparameter Dokumentenliste prüfen
    Dim args = My.Application.CommandLineArgs
    ' A first command-line argument that names an existing file is opened directly. Anything else
    ' starts an empty configuration.
    If args.Count > 0 AndAlso File.Exists(args(0)) Then
      _lastPath = Path.GetDirectoryName(args(0))
      LoadPrintConfiguration(args(0))
    Else
      NewPrintConfiguration()
    End If
    ' Clears the unsaved flag after the initial load, which also removes any "*" marker from the
    ' title.
    SaveEnabled = False
  End Sub
  ''' <summary>
  ''' Closing goes through the save prompt. Only a Cancel result keeps the form open; a declined
  ''' save or a finished save both let it close.
  ''' </summary>
  Private Sub AdminForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
    ' Form soll geschlossen werden, Dokumente sichern?
    If SavePrintConfiguration(False, True) = Save.Cancel Then e.Cancel = True
  End Sub

#Region "Config"

  ''' <summary>
  ''' Lesen der Options-Datei
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub ReadOptions()
    ' UpdateRequired triggers a one-time upgrade of user settings carried over from a previous
    ' install, then is cleared so the upgrade does not run again.
    If My.Settings.UpdateRequired Then
      My.Settings.Upgrade()
      My.Settings.UpdateRequired = False
    End If
    ' Optionen-Daten für das Programm
    Options.Environment.General.Language = My.Settings.Language
    Dim lastPrintDocs As String() = My.Settings.LastDocs?.Cast(Of String)().ToArray()
  End Sub
  ''' <summary>
  ''' Schreiben der Options-Datei
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub WriteOptions()
    ' Optionen-Daten für das Programm
    My.Settings.Language = Options.Environment.General.Language
    ' The new language is stored here, but the culture is applied only in the constructor, so it
    ' takes effect the next time the form is created.
    My.Settings.Save()
  End Sub

#End Region


#Region "Forms"

  ''' <summary>
  ''' Texte und Dokumentation der Anzeigeelemente im Formular
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub FormLocalization()
  End Sub
  ''' <summary>
  ''' Speichern und Laden
  ''' </summary>
  Private Sub tsmOpen_Click(sender As Object, e As EventArgs) Handles tsmOpen.Click, tsbOpen.Click
    ' With no unsaved changes the open dialog appears at once. Otherwise it appears unless the
    ' user cancels the save prompt.
    If SaveEnabled = False OrElse SavePrintConfiguration(False, True) <> Save.Cancel Then
      Dim dlgFile As New OpenFileDialog
      With dlgFile
        .DefaultExt = "prtcfg"
        .Filter = My.Resources.Language.Global_Filter_PrtCfgFilter
        .CheckFileExists = True
        .Multiselect = False
        .InitialDirectory = _lastPath
      End With
      If dlgFile.ShowDialog() = DialogResult.OK Then
        ' File is given without filename-wildcards
        If Not _printConfiguration Is Nothing Then
          ' Compares the stored path with the chosen file case-insensitively, so picking the file
          ' that is already loaded only shows a notice and does not reload it.
          If String.Equals(_printConfiguration.File, dlgFile.FileName.ToLower, StringComparison.OrdinalIgnoreCase) Then
            MsgBox(My.Resources.Language.AdminForm_Menu_Click_AlreadyLoaded, MsgBoxStyle.Exclamation, My.Resources.Language.AdminForm_Menu_Click_Load)
          Else
            ' Remembers the folder for the next dialog before loading.
            _lastPath = Path.GetDirectoryName(dlgFile.FileName)
            LoadPrintConfiguration(dlgFile.FileName)
          End If
        End If
      End If
    End If
  End Sub
  ''' <summary>
  ''' Save keeps the current file name when there is one. Without unsaved changes,
  ''' SavePrintConfiguration does nothing.
  ''' </summary>
  Private Sub tsbSave_Click(sender As Object, e As EventArgs) Handles tsmSave.Click, tsbSave.Click
    SavePrintConfiguration(False)
  End Sub
  ''' <summary>
  ''' Save As always shows the file dialog, even when nothing has changed.
  ''' </summary>
  Private Sub tsbSaveAs_Click(sender As Object, e As EventArgs) Handles tsmSaveAs.Click
    SavePrintConfiguration(True)
  End Sub
  Private Sub tsbNew_Click(sender As Object, e As EventArgs) Handles tsbNew.Click, tsmNew.Click
    NewPrintConfiguration()
  End Sub
  Private Sub tsmExit_Click(sender As Object, e As EventArgs) Handles tsmExit.Click
    Me.Close()
  End Sub

  Private Sub tsmOptions_Click(sender As Object, e As EventArgs) Handles tsmOptions.Click
    ' Settings are written only when the options dialog is confirmed with OK.
    If OptionsForm.ShowDialog() = DialogResult.OK Then
      WriteOptions()
    End If
  End Sub
  Private Sub tsmInfo_Click(sender As Object, e As EventArgs) Handles tsmInfo.Click
    SOLROTIA.FrameWork.Common.About.Show(My.Application.Info.Title, My.Application.Info.Description, _
                                    My.Application.Info.Version.ToString, My.Application.Info.Copyright, My.Application.Info.ProductName, My.Application.Info.Trademark, _
                                    "", Nothing, System.Threading.Thread.CurrentThread.CurrentUICulture, Me)

  End Sub

#End Region


  ''' <summary>
  ''' Unsaved-changes flag. The toolbar Save button's Enabled state is the stored value, and the
  ''' window title shows the state with a "*" before its final character.
  ''' </summary>
  Private Property SaveEnabled As Boolean
    Set(value As Boolean)
      tsbSave.Enabled = value
      tsmSave.Enabled = value
      If value Then
        ' Replaces the last title character with "*]". For example, "Admin [a.prtcfg]" becomes
        ' "Admin [a.prtcfg*]". The EndsWith check keeps a second call from adding another star.
        If Not Me.Text.EndsWith("*]") Then Me.Text = Me.Text.Substring(0, Me.Text.Length - 1) & "*]"
      Else
        ' Strips the star again, turning "Admin [a.prtcfg*]" back into "Admin [a.prtcfg]".
        If Me.Text.EndsWith("*]") Then Me.Text = Me.Text.Substring(0, Me.Text.Length - 2) & "]"
      End If
    End Set
    Get
      ' The getter reads the toolbar button, so the button and the flag cannot disagree.
      Return tsbSave.Enabled
    End Get
  End Property

#Region "Contextmenu"

  ''' <summary>
  ''' Decides per node which context command is shown. Category headings offer New, model objects
  ''' offer Delete, and any other node or empty space cancels the menu.
  ''' </summary>
  Private Sub ContextMenuStripActions_Opening(sender As Object, e As CancelEventArgs) _
  Handles ContextMenuStripActions.Opening
    ' ContextMenü wird angezeigt
    e.Cancel = False
    ' Right-clicking does not move the selection by itself. The node under the mouse is selected
    ' here so that New and Delete act on the node the user clicked.
    Dim mouseOverNode = atSources.MouseOverNode
    If Not mouseOverNode Is Nothing Then
      If Not atSources.SelectedNode Is mouseOverNode Then
        atSources.SelectedNodes.Clear()
        ' Focus on node below cursour
        atSources.SelectedNode = mouseOverNode
      End If
    End If
    ' Alle Kommandos zurücksetzen
    Me.tsmContextNew.Visible = False
    Me.tsmContextDelete.Visible = False
    ' Kommandos je nach Node-Typ setzen
    Select Case atSources.SelectedNode Is Nothing
      Case True
        e.Cancel = True
      Case False
        Select Case TypeOf atSources.SelectedNode.Tag Is String
          Case True
            Select Case atSources.SelectedNode.Tag
              ' Only these heading tags can hold new items. Other string tags, such as those of
              ' nodeOutput and nodeUsersGroups, fall to Case Else and close the menu.
              Case CInputFormats, COutputFormats, CUsers, CGroups, COutputGroups, CUsers, CGroups
                Me.tsmContextNew.Visible = True
              Case Else
                e.Cancel = True
            End Select
          Case Else
            ' Each model type in turn allows deletion. A tag of any other type cancels the menu.
            Select Case TypeOf atSources.SelectedNode.Tag Is InputFormat
              Case True
                Me.tsmContextDelete.Visible = True
              Case Else
                Select Case TypeOf atSources.SelectedNode.Tag Is OutputFormat
                  Case True
                    Me.tsmContextDelete.Visible = True
                  Case Else
                    Select Case TypeOf atSources.SelectedNode.Tag Is OutputGroup
                      Case True
                        Me.tsmContextDelete.Visible = True
                      Case Else
                        Select Case TypeOf atSources.SelectedNode.Tag Is User
                          Case True
                            Me.tsmContextDelete.Visible = True
                          Case Else
                            Select Case TypeOf atSources.SelectedNode.Tag Is Group
                              Case True
                                Me.tsmContextDelete.Visible = True
                              Case Else
                                ' kein reagieren auf die anderen Knoten (Überschriften)
                                e.Cancel = True
                            End Select
                        End Select
                    End Select
                End Select
            End Select
        End Select
    End Select
  End Sub

  ''' <summary>
  ''' Adds a new item under the selected heading. Each branch follows the same order: create the
  ''' object, give it a unique name, add it to the model list, add a tagged node, select the node,
  ''' show its editor and mark the configuration changed.
  ''' </summary>
  Private Sub tsmContextNew_Click(sender As Object, e As EventArgs) Handles tsmContextNew.Click
    ' Ein neues Element einfügen.
    Select Case atSources.SelectedNode.Tag
      Case CInputFormats
        ' Neues Eingangsformat
        Dim newItem = New InputFormat
        newItem.Name = GetNewInputFormatName()
        _printConfiguration.InputFormats.Add(newItem)
        Dim newChildNode = New DevComponents.AdvTree.Node(newItem.Name)
        newChildNode.Tag = newItem
        newChildNode.Image = My.Resources.Resources.InputFormat_16x
        atSources.SelectedNode.Nodes.Add(newChildNode)
        ' Neuen Knoten aktivieren
        atSources.SelectedNode = newChildNode
        ShowInputFormatConfiguration(newItem)
        SaveEnabled = True
      Case COutputFormats
        ' Neues Ausgangsformat
        Dim newItem = New OutputFormat
        newItem.Name = GetNewOutputFormatName()
        _printConfiguration.OutputFormats.Add(newItem)
        Dim newChildNode = New DevComponents.AdvTree.Node(newItem.Name)
        newChildNode.Tag = newItem
        newChildNode.Image = My.Resources.Resources.Print_16x
        atSources.SelectedNode.Nodes.Add(newChildNode)
        ' Neuen Knoten aktivieren
        atSources.SelectedNode = newChildNode
        ShowOutputFormatConfiguration(newItem)
        SaveEnabled = True
      Case COutputGroups
        ' Neue Ausgabegruppe
        Dim newItem = New OutputGroup(_printConfiguration)
        newItem.Name = GetNewOutputGroupName()
        _printConfiguration.OutputGroups.Add(newItem)
        Dim newChildNode = New DevComponents.AdvTree.Node(newItem.Name)
        newChildNode.Tag = newItem
        newChildNode.Image = My.Resources.Resources.Print_16x
        atSources.SelectedNode.Nodes.Add(newChildNode)
        ' Neuen Knoten aktivieren
        atSources.SelectedNode = newChildNode
        ShowOutputGroupConfiguration(newItem)
        SaveEnabled = True
      Case CUsers
        ' Neuer Anwender
        Dim newItem = New User(_printConfiguration)
        newItem.Name = GetNewUserName()
        _printConfiguration.Users.Add(newItem)
        Dim newChildNode = New DevComponents.AdvTree.Node(newItem.Name)
        newChildNode.Tag = newItem
        newChildNode.Image = My.Resources.Resources.User_16x
        atSources.SelectedNode.Nodes.Add(newChildNode)
        ' Neuen Knoten aktivieren
        atSources.SelectedNode = newChildNode
        ShowUserConfiguration(newItem)
        SaveEnabled = True
      Case CGroups
        ' Neue Gruppe
        Dim newItem = New Group(_printConfiguration)
        newItem.Name = GetNewGroupName()
        _printConfiguration.Groups.Add(newItem)
        Dim newChildNode = New DevComponents.AdvTree.Node(newItem.Name)
        newChildNode.Tag = newItem
        newChildNode.Image = My.Resources.Resources.Groups_16x
        atSources.SelectedNode.Nodes.Add(newChildNode)
        ' Neuen Knoten aktivieren
        atSources.SelectedNode = newChildNode
        ShowGroupConfiguration(newItem)
        SaveEnabled = True
    End Select
  End Sub
  ''' <summary>
  ''' Deletes the selected model object. Items still referenced elsewhere are refused with a
  ''' message, and others are removed only after a Yes answer. A tag that matches none of the five
  ''' types does nothing.
  ''' </summary>
  Private Sub tsmContextDelete_Click(sender As Object, e As EventArgs) Handles tsmContextDelete.Click
    ' Ein Element löschen.
    Dim nodeTag = atSources.SelectedNode.Tag
    Select Case TypeOf nodeTag Is InputFormat
      Case True
        ' Gelöscht werden soll ein Inputformat
        If InputFormatUsed(nodeTag) Then
          MsgBox(My.Resources.Language.Msg_InputFormatInUse, MsgBoxStyle.Information, My.Resources.Language.Global_Title)
          Exit Sub
        End If
        If MsgBox(My.Resources.Language.Msg_DeleteInputFormat, MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Resources.Language.Global_Title) = MsgBoxResult.Yes Then
          ' remove from the models
          If _printConfiguration.InputFormats.Contains(nodeTag) Then
            _printConfiguration.InputFormats.Remove(nodeTag)
          End If
          ' Removes the node through its parent's collection, because model nodes always sit under
          ' a category heading.
          atSources.SelectedNode.Parent.Nodes.Remove(atSources.SelectedNode)
        End If
      Case False
        Select Case TypeOf nodeTag Is OutputFormat
          Case True
            ' Gelöscht werden soll ein Ausgabeformat
            If OutputFormatUsed(nodeTag) Then
              MsgBox(My.Resources.Language.Msg_OutputFormatInUse, MsgBoxStyle.Information, My.Resources.Language.Global_Title)
              Exit Sub
            End If
            If MsgBox(My.Resources.Language.Msg_DeleteOutputFormat, MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Resources.Language.Global_Title) = MsgBoxResult.Yes Then
              ' remove from the models
              If _printConfiguration.OutputFormats.Contains(nodeTag) Then
                _printConfiguration.OutputFormats.Remove(nodeTag)
              End If
              atSources.SelectedNode.Parent.Nodes.Remove(atSources.SelectedNode)
            End If
          Case False
            Select Case TypeOf nodeTag Is OutputGroup
              Case True
                ' Gelöscht werden soll eine Ausgabegruppe
                If OutputGroupUsed(nodeTag) Then
                  MsgBox(My.Resources.Language.Msg_OutputGroupInUse, MsgBoxStyle.Information, My.Resources.Language.Global_Title)
                  Exit Sub
                End If
                If MsgBox(My.Resources.Language.Msg_DeleteOutputGroup, MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Resources.Language.Global_Title) = MsgBoxResult.Yes Then
                  ' remove from the models
                  If _printConfiguration.OutputGroups.Contains(nodeTag) Then
                    _printConfiguration.OutputGroups.Remove(nodeTag)
                  End If
                  atSources.SelectedNode.Parent.Nodes.Remove(atSources.SelectedNode)
                End If
              Case False
                Select Case TypeOf nodeTag Is User
                  Case True
                    ' Gelöscht werden soll ein Anwender
                    If UserUsed(nodeTag) Then
                      MsgBox(My.Resources.Language.Msg_UserInUse, MsgBoxStyle.Information, My.Resources.Language.Global_Title)
                      Exit Sub
                    End If
                    If MsgBox(My.Resources.Language.Msg_DeleteUser, MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Resources.Language.Global_Title) = MsgBoxResult.Yes Then
                      ' remove from the models
                      If _printConfiguration.Users.Contains(nodeTag) Then
                        _printConfiguration.Users.Remove(nodeTag)
                      End If
                      atSources.SelectedNode.Parent.Nodes.Remove(atSources.SelectedNode)
                    End If
                  Case False
                    Select Case TypeOf nodeTag Is Group
                      Case True
                        ' Gelöscht werden soll eine Gruppe
                        If GroupUsed(nodeTag) Then
                          MsgBox(My.Resources.Language.Msg_GroupInUse, MsgBoxStyle.Information, My.Resources.Language.Global_Title)
                          Exit Sub
                        End If
                        If MsgBox(My.Resources.Language.Msg_DeleteGroup, MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Resources.Language.Global_Title) = MsgBoxResult.Yes Then
                          ' remove from the models
                          If _printConfiguration.Groups.Contains(nodeTag) Then
                            _printConfiguration.Groups.Remove(nodeTag)
                          End If
                          atSources.SelectedNode.Parent.Nodes.Remove(atSources.SelectedNode)
                        End If
                      Case False

                    End Select

                End Select
            End Select
        End Select
    End Select
  End Sub
  ''' <summary>
  ''' Is the InputFormat Used in the configuration
  ''' </summary>
  ''' <param name="inputFormat"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function InputFormatUsed(inputFormat As InputFormat) As Boolean
    ' search the input format on output groups
    If _printConfiguration.OutputGroups.Any(Function(outputGroup As OutputGroup) _
        outputGroup.Assignments.Where(Function(item As InputOutputFormat) _
            item.InputFormat Is inputFormat AndAlso Not item.OutputFormat Is Nothing).Count > 0) Then Return True
    ' Input format an den Gruppen suchen
    If _printConfiguration.Groups.Any(Function(group As Group) group.Assignments.Where( _
               Function(item As InputInputFormat) item.InputFormat Is inputFormat Or item.AlternativeInputFormat Is inputFormat).Count > 0) Then
      ' yes the affected inputfromat is used in a group
      Return True
    End If
    ' Reached only when no output-group assignment uses the format with an output format set, and
    ' no group assignment uses it as its input or alternative format. An output-group assignment
    ' that references it but has no output format does not count as a use.
    Return False
  End Function
  ''' <summary>
  ''' Is the OutputFormat Used in the configuration
  ''' </summary>
  ''' <param name="outputFormat"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function OutputFormatUsed(outputFormat As OutputFormat) As Boolean
    ' search the output format on output groups
    If _printConfiguration.OutputGroups.Any(Function(outputGroup As OutputGroup) _
        outputGroup.Assignments.Where(Function(item As InputOutputFormat) _
            item.OutputFormat Is outputFormat).Count > 0) Then Return True
    ' Reached only when no output-group assignment points at this output format.
    Return False
  End Function
  ''' <summary>
  ''' Is the OutputGroup Used in the configuration
  ''' </summary>
  ''' <param name="outputGroup"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function OutputGroupUsed(outputGroup As OutputGroup) As Boolean
    ' search the outputgroup on groups
    If _printConfiguration.Groups.Where(Function(item) item.StandardOutputGroup Is outputGroup).Count > 0 Then Return True
    ' Reached only when no group uses this output group as its StandardOutputGroup.
    Return False
  End Function
  ''' <summary>
  ''' Is the user Used in the configuration
  ''' </summary>
  ''' <param name="user"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function UserUsed(user As User) As Boolean
    ' Nothing references users in this check, so it always returns False and deleting a user is
    ' never refused.
    Return False
  End Function
  ''' <summary>
  ''' Is the group Used in the configuration
  ''' </summary>
  ''' <param name="group"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function GroupUsed(group As Group) As Boolean
    ' search the group on user
    If _printConfiguration.Users.Where(Function(item) item.Group Is group).Count > 0 Then Return True
    ' Reached only when no user is assigned to this group.
    Return False
  End Function

  ''' <summary>
  ''' Builds a unique default name by recursion. The base resource name is tried first, then "(1)",
  ''' "(2)" and so on are appended until no node matches. For example, if the base name and "base
  ''' (1)" both exist, the result is "base (2)".
  ''' </summary>
  Private Function GetNewInputFormatName(Optional number As Integer = 0) As String
    Dim newName As String = My.Resources.Language.NewInputFormat
    ' A number of 0 means the bare name, so the first suffix produced is " (1)".
    If number > 0 Then newName &= String.Format(" ({0})", number.ToString)
    ' Checks the input and the output format trees, matching the rename check that keeps format
    ' names unique across both lists.
    If NodeExists(nodeInputFormats, newName) OrElse _
      NodeExists(nodeOutputFormats, newName) Then
      Return GetNewInputFormatName(number + 1)
    End If
    Return newName
  End Function

  ''' <summary>
  ''' Same numbering scheme as GetNewInputFormatName, also checked against both format trees.
  ''' </summary>
  Private Function GetNewOutputFormatName(Optional number As Integer = 0) As String
    Dim newName As String = My.Resources.Language.NewOutputFormat
    If number > 0 Then newName &= String.Format(" ({0})", number.ToString)
    If NodeExists(nodeOutputFormats, newName) OrElse _
      NodeExists(nodeInputFormats, newName) Then
      Return GetNewOutputFormatName(number + 1)
    End If
    Return newName
  End Function

  ''' <summary>
  ''' Output group names only need to be unique among output groups.
  ''' </summary>
  Private Function GetNewOutputGroupName(Optional number As Integer = 0) As String
    Dim newName As String = My.Resources.Language.NewOutputGroup
    If number > 0 Then newName &= String.Format(" ({0})", number.ToString)
    If NodeExists(nodeOutputGroups, newName) Then
      Return GetNewOutputGroupName(number + 1)
    End If
    Return newName
  End Function

  ''' <summary>
  ''' User names only need to be unique among users.
  ''' </summary>
  Private Function GetNewUserName(Optional number As Integer = 0) As String
    Dim newName As String = My.Resources.Language.NewUserName
    If number > 0 Then newName &= String.Format(" ({0})", number.ToString)
    If NodeExists(nodeUsers, newName) Then
      Return GetNewUserName(number + 1)
    End If
    Return newName
  End Function

  ''' <summary>
  ''' Group names only need to be unique among groups.
  ''' </summary>
  Private Function GetNewGroupName(Optional number As Integer = 0) As String
    Dim newName As String = My.Resources.Language.NewGroupName
    If number > 0 Then newName &= String.Format(" ({0})", number.ToString)
    If NodeExists(nodeGroups, newName) Then
      Return GetNewGroupName(number + 1)
    End If
    ' Gefundenen Namen zurückgeben
    Return newName
  End Function

  ''' <summary>
  ''' True when any node below the given node, at any depth, has this text, compared
  ''' case-insensitively. Direct children are checked first, then each child is searched
  ''' recursively.
  ''' </summary>
  Private Function NodeExists(node As DevComponents.AdvTree.Node, nodeText As String) As Boolean
    If node.Nodes.Cast(Of Node)().Where(Function(n As Node) n.Text.Equals(nodeText, StringComparison.OrdinalIgnoreCase)).Count > 0 OrElse _
       (Not node Is Nothing AndAlso node.Nodes.Count > 0 AndAlso node.Nodes.Cast(Of Object)().Where(Function(subNode) NodeExists(subNode, nodeText)).Any) Then
      Return True
    End If
    Return False
  End Function

#End Region


#Region "TreeView"

  ''' <summary>
  ''' Clicking empty space in the tree clears the selection completely.
  ''' </summary>
  Private Sub atSources_Click(sender As Object, e As EventArgs) Handles atSources.Click
    If atSources.MouseOverNode Is Nothing Then
      atSources.SelectedNodes.Clear()
      atSources.SelectedNode = Nothing
    End If
  End Sub
  ''' <summary>
  ''' Shows the editor that matches the selected node's tag. All editors are hidden and detached
  ''' first, so at most one is visible and bound afterwards.
  ''' </summary>
  Private Sub atSources_SelectionChanged(sender As Object, e As EventArgs) Handles atSources.SelectionChanged
    PanelClear()
    If atSources.SelectedNode Is Nothing Then
      txtDescription.Text = ""
      Exit Sub
    End If
    If atSources.SelectedNode.Tag Is Nothing Then
      txtDescription.Text = ""
      Exit Sub
    End If
    ' Category headings are tagged with strings and have no editor, so only the description is
    ' cleared.
    If atSources.SelectedNode.Tag.GetType Is GetType(String) Then
      txtDescription.Text = ""
      Exit Sub
    End If
    ' Checks the model types in turn and stops at the first one that matches.
    Select Case TypeOf atSources.SelectedNode.Tag Is InputFormat
      Case True
        ShowInputFormatConfiguration(atSources.SelectedNode.Tag)
        Exit Sub
      Case False
    End Select
    Select Case TypeOf atSources.SelectedNode.Tag Is OutputFormat
      Case True
        ShowOutputFormatConfiguration(atSources.SelectedNode.Tag)
        Exit Sub
      Case False
    End Select
    Select Case TypeOf atSources.SelectedNode.Tag Is OutputGroup
      Case True
        ShowOutputGroupConfiguration(atSources.SelectedNode.Tag)
        Exit Sub
      Case False
    End Select
    Select Case TypeOf atSources.SelectedNode.Tag Is User
      Case True
        ShowUserConfiguration(atSources.SelectedNode.Tag)
        Exit Sub
      Case False
    End Select
    Select Case TypeOf atSources.SelectedNode.Tag Is Group
      Case True
        ShowGroupConfiguration(atSources.SelectedNode.Tag)
        Exit Sub
      Case False
    End Select
    ' A tag of any other type leaves every editor hidden and the description empty.
    PanelClear()
    txtDescription.Text = ""
  End Sub
  ''' <summary>
  ''' Filter der Daten per Textsuche
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub txtFilter_TextChanged(sender As Object, e As EventArgs) Handles txtFilter.TextChanged
    ' Each keystroke selects the first matching node. An empty filter leaves the current selection
    ' as it is.
    If txtFilter.Text.Length > 0 Then
      ' Searches the whole tree, including headings, so typing part of a heading's text can select
      ' that heading.
      Dim nodeToSearch = FindNodeByText(atSources.Nodes, txtFilter.Text)
      ' Sets the selection only when it would change, so typing more letters that still match the
      ' same node does not reload its editor.
      If Not nodeToSearch Is Nothing AndAlso Not atSources.SelectedNode Is nodeToSearch Then
        atSources.SelectedNode = nodeToSearch
      End If
    End If
  End Sub
  ''' <summary>
  ''' Knoten per Suchtext suchen
  ''' </summary>
  ''' <param name="nodes"></param>
  ''' <param name="searchText"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function FindNodeByText(nodes As DevComponents.AdvTree.NodeCollection, _
                        searchText As String) As DevComponents.AdvTree.Node

    ' Depth-first search. Each node is tested before its children and in collection order, so the
    ' first match in display order wins.
    For Each node As DevComponents.AdvTree.Node In nodes
      ' InStr with CompareMethod.Text ignores case, so "prn" matches "Printer".
      If (InStr(node.Text, searchText, CompareMethod.Text) > 0) Then
        Return node
      End If
      If (node.HasChildNodes) Then
        Dim foundNode = FindNodeByText(node.Nodes, searchText)
        If Not foundNode Is Nothing Then
          Return foundNode
        End If
      End If
    Next
    Return Nothing
  End Function
  ''' <summary>
  ''' Textbox reset
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub cmdClear_Click(sender As Object, e As EventArgs) Handles cmdClear.Click
    ' Clearing the filter leaves the current selection in place and puts the cursor back in the
    ' box.
    txtFilter.Text = ""
    txtFilter.Focus()
  End Sub
  ''' <summary>
  ''' Writes the title on the first line and the description below it, then formats the title in
  ''' bold and raised.
  ''' </summary>
  Private Sub SetDescription(title As String, description As String)
    txtDescription.Text = title & vbCrLf & description
    txtDescription.SelectionStart = 0
    txtDescription.SelectionLength = txtDescription.Text.Length
    ' Resets the whole text to regular first, so bold from an earlier, longer title does not spill
    ' into the new text.
    txtDescription.SelectionFont = New Font(txtDescription.Font, FontStyle.Regular)
    txtDescription.SelectionStart = 0
    txtDescription.SelectionLength = title.Length
    ' The selection now covers only the title, whose length is known, so only the first line
    ' becomes bold.
    txtDescription.SelectionFont = New Font(txtDescription.Font, FontStyle.Bold)
    ' Still applied to the title selection, so the title is raised by 5 pixels above the baseline.
    txtDescription.SelectionCharOffset = 5
    ' Collapses the selection at position 0 so nothing stays highlighted.
    txtDescription.SelectionLength = 0
  End Sub
  ''' <summary>
  ''' Tree leeren
  ''' </summary>
  Private Sub TreeClear()
    ' Clears only the children of the category headings. The headings and their tags set in
    ' AdminForm_Load stay in place.
    nodeInputFormats.Nodes.Clear()
    nodeOutputFormats.Nodes.Clear()
    nodeOutputGroups.Nodes.Clear()
    nodeUsers.Nodes.Clear()
    nodeGroups.Nodes.Clear()
  End Sub
  ''' <summary>
  ''' Tree füllen
  ''' </summary>
  ''' <param name="cls"></param>
  Private Sub TreeShow(cls As PrintConfiguration)
    ' Rebuilds the tree from the model. Each node's Tag is the model object itself, which is the
    ' only link the handlers use between tree and configuration.
    TreeClear()
    ' Nodes are added in list order, so the tree shows items in the order they are stored.
    For Each item In cls.InputFormats
      Dim nodeItem = New DevComponents.AdvTree.Node(item.Name)
      nodeItem.Tag = item
      nodeItem.Image = My.Resources.Resources.InputFormat_16x
      nodeInputFormats.Nodes.Add(nodeItem)
    Next
    For Each item In cls.OutputFormats
      Dim nodeItem = New DevComponents.AdvTree.Node(item.Name)
      nodeItem.Tag = item
      nodeItem.Image = My.Resources.Resources.Print_16x
      nodeOutputFormats.Nodes.Add(nodeItem)
    Next
    For Each item In cls.OutputGroups
      Dim nodeItem = New DevComponents.AdvTree.Node(item.Name)
      nodeItem.Tag = item
      nodeItem.Image = My.Resources.Resources.Print_16x
      nodeOutputGroups.Nodes.Add(nodeItem)
    Next
    For Each item In cls.Users
      Dim nodeItem = New DevComponents.AdvTree.Node(item.Name)
      nodeItem.Tag = item
      nodeItem.Image = My.Resources.Resources.User_16x
      nodeUsers.Nodes.Add(nodeItem)
    Next
    For Each item In cls.Groups
      Dim nodeItem = New DevComponents.AdvTree.Node(item.Name)
      nodeItem.Tag = item
      nodeItem.Image = My.Resources.Resources.Groups_16x
      nodeGroups.Nodes.Add(nodeItem)
    Next
  End Sub

  ''' <summary>
  ''' Hides and undocks all five editors before unbinding them, so a later Show call docks exactly
  ''' one editor to fill the panel.
  ''' </summary>
  Private Sub PanelClear()
    InputFormatConfiguration1.Visible = False
    InputFormatConfiguration1.Dock = DockStyle.None
    OutputFormatConfiguration1.Visible = False
    OutputFormatConfiguration1.Dock = DockStyle.None
    OutputGroupConfiguration1.Visible = False
    OutputGroupConfiguration1.Dock = DockStyle.None
    UserConfiguration1.Visible = False
    UserConfiguration1.Dock = DockStyle.None
    GroupConfiguration1.Visible = False
    GroupConfiguration1.Dock = DockStyle.None
    ' Unbinds every editor, so no hidden editor keeps a reference to an object from the previous
    ' selection or configuration.
    ClearInputFormatConfiguration()
    ClearOutputFormatConfiguration()
    ClearOutputGroupConfiguration()
    ClearUserConfiguration()
    ClearGroupConfiguration()
  End Sub

#Region "InputFormatConfiguration"

  Private Sub ClearInputFormatConfiguration()
    ' Also clears Site along with the object and disables the editor, so no edits reach it while
    ' it is hidden.
    InputFormatConfiguration1.Site = Nothing
    InputFormatConfiguration1.SelectedObject = Nothing
    InputFormatConfiguration1.Enabled = False
  End Sub
  ''' <summary>
  ''' Docks the editor to fill the panel, binds the item for editing and shows its name and
  ''' description above.
  ''' </summary>
  Private Sub ShowInputFormatConfiguration(item As InputFormat)
    ' controls
    InputFormatConfiguration1.Visible = True
    InputFormatConfiguration1.Dock = DockStyle.Fill
    ' grid
    InputFormatConfiguration1.SelectedObject = item
    InputFormatConfiguration1.Enabled = True
    SetDescription(item.Name, item.Description)
  End Sub
  ''' <summary>
  ''' Keeps input format names unique across both format lists. A clashing rename is reverted, and
  ''' an accepted one is copied to the node text and the description.
  ''' </summary>
  Private Sub InputFormatConfiguration1_PropertyValueChanged(s As Object, e As PropertyValueChangedEventArgs) _
    Handles InputFormatConfiguration1.PropertyValueChanged
    If Not atSources.SelectedNode Is Nothing Then
      ' Only a change to Name needs the uniqueness check; any other property just marks the
      ' configuration changed below.
      If e.ChangedItem.PropertyDescriptor.Name.ToLower = "Name".ToLower Then
        ' Check the new name of the input format
        Dim item = TryCast(atSources.SelectedNode.Tag, InputFormat)
        ' Counts other input formats with the same name, skipping the edited item itself, plus
        ' every output format with that name, case-insensitively. For example, renaming to "pdf"
        ' when an output format is named "PDF" gives a count of 1 and the rename is reverted.
        If _printConfiguration.InputFormats.Where(Function(f) f.Name.Equals(TryCast(e.ChangedItem.Value, String), StringComparison.OrdinalIgnoreCase) And Not f Is item).Count +
           _printConfiguration.OutputFormats.Where(Function(f) f.Name.Equals(TryCast(e.ChangedItem.Value, String), StringComparison.OrdinalIgnoreCase)).Count > 0 Then
          ' The input- or ouput-format name already exists
          MsgBox(My.Resources.Language.Msg_NameAllreadyExists, MsgBoxStyle.Information, My.Resources.Language.Global_Title)
          ' Writes the old value back through the property descriptor and refreshes the grid, so
          ' the object and the editor show the previous name again.
          e.ChangedItem.PropertyDescriptor.SetValue(InputFormatConfiguration1.SelectedObject, e.OldValue)
          InputFormatConfiguration1.Refresh()
        Else
          ' Change the node name
          atSources.SelectedNode.Text = e.ChangedItem.Value
          ' The node text is set from the new value, and the description is rebuilt from the
          ' object, which already holds the new name.
          SetDescription(item.Name, item.Description)
        End If
      End If
    End If
    ' Marks the configuration changed for every property edit, including a Name change that was
    ' just reverted.
    SaveEnabled = True
  End Sub
#End Region


#Region "OutputFormatConfiguration"

  Private Sub ClearOutputFormatConfiguration()
    OutputFormatConfiguration1.Site = Nothing
    OutputFormatConfiguration1.SelectedObject = Nothing
    OutputFormatConfiguration1.Enabled = False
  End Sub
  Private Sub ShowOutputFormatConfiguration(item As OutputFormat)
    ' controls
    OutputFormatConfiguration1.Visible = True
    OutputFormatConfiguration1.Dock = DockStyle.Fill
    ' grid
    OutputFormatConfiguration1.SelectedObject = item
    OutputFormatConfiguration1.Enabled = True
    SetDescription(item.Name, item.Description)
  End Sub
  ''' <summary>
  ''' Mirror of the input format rename check. Other output formats are counted without the edited
  ''' item, and every input format with the same name counts too.
  ''' </summary>
  Private Sub OutputFormatConfiguration1_PropertyValueChanged(s As Object, e As PropertyValueChangedEventArgs) _
    Handles OutputFormatConfiguration1.PropertyValueChanged
    If Not atSources.SelectedNode Is Nothing Then
      If e.ChangedItem.PropertyDescriptor.Name.ToLower = "Name".ToLower Then
        ' Check the new name of the output format
        Dim item = TryCast(atSources.SelectedNode.Tag, OutputFormat)
        ' For example, renaming an output format to a name that only it already has gives 0 + 0
        ' and is accepted.
        If _printConfiguration.OutputFormats.Where(Function(f) f.Name.Equals(TryCast(e.ChangedItem.Value, String), StringComparison.OrdinalIgnoreCase) And Not f Is item).Count + _
           _printConfiguration.InputFormats.Where(Function(f) f.Name.Equals(TryCast(e.ChangedItem.Value, String), StringComparison.OrdinalIgnoreCase)).Count > 0 Then
          ' The input- or ouput-format name already exists
          MsgBox(My.Resources.Language.Msg_NameAllreadyExists, MsgBoxStyle.Information, My.Resources.Language.Global_Title)
          ' Reverts the clashing name on the bound object and redraws the editor.
          e.ChangedItem.PropertyDescriptor.SetValue(OutputFormatConfiguration1.SelectedObject, e.OldValue)
          OutputFormatConfiguration1.Refresh()
        Else
          ' Change the node name
          atSources.SelectedNode.Text = e.ChangedItem.Value
          SetDescription(item.Name, item.Description)
        End If
      End If
    End If
  End Sub
  ''' <summary>
  ''' The output format editor reports changes through its own Changed event, and that event sets
  ''' the unsaved flag.
  ''' </summary>
  Private Sub OutputFormatConfiguration1_Changed(s As Object, e As EventArgs) Handles OutputFormatConfiguration1.Changed
    SaveEnabled = True
  End Sub

#End Region

#Region "OutputGroupConfiguration"

  Private Sub ClearOutputGroupConfiguration()
    OutputGroupConfiguration1.Site = Nothing
    OutputGroupConfiguration1.SelectedObject = Nothing
    OutputGroupConfiguration1.Enabled = False
  End Sub
  Private Sub ShowOutputGroupConfiguration(item As OutputGroup)
    ' controls
    OutputGroupConfiguration1.Visible = True
    OutputGroupConfiguration1.Dock = DockStyle.Fill
    ' grid
    OutputGroupConfiguration1.SelectedObject = item
    OutputGroupConfiguration1.Enabled = True
    SetDescription(item.Name, item.Description)
  End Sub
  ''' <summary>
  ''' Output group names are checked only against other output groups, case-insensitively, excluding
  ''' the group being edited.
  ''' </summary>
  Private Sub OutputGroupConfiguration1_PropertyValueChanged(s As Object, e As PropertyValueChangedEventArgs) _
    Handles OutputGroupConfiguration1.PropertyValueChanged
    If Not atSources.SelectedNode Is Nothing Then
      If e.ChangedItem.PropertyDescriptor.Name.ToLower = "Name".ToLower Then
        ' Check the new name of the output group
        Dim item = TryCast(atSources.SelectedNode.Tag, OutputGroup)
        ' A count greater than 0 means another group already uses the name, so the old value is
        ' restored.
        If _printConfiguration.OutputGroups.Where(Function(f) f.Name.Equals(TryCast(e.ChangedItem.Value, String), StringComparison.OrdinalIgnoreCase) And Not f Is item).Count > 0 Then
          ' The output group name already exists
          MsgBox(My.Resources.Language.Msg_NameAllreadyExists, MsgBoxStyle.Information, My.Resources.Language.Global_Title)
          e.ChangedItem.PropertyDescriptor.SetValue(OutputGroupConfiguration1.SelectedObject, e.OldValue)
          OutputGroupConfiguration1.Refresh()
        Else
          ' Change the node name
          atSources.SelectedNode.Text = e.ChangedItem.Value
          SetDescription(item.Name, item.Description)
        End If
      End If
    End If
  End Sub
  ''' <summary>
  ''' Output group edits mark the configuration changed through the control's Changed event.
  ''' </summary>
  Private Sub OutputGroupConfiguration1_Changed(s As Object, e As EventArgs) Handles OutputGroupConfiguration1.Changed
    SaveEnabled = True
  End Sub

#End Region

#Region "UserConfiguration"

  Private Sub ClearUserConfiguration()
    UserConfiguration1.Site = Nothing
    UserConfiguration1.SelectedObject = Nothing
    UserConfiguration1.Enabled = False
  End Sub
  Private Sub ShowUserConfiguration(item As User)
    'controls
    UserConfiguration1.Visible = True
    UserConfiguration1.Dock = DockStyle.Fill
    ' grid
    UserConfiguration1.SelectedObject = item
    UserConfiguration1.Enabled = True
    SetDescription(item.Name, item.Description)
  End Sub
  ''' <summary>
  ''' User names are checked only against other users, case-insensitively, excluding the user being
  ''' edited.
  ''' </summary>
  Private Sub UserConfiguration1_PropertyValueChanged(s As Object, e As PropertyValueChangedEventArgs) _
    Handles UserConfiguration1.PropertyValueChanged
    If Not atSources.SelectedNode Is Nothing Then
      If e.ChangedItem.PropertyDescriptor.Name.ToLower = "Name".ToLower Then
        ' Check the new name of the user
        Dim item = TryCast(atSources.SelectedNode.Tag, User)
        ' A count greater than 0 means another user already has that name, so the old value is
        ' restored.
        If _printConfiguration.Users.Where(Function(f) f.Name.Equals(TryCast(e.ChangedItem.Value, String), StringComparison.OrdinalIgnoreCase) And Not f Is item).Count > 0 Then
          ' The user name already exists
          MsgBox(My.Resources.Language.Msg_NameAllreadyExists, MsgBoxStyle.Information, My.Resources.Language.Global_Title)
          e.ChangedItem.PropertyDescriptor.SetValue(UserConfiguration1.SelectedObject, e.OldValue)
          UserConfiguration1.Refresh()
        Else
          ' Change the node name
          atSources.SelectedNode.Text = e.ChangedItem.Value
          SetDescription(item.Name, item.Description)
        End If
      End If
    End If
  End Sub
  ''' <summary>
  ''' User edits mark the configuration changed through the control's Changed event.
  ''' </summary>
  Private Sub UserConfiguration1_Changed(s As Object, e As EventArgs) Handles UserConfiguration1.Changed
    SaveEnabled = True
  End Sub

#End Region

#Region "GroupConfiguration"

  Private Sub ClearGroupConfiguration()
    GroupConfiguration1.Site = Nothing
    GroupConfiguration1.SelectedObject = Nothing
    GroupConfiguration1.Enabled = False
  End Sub
  Private Sub ShowGroupConfiguration(item As Group)
    '  controls
    GroupConfiguration1.Visible = True
    GroupConfiguration1.Dock = DockStyle.Fill
    ' grid
    GroupConfiguration1.SelectedObject = item
    GroupConfiguration1.Enabled = True
    SetDescription(item.Name, item.Description)
  End Sub
  ''' <summary>
  ''' Group names are checked only against other groups, case-insensitively, excluding the group
  ''' being edited.
  ''' </summary>
  Private Sub GroupConfiguration1_PropertyValueChanged(s As Object, e As PropertyValueChangedEventArgs) _
    Handles GroupConfiguration1.PropertyValueChanged
    If Not atSources.SelectedNode Is Nothing Then
      If e.ChangedItem.PropertyDescriptor.Name.ToLower = "Name".ToLower Then
        ' Check the new name of the group
        Dim item = TryCast(atSources.SelectedNode.Tag, Group)
        ' A count greater than 0 means another group already has that name, so the old value is
        ' restored.
        If _printConfiguration.Groups.Where(Function(f) f.Name.Equals(TryCast(e.ChangedItem.Value, String), StringComparison.OrdinalIgnoreCase) And Not f Is item).Count > 0 Then
          ' The group name already exists
          MsgBox(My.Resources.Language.Msg_NameAllreadyExists, MsgBoxStyle.Information, My.Resources.Language.Global_Title)
          e.ChangedItem.PropertyDescriptor.SetValue(GroupConfiguration1.SelectedObject, e.OldValue)
          GroupConfiguration1.Refresh()
        Else
          ' Change the node name
          atSources.SelectedNode.Text = e.ChangedItem.Value
          SetDescription(item.Name, item.Description)
        End If
      End If
    End If
  End Sub
  ''' <summary>
  ''' Group edits mark the configuration changed through the control's Changed event.
  ''' </summary>
  Private Sub GroupConfiguration1_Changed(s As Object, e As EventArgs) Handles GroupConfiguration1.Changed
    SaveEnabled = True
  End Sub

#End Region


#End Region

#Region "Save/Load"

  ''' <summary>
  ''' Loads into a fresh object and replaces the current configuration and tree only when loading
  ''' succeeds. On failure the configuration being edited stays as it was.
  ''' </summary>
  Private Sub LoadPrintConfiguration(file As String)
    Dim configuration As New PrintConfiguration
    ' A full path is stored, which is the path the title shows and the open handler compares to
    ' detect an already loaded file.
    file = Path.GetFullPath(file)
    ' The title and the tree change only after a successful load, so a failed load leaves them
    ' unchanged.
    If configuration.Load(file) Then
      Me.Text = String.Format(My.Resources.Language.AdminForm_Title, file)
      _printConfiguration = configuration
      TreeShow(_printConfiguration)
    End If
  End Sub
  ''' <summary>
  ''' Speichern der Dokumentenliste
  ''' </summary>
  ''' <param name="saveAs">Speichern unter...</param>
  Private Function SavePrintConfiguration(saveAs As Boolean, Optional withSaveQuery As Boolean = False) As Save
    ' Returns Cancel when the user aborts or saving fails. Every other outcome counts as success,
    ' because callers only compare the result with Save.Cancel.
    Dim file As String
    ' Without unsaved changes and without Save As, nothing is written.
    If SaveEnabled OrElse saveAs Then
      ' With the prompt, a No answer discards the changes by clearing the flag, and a Cancel
      ' answer stops the calling action.
      If withSaveQuery Then
        Select Case MsgBox(My.Resources.Language.AdminForm_PrintConfigurationSave_Save, MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question)
          Case MsgBoxResult.Yes ' save it! 
            ' continue!
          Case MsgBoxResult.Cancel
            Return Save.Cancel
          Case MsgBoxResult.No ' dont save it!
            SaveEnabled = False
            Return Save.Ok
        End Select
      End If
      ' Ends any edit still open in the visible output group or group editor, so its value reaches
      ' the object before the required-field check reads it.
      If OutputGroupConfiguration1.Visible Then OutputGroupConfiguration1.EndEdit()
      If GroupConfiguration1.Visible Then GroupConfiguration1.EndEdit()
      ' A missing required value stops the save. CheckItemsToSave has already selected the
      ' offending node and shown a message.
      If Not CheckItemsToSave() Then Return Save.Cancel
      Dim dlgFile As New SaveFileDialog
      ' The dialog is needed for Save As, and for a configuration that has never been saved and so
      ' has no file yet.
      If saveAs OrElse String.IsNullOrEmpty(_printConfiguration.File) Then
        With dlgFile
          .DefaultExt = "prtcfg"
          .Filter = My.Resources.Language.Global_Filter_PrtCfgFilter
          ' alle anzuzeigenden Dokumente bestimmen
          If Not String.IsNullOrEmpty(_printConfiguration.File) Then
            ' Pre-fills the dialog with the current file name and folder. A new configuration
            ' starts in the last used folder instead.
            .FileName = Path.GetFileName(_printConfiguration.File)
            .InitialDirectory = Path.GetDirectoryName(_printConfiguration.File)
          Else
            .InitialDirectory = _lastPath
          End If
          ' Closing the dialog without OK cancels the save and leaves the unsaved flag set.
          If .ShowDialog() <> DialogResult.OK Then
            Return Save.Cancel
          End If
          file = .FileName
          _lastPath = Path.GetDirectoryName(.FileName)
        End With
      Else
        file = _printConfiguration.File
      End If
      ' The title and the flag change only after a successful write. A failed write returns Cancel
      ' and keeps the changes marked.
      If _printConfiguration.Save(file) Then
        ' Anpassen des Dokumentnamens in der Taskleiste
        Me.Text = String.Format(My.Resources.Language.AdminForm_Title, file)
        ' Runs after the title has been reset, so the new title never carries the "*" marker.
        SaveEnabled = False
        ' Returns -1, which is neither Ok nor Cancel, so callers treat it as a completed save.
        Return CType(-1, Save)
      Else
        Return Save.Cancel
      End If
    Else
      ' Nothing to save. The same -1 result lets the calling action go ahead.
      Return CType(-1, Save)
    End If
  End Function

  ''' <summary>
  ''' Checks every model node before saving. Each readable property marked with RequiredAttribute
  ''' must be neither Nothing nor empty text, and must differ from the attribute's Value when one is
  ''' set. The first failure selects and reveals its node, shows a message and returns False.
  ''' </summary>
  Private Function CheckItemsToSave() As Boolean
    ' ListOfNodes returns only nodes tagged with model objects, so Tag is never Nothing inside
    ' this loop.
    For Each node As DevComponents.AdvTree.Node In ListOfNodes()
      Dim nodeTag = node.Tag
      Dim classType = nodeTag.GetType
      For Each PropertyInfo As Reflection.PropertyInfo In classType.GetProperties()
        If PropertyInfo.CanRead Then
          Dim valueOk = True
          ' Properties without the attribute are never checked.
          If PropertyInfo.GetCustomAttributes(GetType(QuateTor.Print.RequiredAttribute), False).Count > 0 Then
            ' only if a [required] attribut exist
            Dim v = PropertyInfo.GetValue(nodeTag, Nothing)
            ' ToString is tested, so a non-string value whose text is empty also fails. For
            ' example, a Name of "" on a new item stops the save.
            If v Is Nothing OrElse v.ToString.Length = 0 Then
              valueOk = False
            Else
              ' Any error while reading the attribute's Value or comparing it is ignored, and the
              ' value is then treated as valid.
              Try
                ' The attribute's Value is a forbidden value: a property still equal to it counts
                ' as not filled in.
                Dim notEqual = TryCast(PropertyInfo.GetCustomAttributes(GetType(RequiredAttribute), False)(0), RequiredAttribute).Value
                If Not notEqual Is Nothing AndAlso v = notEqual Then valueOk = False
              Catch ex As Exception
                ' notEqual-attribut exist - nothing to do
              End Try
            End If
          End If
          ' Selecting the node also raises the selection change that shows its editor, so the user
          ' lands on the item that needs input.
          If Not valueOk Then
            ' Wert ist null
            ' Focus on node below cursour
            atSources.SelectedNode = node
            atSources.SelectedNode.EnsureVisible()
            MsgBox(My.Resources.Language.Msg_RequiredInput, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Resources.Language.Global_Title)
            ' Stops at the first failing property, so only one problem is reported per save
            ' attempt.
            Return False
          End If
        End If
      Next
    Next
    Return True
  End Function

  ''' <summary>
  ''' Collects every node tagged with a model object. Headings, whose tags are strings, and untagged
  ''' nodes are searched recursively but never added themselves.
  ''' </summary>
  Private Function ListOfNodes(Optional node As DevComponents.AdvTree.Node = Nothing) As List(Of DevComponents.AdvTree.Node)
    Dim resultNodes As New List(Of DevComponents.AdvTree.Node)
    Dim nodes As DevComponents.AdvTree.NodeCollection
    ' A call without an argument starts at the tree's root nodes.
    If node Is Nothing Then
      nodes = atSources.Nodes
    Else
      nodes = node.Nodes
    End If
    If Not nodes Is Nothing Then
      For Each subNode As DevComponents.AdvTree.Node In nodes
        ' Only heading-like nodes are descended into. Children of model-object nodes are never
        ' visited.
        If subNode.Tag Is Nothing OrElse TypeOf (subNode.Tag) Is String Then
          Dim subListOfNodes = ListOfNodes(subNode)
          If subListOfNodes.Count > 0 Then
            resultNodes.AddRange(subListOfNodes)
          End If
        Else
          ' The model node itself is added and the search does not go below it.
          resultNodes.Add(subNode)
        End If
      Next
    End If
    Return resultNodes
  End Function
  ''' <summary>
  ''' Neue Dokumentenliste anlegen
  ''' </summary>
  Private Sub NewPrintConfiguration()
    ' Discards the current configuration only when there are no unsaved changes, or when the save
    ' prompt is not cancelled.
    If SaveEnabled = False OrElse SavePrintConfiguration(False, True) <> Save.Cancel Then
      TreeClear()
      ' Liste erzeugen
      _printConfiguration = New PrintConfiguration
      ' The title shows the resource text for a new configuration until the first save gives it a
      ' file name.
      Text = String.Format(My.Resources.Language.AdminForm_Title, My.Resources.Language.AdminForm_NewPrintConfiguration)
    End If
  End Sub

#End Region

  ''' <summary>
  ''' Result of SavePrintConfiguration. Callers check only for Cancel, and the value -1 is also
  ''' returned to mean a save that went through or was not needed.
  ''' </summary>
  Private Enum Save
    Ok
    Cancel
  End Enum

End Class
