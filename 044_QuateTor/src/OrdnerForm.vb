' Lets the user pick a folder and a semicolon-separated file pattern, then collects the matching
' file paths on a background thread and closes with OK so callers can read ListOfFiles.
' cmdRun_Click locks the inputs and starts a nested GetFilesRecursive worker. The worker raises
' its Progress and Complete events on its own thread, and MessageSet and Complete move them onto
' the UI thread through Invoke. Each folder path being searched is re-raised to listeners as the
' Message event. A canceled or failed search only unlocks the inputs, so the dialog stays open for
' another try.
Imports System.Threading
Imports System.IO

Friend Class OrdnerForm

    ''' <summary>
    ''' Both delegates match MessageSet and Complete, so those methods can re-invoke themselves on
    ''' the UI thread.
    ''' </summary>
    Public Delegate Sub NachrichtCallback(ByVal message As String)
    Public Event Message(ByVal sender As Object, ByVal e As MessageEventArgs)
    Public Delegate Sub CompleteCallback(ByVal cancel As Boolean, ByVal listOfFiles As List(Of String))

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

        Me.Text = My.Resources.Language.OrdnerForm_Title
        Me.lblFolder.Text = My.Resources.Language.OrdnerForm_lblFolder
        Me.lblSearchFilter.Text = My.Resources.Language.OrdnerForm_lblSearchFilter
        Me.cmdCancel.Text = My.Resources.Language.OrdnerForm_Cancel
        Me.cmdCancelSearch.Text = My.Resources.Language.OrdnerForm_cmdCancelSearch
        Me.cmdRun.Text = My.Resources.Language.OrdnerForm_Run
        Me.chkSubfolder.Text = My.Resources.Language.OrdnerForm_chkSubfolder

    End Sub

    ''' <summary>
    ''' Cleared when each run starts and replaced by the worker's list only when a search succeeds,
    ''' so it holds results only after DialogResult is OK.
    ''' </summary>
    Private _listOfFiles As New List(Of String)
    Public ReadOnly Property ListOfFiles() As List(Of String)
        Get
            Return _listOfFiles
        End Get
    End Property

    Private Sub cmdFolderselect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdFolderselect.Click
        Dim fDialog As New DPS.FrameWork.Common.Dialogs.FolderBrowserDialog
        fDialog.UseDescriptionForTitle = True
        fDialog.Description = My.Resources.Language.OrdnerForm_Msg_ChoosePathForFiles
        fDialog.ShowNewFolderButton = False
        If fDialog.ShowDialog() Then
            Me.txtPath.Text = fDialog.SelectedPath
        End If
        fDialog = Nothing
    End Sub

    Private Sub cmdFilterselect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdFilterselect.Click
        Using fForm As New FilterForm
            fForm.SearchPattern = Me.txtSearchPattern.Text
            If fForm.ShowDialog(Me) = DialogResult.OK Then
                Me.txtSearchPattern.Text = fForm.SearchPattern
            End If
        End Using
    End Sub

    Private Sub cmdCancelSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancelSearch.Click
        ' Aborting the worker raises no Complete event, so Complete is called here directly to
        ' unlock the inputs; the form stays open.
        If MsgBox(My.Resources.Language.OrdnerForm_Msg_CancelFileSearch, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, My.Resources.Language.OrdnerForm_Msg_CancelFileSearch_Header) = MsgBoxResult.Yes Then
            _getFiles.Cancel()
            Complete(True, Nothing)
        End If
    End Sub

    Private WithEvents _getFiles As GetFilesRecursive
    Private Sub cmdRun_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdRun.Click
        Me.fraOrdner.Enabled = False
        Me.fraCommand.Enabled = False
        Me.cmdCancelSearch.Visible = True

        Try
            Dim oDir As New DirectoryInfo(Me.txtPath.Text)
            Dim sPattern As String = Me.txtSearchPattern.Text
            ' An empty filter means all files.
            If sPattern.Length = 0 Then
                sPattern = "*.*"
            End If
            ' Patterns are split on semicolons and exact duplicates are dropped, so
            ' "*.txt;*.log;*.txt" yields two searches. Overlapping patterns such as "*.*;*.txt"
            ' still add a file once for each pattern it matches.
            Dim aPattern() As String = Split(sPattern, ";")
            Dim listPattern As New List(Of String)
            For Each sP As String In aPattern
                If Not listPattern.Contains(sP) Then
                    listPattern.Add(sP)
                End If
            Next

            _listOfFiles.Clear()
            ' A fresh worker is created for each run because the worker's own result list is never
            ' cleared. The final False excludes hidden files.
            _getFiles = New GetFilesRecursive
            _getFiles.GetFiles(oDir, listPattern, Me.chkSubfolder.Checked, False)
        Catch ex As Exception
            ' Only errors raised before the thread starts land here, such as a path that
            ' DirectoryInfo rejects. Errors during the search are handled inside the worker.
            Complete(True, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Runs on the worker thread; Complete marshals the call to the UI.
    ''' </summary>
    Private Sub GetFiles_Complete(ByVal cancel As Boolean, ByVal listOfFiles As List(Of String)) Handles _getFiles.Complete
        Complete(cancel, listOfFiles)
    End Sub


    Private Sub GetFiles_Progress(ByVal messagetext As String) Handles _getFiles.Progress
        MessageSet(messagetext)
    End Sub

    Private Sub MessageSet(ByVal messagetext As String)
        ' Invoke blocks the worker until the Message handlers return, so folder progress arrives
        ' in order.
        If Me.InvokeRequired Then
            Dim d As New NachrichtCallback(AddressOf MessageSet)
            Me.Invoke(d, New Object() {messagetext})
        Else
            RaiseEvent Message(Me, New MessageEventArgs(messagetext))
        End If
    End Sub

    Private Sub Complete(ByVal cancel As Boolean, ByVal listOfFiles As List(Of String))
        If Me.InvokeRequired Then
            Dim d As New CompleteCallback(AddressOf Complete)
            Me.Invoke(d, New Object() {cancel, listOfFiles})
        Else
            Me.fraOrdner.Enabled = True
            Me.fraCommand.Enabled = True
            Me.cmdCancelSearch.Visible = False

            ' On cancel the list stays as cleared, and the dialog remains open with its inputs
            ' enabled again.
            If Not cancel Then
                _listOfFiles = listOfFiles
                Me.DialogResult = DialogResult.OK
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Single-use worker. GetFiles stores its arguments in fields and then starts a background
    ''' thread that walks the folders and reports through Progress and Complete, both raised on that
    ''' thread.
    ''' </summary>
    Private Class GetFilesRecursive
        Private _dir As DirectoryInfo
        Private _listPattern As New List(Of String)
        Private _subDirectory As Boolean
        Private _hidden As Boolean
        Private ReadOnly _listOfFiles As New List(Of String)
        Private _thread As Thread
        Private _cancel As Boolean = False

        Public Event Complete(ByVal cancel As Boolean, ByVal listOfFiles As List(Of String))
        Public Event Progress(ByVal message As String)

        Public Sub Cancel()
            _thread.Abort()
            _cancel = True
        End Sub

        Public Sub GetFiles(ByVal oDir As DirectoryInfo, ByVal listPattern As List(Of String), ByVal bSubDirectory As Boolean, ByVal bHidden As Boolean)

            _thread = New Thread(AddressOf GetFilesRecursiveThread)
            ' The thread copies the caller's cultures so culture-dependent behavior matches the UI
            ' thread. As a background thread it does not keep the process alive on exit.
            _thread.CurrentUICulture = Thread.CurrentThread.CurrentUICulture
            _thread.CurrentCulture = Thread.CurrentThread.CurrentCulture
            _thread.IsBackground = True
            Try
                _dir = oDir
                _listPattern = listPattern
                _subDirectory = bSubDirectory
                _hidden = bHidden
                _thread.Start()
            Catch ex As System.Threading.ThreadAbortException
            End Try

        End Sub

        ''' <summary>
        ''' A normal end raises Complete with the current cancel flag. An abort raises nothing and
        ''' leaves cleanup to the caller. Any other error raises Complete with cancel True before
        ''' the message box appears, so the form is unlocked first.
        ''' </summary>
        Private Sub GetFilesRecursiveThread()
            Try
                GetFilesRecursive(_dir, _listPattern, _subDirectory, _hidden, _listOfFiles)
                RaiseEvent Complete(_cancel, _listOfFiles)
            Catch ex As ThreadAbortException
                _cancel = True
            Catch ex As Exception
                RaiseEvent Complete(True, _listOfFiles)
                MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            End Try
        End Sub

        Private Sub GetFilesRecursive(ByVal oDir As DirectoryInfo, ByVal listPattern As List(Of String), ByVal bSubDirectory As Boolean, ByVal bHidden As Boolean, ByVal listOfFiles As List(Of String))

            ' An error reading the start folder ends the search. For a subfolder it skips only its
            ' files, and its subfolders are still searched below.
            Try
                RaiseEvent Progress(oDir.FullName)
                For Each sPattern As String In listPattern
                    If _cancel Then
                        Exit Sub
                    End If
                    For Each oFile As FileInfo In oDir.GetFiles(sPattern, SearchOption.TopDirectoryOnly)
                        If _cancel Then
                            Exit Sub
                        End If
                        Try
                            ' A file is kept when hidden files are allowed or its Hidden bit is
                            ' clear. A failure while reading its attributes skips only that file.
                            If bHidden OrElse (oFile.Attributes And FileAttributes.Hidden) = 0 Then
                                listOfFiles.Add(oFile.FullName)
                            End If
                        Catch ex As Exception
                            Continue For
                        End Try
                        If _cancel Then
                            Exit Sub
                        End If
                    Next
                    If _cancel Then
                        Exit Sub
                    End If
                Next
            Catch ex As Exception
                ' oDir Is _dir compares references, so only the start folder object matches. Other
                ' exception types at the start folder are swallowed, just as subfolder errors are.
                If oDir Is _dir AndAlso (TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException) Then Throw
            End Try

            If bSubDirectory Then
                Try
                    ' An error while listing subfolders silently ends the subfolder walk at this
                    ' level. Folders already searched keep their results.
                    For Each oDirSub As DirectoryInfo In oDir.GetDirectories
                        If _cancel Then
                            Exit Sub
                        End If
                        GetFilesRecursive(oDirSub, listPattern, bSubDirectory, bHidden, listOfFiles)
                        If _cancel Then
                            Exit Sub
                        End If
                    Next
                Catch ex As Exception
                End Try
            End If

        End Sub
    End Class

End Class
