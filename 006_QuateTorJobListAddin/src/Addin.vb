' Registers the add-in's menu commands with the PDM client and handles them when picked.
' GetAddInInfo hooks satellite-assembly resolution, sets the culture and adds three commands.
' OnCmd first syncs the global config path between the vault dictionary and JobListSettings. If no
' global config is found, it offers to start the admin program or to pick the config file. Command
' 1130 shows the options window, collects the selected files through EpdmLib and References, and
' writes the rows to JobList_Files. Commands 1140 and 1150 start the GUI and admin executables,
' which CheckPathToGui and CheckPathToAdmin locate.
Imports System.Runtime.InteropServices
Imports System.Windows
Imports QuateTor.JobList.Lib
Imports EPDM.Interop.epdm

''' <summary>
''' The fixed Guid and ProgId identify this class to COM, so changing either makes the registered
''' add-in a different class.
''' </summary>
<ComVisible(True)>
<Guid("D17F3ED3-15D5-4C9B-B4C0-D9F9B92AAD98")>
<ProgId("QuateTor.JobList.Addin")>
Public Class Addin
    Implements IEdmAddIn5

    ''' <summary>
    ''' Replaced on each Add file command with a new EpdmLib that holds the vault, the chosen
    ''' options, the empty file table and the datasource; References reads its table layout and
    ''' ConsolidateFiles.
    ''' </summary>
    Private _epdmLib As EpdmLib

    Private Sub GetAddInInfo(ByRef poInfo As EdmAddInInfo, ByVal poVault As IEdmVault5, ByVal poCmdMgr As IEdmCmdMgr5) Implements IEdmAddIn5.GetAddInInfo
        ' Registered first, before any resource string is read, so OnAssemblyResolve can serve the
        ' satellite resources of the user's culture.
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf OnAssemblyResolve
        poInfo.mbsAddInName = "QuateTor.JobList.Addin"
        poInfo.mbsCompany = "Contoso Software Ltd."
        poInfo.mbsDescription = My.Resources.Language.Addin_Description
        poInfo.mlAddInVersion = 13050
        poInfo.mlRequiredVersionMajor = 6
        poInfo.mlRequiredVersionMinor = 5

        Try
            ' SetLanguage runs before AddCmd so the menu texts come from the resources of the
            ' configured culture; an invalid culture name throws and is shown by the Catch below.
            Call SetLanguage()
            ' The IDs 1130, 1140 and 1150 are the values OnCmd matches against mlCmdID, so an ID
            ' changed here must also be changed there.
            Call poCmdMgr.AddCmd(1130, My.Resources.Language.Addin_Command_AddFile, 0, "", "", -1, 0)
            Call poCmdMgr.AddCmd(1140, My.Resources.Language.Addin_Command_Edit, 0, "", "", -1, 0)
            Call poCmdMgr.AddCmd(1150, My.Resources.Language.Addin_Command_Administration, 512, "", "", -1, 0)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        If Not poVault.IsLoggedIn Then
            Try
                Call poVault.LoginAuto(poVault.Name, 0)
            Catch ex As Exception
                'Nur um Sicherstellen, dass ein Fehler beim Tresor einloggen die Addin initialisierung nicht abbricht
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Every exception inside is caught at the end and shown in a message box, so none reaches the
    ''' PDM client. The config checks before the Select on meCmdType run for all three commands.
    ''' </summary>
    Public Sub OnCmd(ByRef poCmd As EdmCmd, ByRef ppoData() As EdmCmdData) Implements IEdmAddIn5.OnCmd
        Try
            Dim vault = CType(poCmd.mpoVault, EdmVault5)
            Dim vaultName = CType(vault, IEdmVault7).Name

            Dim liIndex As Short
            Dim pathToProgram As String = ""
            Dim newPath As String = ""

            ' Settings are reloaded, then the path stored in the vault dictionary under
            ' JobListGlobalConfigPath is copied into the local settings and saved. The vault's
            ' value therefore replaces the local one on every command, and a missing entry becomes
            ' an empty path.
            JobListSettings.ReloadConfig()
            Dim vaultDictionary As IEdmDictionary5 = poCmd.mpoVault.GetDictionary("QuateTor.JobList", True)
            vaultDictionary.StringGetAt("JobListGlobalConfigPath", pathToProgram)
            If pathToProgram Is Nothing Then pathToProgram = ""
            JobListSettings.PathToConfig = pathToProgram
            JobListSettings.Save()

            ' The user must first supply the program folder; CheckPathToAdmin with an empty path
            ' tries the saved PathToProgram and otherwise shows a file dialog. An empty answer
            ' cancels the command.
            If Not JobListSettings.GlobalConfigExists(Nothing) Then
                newPath = CheckPathToAdmin("")
                If String.IsNullOrEmpty(newPath) Then
                    Exit Sub
                End If
                If JobListSettings.PathToProgram <> newPath Then
                    JobListSettings.PathToProgram = newPath
                    JobListSettings.Save()
                End If
                Dim buttonResult = MsgBox("Globale Konfiguration (Datenbank, Lizenz) nicht gefunden." &
                                          vbNewLine &
                                          "Soll der JobList Administrator gestartet werden oder den Speicherort der globalen Konfigurationsdatei ausgewählt werden." &
                                          vbNewLine &
                                          "Ja: JobList Administrator starten" &
                                          "  -  " &
                                          "Nein: Speicherort auswählen.",
                                          MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question,
                                          My.Resources.Language.Title)
                ' Yes starts the admin program and waits, No lets the user pick the config file,
                ' and Cancel ends the command. Any other answer falls through to storing
                ' PathToConfig below.
                Select Case buttonResult
                    Case MsgBoxResult.Yes
                        If String.IsNullOrEmpty(newPath) OrElse Not (IO.File.Exists(IO.Path.Combine(newPath, "QuateTor.JobList.Gui.exe"))) Then
                            Dim configPath As String = JobListSettings.PathToProgram
                            If Not String.IsNullOrEmpty(configPath) Then
                                If (IO.File.Exists(IO.Path.Combine(newPath, "QuateTor.JobList.Gui.exe"))) Then
                                    newPath = configPath
                                End If
                            End If
                        End If
                        Dim exeAdminPath As String = IO.Path.Combine(newPath, "QuateTor.JobList.Admin.exe")
                        Dim arguments As String = "/Vault " & vaultName
                        ' WaitForExit blocks until the admin program closes, so the reload below
                        ' sees any config written meanwhile. If the config is still missing, the
                        ' command ends.
                        Dim adminProcess = Process.Start(exeAdminPath, arguments)
                        adminProcess.WaitForExit()
                        JobListSettings.ReloadConfig()

                        If Not JobListSettings.GlobalConfigExists(Nothing) Then
                            Exit Sub
                        End If

                    Case MsgBoxResult.No
                        ' SelectFileFolder returns the picked file's folder. PathToConfig is
                        ' replaced and saved only when GlobalConfigExists accepts that folder; a
                        ' cancelled dialog keeps the current value.
                        Dim path As String = SelectFileFolder(My.Resources.Language.FileDialogConfig_Title, My.Resources.Language.FileDialogConfig_Filter, newPath)
                        If path <> "" Then

                            If Not JobListSettings.GlobalConfigExists(path) Then Exit Sub

                            JobListSettings.PathToConfig = path
                            JobListSettings.Save()

                        End If
                    Case MsgBoxResult.Cancel
                        Exit Sub
                End Select

                ' Writes the current config path back into the vault dictionary, the same entry
                ' OnCmd reads at its start.
                vaultDictionary.StringSetAt("JobListGlobalConfigPath", JobListSettings.PathToConfig)
            End If

            ' From here on, pathToProgram holds the program folder from the global settings, not
            ' the config path read earlier into the same variable.
            pathToProgram = JobListSettings.GlobalSettings.PathToProgram

            ' Set again after the settings reload so the resource strings below use the user's
            ' language.
            Call SetLanguage()
            Select Case poCmd.meCmdType
                Case EdmCmdType.EdmCmd_Menu
                    Select Case poCmd.mlCmdID
                        Case 1130
                            ' The GUI folder is required for Add file too, because the JobList
                            ' program may be started at the end through the options.
                            Dim pathFromLoc = CheckPathToGui(pathToProgram)
                            If String.IsNullOrEmpty(pathFromLoc) Then
                                Exit Sub
                            End If

                            ' Each of the three failure results ends the command with one message;
                            ' any other result carries on.
                            Select Case JobListSettings.Initialize()
                                Case JobListSettings.InitializeEnum.ErrorDbAccess,
                                 JobListSettings.InitializeEnum.ErrorLicense,
                                 JobListSettings.InitializeEnum.MissingConfig

                                    MsgBox(My.Resources.Language.Database_ConnectionError & vbNewLine & My.Resources.Language.Error_AskAdmin, MsgBoxStyle.Critical, My.Resources.Language.Title)
                                    Exit Sub
                            End Select

                            Dim datasource = JobListSettings.Datasource
                            Dim extensionList = GetExtensions()

                            ' With the null-conditional operator, a vault that is not an
                            ' IEdmUserMgr5 yields a Nothing user name instead of an exception.
                            Dim loggedInUser = TryCast(vault, IEdmUserMgr5)?.GetLoggedInUser.Name
                            Dim options = New AddOptions(extensionList, pathFromLoc, loggedInUser)
                            For liIndex = 0 To UBound(ppoData)
                                ' Nächst beste Lösung anstatt Select Extension. (Name übergabe als Parameter nicht vorhanden)
                                Dim extension As String = IO.Path.GetExtension(ppoData(liIndex).mbsStrData1).Replace(".", String.Empty)
                                ' Pre-ticks the selected files' extensions in the options window.
                                ' For example, Bracket.sldprt gives .sldprt, then sldprt, then
                                ' SLDPRT, which MainWindow compares in upper case.
                                options.SelectedExtensions.Add(extension.ToUpper)
                            Next

                            If Not ShowAddWindow(options, poCmd.mlParentWnd) Then
                                Exit Sub
                            End If
                            JobListUserSettings.OpenJobList = options.OpenJobList
                            JobListUserSettings.Version = CInt(options.LastVersion)
                            JobListUserSettings.TopOnly = CInt(options.TopOnly)
                            JobListUserSettings.ConsolidateFiles = options.ConsolidateFiles
                            JobListUserSettings.Save()

                            ' Shown modelessly with Show, so this method goes on collecting while
                            ' it is visible; it is closed after the database write.
                            Dim progressDlg = ShowProgressWindow(poCmd.mlParentWnd)

                            ' The query returns no rows, so this table only gives EpdmLib the
                            ' column layout of JobList_Files.
                            Dim emptyFileTable = GetEmptyFileTable(datasource, "JobList_Files")
                            _epdmLib = New EpdmLib(vault, options, emptyFileTable, datasource)
                            Dim refs As New References(_epdmLib)

                            ' Each selection is handled on its own: a failure on one file is shown
                            ' and the loop continues with the next.
                            For liIndex = 0 To UBound(ppoData)
                                Try
                                    Dim oFolder = CType(vault, IEdmVault7).GetObject(EdmObjectType.EdmObject_Folder, ppoData(liIndex).mlObjectID3)
                                    Dim filepath As String = IO.Path.Combine(CType(oFolder, IEdmFolder5).LocalPath, ppoData(liIndex).mbsStrData1)
                                    ' A zero mlObjectID1 is treated as a folder selection; it gets
                                    ' a message and is skipped.
                                    If ppoData(liIndex).mlObjectID1 = 0 Then
                                        MsgBox(My.Resources.Language.Msg_DirectorySelectionNotSup)
                                        Continue For
                                    End If
                                    refs.AddDocumentWithReferences(filepath)
                                Catch ex As Exception
                                    MsgBox(ex.ToString)
                                End Try
                            Next

                            ' All collected documents are written in one call after the loop, so
                            ' nothing reaches the database until every selection has been visited.
                            CreateDbEntries(datasource, refs)
                            progressDlg.Close()
                            progressDlg = Nothing

                            If Not options.OpenJobList Then Exit Sub

                            options.RunJobListExe()

                        Case 1140
                            Dim pathFromLoc = CheckPathToGui(pathToProgram)
                            If String.IsNullOrEmpty(pathFromLoc) Then
                                Exit Sub
                            End If
                            Dim exeJobListPath As String = IO.Path.Combine(pathFromLoc, "QuateTor.JobList.Gui.exe")
                            Dim loggedInUser = TryCast(vault, IEdmUserMgr5)?.GetLoggedInUser.Name
                            ' The user name is wrapped in quotes so that a name with spaces stays
                            ' a single argument.
                            Process.Start(exeJobListPath, ControlChars.Quote & loggedInUser & ControlChars.Quote)
                        Case 1150

                            Dim pathFromLoc = CheckPathToAdmin(pathToProgram)
                            If Not String.IsNullOrEmpty(pathFromLoc) Then
                                Dim exeAdminPath As String = IO.Path.Combine(pathFromLoc, "QuateTor.JobList.Admin.exe")
                                Dim arguments As String = "/Vault " & vaultName
                                ' Unlike the missing-config path in OnCmd, this start does not
                                ' wait for the admin program to exit.
                                Process.Start(exeAdminPath, arguments)
                            End If
                    End Select

            End Select
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The WPF file dialog of the config file and the programs, in a method of its own so that
    ''' the commands run where WPF is missing. Returns the picked file's folder, or "" when the
    ''' dialog is cancelled.
    ''' </summary>
    Private Function SelectFileFolder(title As String, filter As String, initialDirectory As String) As String
        Dim fileDialog As New Microsoft.Win32.OpenFileDialog()
        fileDialog.Title = title
        fileDialog.Filter = filter
        fileDialog.ShowReadOnly = False
        fileDialog.ValidateNames = True
        ' CheckFileExists lets the dialog confirm only an existing file, whose folder is then
        ' returned.
        fileDialog.CheckFileExists = True
        If Not String.IsNullOrEmpty(initialDirectory) Then
            fileDialog.InitialDirectory = initialDirectory
        End If

        ' GetValueOrDefault turns a Nothing result into False, so only a confirmed choice yields a
        ' folder.
        If fileDialog.ShowDialog().GetValueOrDefault() Then
            Return IO.Path.GetDirectoryName(fileDialog.FileName)
        End If
        Return ""
    End Function

    ''' <summary>
    ''' The WPF windows of Add file, in methods of their own so that OnCmd runs where WPF is
    ''' missing: the options window (its DialogResult) and the progress window (shown).
    ''' </summary>
    Private Function ShowAddWindow(options As AddOptions, parentWnd As Integer) As Boolean?
        Dim addWindow = New MainWindow(options)
        ' The helper makes the PDM client window given by parentWnd the owner of the WPF window,
        ' so the dialog stays above it.
        Dim interopHelper As New Interop.WindowInteropHelper(addWindow) With {.Owner = CType(parentWnd, IntPtr)}
        addWindow.ShowDialog()
        Return addWindow.DialogResult
    End Function

    Private Function ShowProgressWindow(parentWnd As Integer) As Object
        Dim progressDlg = New ProgressWindow()
        Dim progressInteropHelper As New Interop.WindowInteropHelper(progressDlg) With {.Owner = CType(parentWnd, IntPtr)}
        progressDlg.Show()
        Return progressDlg
    End Function

    ''' <summary>
    ''' Returns the folder holding QuateTor.JobList.Gui.exe. It uses the given folder if the exe is
    ''' there, else the saved PathToProgram if the exe is there. Otherwise it asks with a file
    ''' dialog opened at the given folder and returns an empty string when that dialog is cancelled.
    ''' </summary>
    Private Function CheckPathToGui(pathToProgram As String) As String

        If String.IsNullOrEmpty(pathToProgram) OrElse Not (IO.File.Exists(IO.Path.Combine(pathToProgram, "QuateTor.JobList.Gui.exe"))) Then
            Dim configPath As String = JobListSettings.PathToProgram
            If Not String.IsNullOrEmpty(configPath) Then
                If (IO.File.Exists(IO.Path.Combine(configPath, "QuateTor.JobList.Gui.exe"))) Then
                    pathToProgram = configPath
                End If
            End If
        End If

        'Prüfen ob eine gültige .exe für JobList im Vaultlocal Ordner liegt 
        If String.IsNullOrEmpty(pathToProgram) OrElse Not (IO.File.Exists(IO.Path.Combine(pathToProgram, "QuateTor.JobList.Gui.exe"))) Then
            Return SelectFileFolder(My.Resources.Language.FileDialogGui_Title, My.Resources.Language.FileDialogGui_Filter, pathToProgram)
        Else
            Return pathToProgram
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Same lookup as CheckPathToGui but for QuateTor.JobList.Admin.exe. Called with an empty path,
    ''' it goes straight to the saved PathToProgram and then the dialog.
    ''' </summary>
    Private Function CheckPathToAdmin(pathToProgram As String) As String
        'Prüfen ob eine gültige .exe für JobList im Vaultlocal Ordner liegt 
        If String.IsNullOrEmpty(pathToProgram) OrElse Not (IO.File.Exists(IO.Path.Combine(pathToProgram, "QuateTor.JobList.Admin.exe"))) Then
            Dim configPath As String = JobListSettings.PathToProgram
            If Not String.IsNullOrEmpty(configPath) Then
                If (IO.File.Exists(IO.Path.Combine(configPath, "QuateTor.JobList.Admin.exe"))) Then
                    pathToProgram = configPath
                End If
            End If
        End If

        'Prüfen ob eine gültige .exe für JobList im Vaultlocal Ordner liegt 
        If String.IsNullOrEmpty(pathToProgram) OrElse Not (IO.File.Exists(IO.Path.Combine(pathToProgram, "QuateTor.JobList.Admin.exe"))) Then
            Return SelectFileFolder(My.Resources.Language.FileDialogAdmin_Title, My.Resources.Language.FileDialogAdmin_Filter, pathToProgram)
        Else
            Return pathToProgram
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Sets both the UI culture (resource lookup) and the formatting culture of the calling thread
    ''' from the user setting, falling back to de-DE when the setting is empty.
    ''' </summary>
    Private Sub SetLanguage()
        ' Sprachbeschreibung muss zwingend das Kürzel (lowcase) und die Länderkennung (upcase) enthalten (z.B. de-DE)
        Dim language As Globalization.CultureInfo
        If JobListUserSettings.Language.Length > 0 Then

            language = New Globalization.CultureInfo(JobListUserSettings.Language)
        Else
            language = New Globalization.CultureInfo("de-DE")
        End If

        System.Threading.Thread.CurrentThread.CurrentUICulture = language
        System.Threading.Thread.CurrentThread.CurrentCulture = language

    End Sub


    Private Function GetExtensions() As IEnumerable(Of String)
        Return JobList.ConnectiontypeNames
    End Function

    Private Function GetEmptyFileTable(datasource As DataSourceJobList, tableName As String) As DataTable
        ' The condition 1 = 0 matches no row, so Read returns only the columns of JobList_Files;
        ' the Clear makes sure the table starts without rows.
        Dim fileTable As DataTable = datasource.Read("select * from JobList_Files where 1 = 0", True)
        fileTable.Rows.Clear()

        Return fileTable
    End Function

    Private Sub CreateDbEntries(dataSource As DataSourceJobList, refs As References)
        ' GUID is the only key field passed to Write for the JobList_Files rows.
        Dim keyFields As List(Of String) = New List(Of String) From {"GUID"}
        dataSource.Write(refs.JobFileList, "JobList_Files", keyFields, True)
    End Sub

    ''' <summary>
    ''' Handles only requests for this assembly's .resources satellite. For a culture such as fr-CH,
    ''' it takes the first two letters and loads name.resources.fr.dll from this assembly's folder.
    ''' For any other request, a missing file or a load error, it returns Nothing, so the normal
    ''' lookup outcome stands.
    ''' </summary>
    Private Function OnAssemblyResolve(sender As Object, args As ResolveEventArgs) As Reflection.Assembly

        'This is done to enable useage in other cultures than default.
        Dim requestActive As Reflection.Assembly = Nothing

        Dim testAssembly = New Reflection.AssemblyName(args.Name)
        Dim curAssembly = Reflection.Assembly.GetExecutingAssembly()

        Dim resFilename As String = curAssembly.GetName().Name & ".resources"

        If testAssembly.Name.Equals(resFilename) Then

            Dim testCulInfo As String = testAssembly.CultureInfo.Name.Substring(0, 2)
            Dim satName As String = IO.Path.Combine(IO.Path.GetDirectoryName(curAssembly.Location), resFilename & "." & testCulInfo & ".dll")

            If IO.File.Exists(satName) Then
                Try
                    testAssembly = Reflection.AssemblyName.GetAssemblyName(satName)
                    requestActive = Reflection.Assembly.Load(testAssembly)
                Catch ex As Exception
                End Try
            End If
        End If

        Return requestActive
    End Function
End Class
