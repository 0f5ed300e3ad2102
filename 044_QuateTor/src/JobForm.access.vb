' Provides a text search over a job's actions and a runner that starts a job once or once per
' file. Search.Find walks the job's action items in order. It tests the title, the description,
' and the name and value of each visible property against a Like pattern. It keeps the last hit in
' _found, so the next call resumes right after it and wraps to the start when it reaches the end.
' JobRunner collects input for its run type through a dialog and raises RunJob for the first run;
' the owner then calls RunNext after each run or RunStopped on abort. The Folder and Manual
' branches pull the current options through OptJob and write the dialog values back into that
' object.
Imports System.ComponentModel
Imports System.CodeDom
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Xml

Imports QuateTor.Interfaces
Imports QuateTor.Lib
Imports QuateTor.Settings
Imports QuateTor.CustomPropertyGrid
Imports System.Media

Imports SOLROTIA.FrameWork.Language
Imports SOLROTIA.FrameWork.Common
Imports DevComponents.DotNetBar

Imports QuateTor.Lib.Code
Imports QuateTor.VSCodeTextEditor
Imports QuateTor.ControlLib

Partial Public Class JobForm
    Inherits System.Windows.Forms.Form

    Partial Private Class Search

        ''' <summary>
        ''' Finds the next match after the one held in _found, or the first match when _found is
        ''' Nothing. The previous match acts as a cursor: its ActionItem, flags, property and stored
        ''' value show which fields were already passed, so each call moves one step forward. When a
        ''' pass finds no new hit after an earlier one, the cursor is dropped and the search
        ''' restarts from the first action.
        ''' </summary>
        Public Sub Find()
            ' With no job loaded the call does nothing and leaves _found unchanged.
            If Not _job Is Nothing Then
                For Each act As ActionItem In _job.ActionItems
                    Dim found_Item As Boolean = True

                    ' Skips every action before the one holding the previous match; once the
                    ' cursor's ActionItem is cleared at the end of an action, all later actions
                    ' are checked.
                    If Not _found Is Nothing AndAlso Not _found.ActionItem Is Nothing AndAlso Not _found.ActionItem Is act Then
                        found_Item = False
                    End If

                    If found_Item Then
                        ' Action Title
                        If _found Is Nothing OrElse (Not _found.ActionTitle AndAlso Not _found.ActionDescription AndAlso _found.ActionProperty Is Nothing) Then
                            ' The title is checked only when there is no previous match, or when
                            ' the cursor sits on this action before any field matched; a previous
                            ' title, description or property hit means the title was already
                            ' passed.
                            Dim A As String = CStr(IIf(_Casesensitive, act.Title, act.Title.ToLower))
                            Dim B As String = CStr(IIf(_Casesensitive, _text, _text.ToLower))
                            ' Like treats the search text as a pattern, so * ? # and [ ] act as
                            ' wildcards and text without wildcards must equal the whole field; for
                            ' example, with case-insensitive search, a title "Copy Files" matches
                            ' "copy*" but not "copy".
                            If A Like B Then
                                If _found Is Nothing Then _found = New FoundElement
                                ' Every field of the cursor is rewritten, so the next call can
                                ' tell exactly which step produced this hit.
                                _found.ActionItem = act
                                _found.ActionTitle = True
                                _found.ActionDescription = False
                                _found.ActionProperty = Nothing
                                _found.ActionPropertyValue = ""
                                Exit Sub
                            End If
                        End If

                        ' Action Description
                        If _found Is Nothing OrElse (Not _found.ActionDescription AndAlso _found.ActionProperty Is Nothing) Then
                            ' The description is still due when the previous hit was this action's
                            ' title, because a title hit leaves ActionDescription False and
                            ' ActionProperty Nothing.
                            Dim A As String = CStr(IIf(_Casesensitive, act.Description, act.Description.ToLower))
                            Dim B As String = CStr(IIf(_Casesensitive, _text, _text.ToLower))
                            If A Like B Then
                                If _found Is Nothing Then _found = New FoundElement
                                _found.ActionItem = act
                                _found.ActionTitle = False
                                _found.ActionDescription = True
                                _found.ActionProperty = Nothing
                                _found.ActionPropertyValue = ""
                                Exit Sub
                            End If
                        End If

                        ' Action Properties
                        Dim cc As New CustomClass
                        ' Fill builds the property list for the action's instance; only Visible
                        ' entries are searched, in list order.
                        cc.Fill(act.ActionInstance, _job)
                        For n As Integer = 0 To cc.Count - 1
                            If cc(n).Visible Then
                                found_Item = True
                                ' While the cursor holds a property, any property with another
                                ' name is skipped, so the search resumes at the property that
                                ' matched last time.
                                If Not _found Is Nothing AndAlso Not _found.ActionProperty Is Nothing AndAlso _found.ActionProperty.Name <> cc(n).Name Then
                                    found_Item = False
                                End If

                                If found_Item Then
                                    ' Action Property name
                                    If _found Is Nothing OrElse _found.ActionProperty Is Nothing Then
                                        ' The name is checked only when the cursor holds no
                                        ' property; after a name hit, the same property goes on to
                                        ' the value test in the next call.
                                        Dim A As String = CStr(IIf(_Casesensitive, cc(n).DisplayName, cc(n).DisplayName.ToLower))
                                        Dim B As String = CStr(IIf(_Casesensitive, _text, _text.ToLower))
                                        If A Like B Then
                                            If _found Is Nothing Then _found = New FoundElement
                                            _found.ActionItem = act
                                            _found.ActionTitle = False
                                            _found.ActionDescription = False
                                            _found.ActionProperty = cc(n)
                                            _found.ActionPropertyValue = ""
                                            Exit Sub
                                        End If
                                    End If

                                    ' Action Property value
                                    If _found Is Nothing OrElse String.IsNullOrEmpty(_found.ActionPropertyValue) Then
                                        ' The value test runs while the stored value is empty,
                                        ' which is the state after a name hit; a value hit stores
                                        ' the lowercased display value, marking this property as
                                        ' done.
                                        Dim value As String = String.Empty
                                        Dim valueDisplay As String = String.Empty
                                        If Not cc(n).Value Is Nothing Then value = cc(n).Value.ToString
                                        If Not cc(n).DisplayValue Is Nothing Then valueDisplay = cc(n).DisplayValue.ToLower
                                        ' Case-sensitive search compares the raw Value text, while
                                        ' case-insensitive search compares the lowercased
                                        ' DisplayValue, so the two modes can match different
                                        ' strings for the same property.
                                        Dim A As String = CStr(IIf(_Casesensitive, value, valueDisplay))
                                        Dim B As String = CStr(IIf(_Casesensitive, _text, _text.ToLower))
                                        If A Like B Then
                                            If _found Is Nothing Then _found = New FoundElement
                                            _found.ActionItem = act
                                            _found.ActionTitle = False
                                            _found.ActionDescription = False
                                            _found.ActionProperty = cc(n)
                                            _found.ActionPropertyValue = valueDisplay
                                            Exit Sub
                                        End If
                                    End If

                                    ' No hit on this property: clearing the property from the
                                    ' cursor lets the following properties be tested in full.
                                    If Not _found Is Nothing Then
                                        _found.ActionProperty = Nothing
                                        _found.ActionPropertyValue = ""
                                    End If
                                End If
                            End If
                        Next

                        ' End of the action without a hit: clearing the cursor's action and flags
                        ' makes every later action, and all of its fields, eligible.
                        If Not _found Is Nothing Then
                            _found.ActionItem = Nothing
                            _found.ActionTitle = False
                            _found.ActionDescription = False
                            _found.ActionProperty = Nothing
                            _found.ActionPropertyValue = ""
                        End If
                    End If
                Next

                ' A non-Nothing cursor here means the pass started after an earlier hit and found
                ' nothing more, so the search wraps: the cursor is dropped and Find runs again
                ' from the first action. The recursion goes only one level deep, because the
                ' second pass starts with _found Nothing and only a hit sets it.
                If Not _found Is Nothing Then
                    _found = Nothing
                    Me.Find()
                Else
                    ' Reached only by a pass that began with no cursor, so nothing in the whole
                    ' job matches.
                    MsgBox(My.Resources.Language.JobForm_Msg_SerachNotFound, MsgBoxStyle.Information, My.Resources.Language.Global_Title)
                    _found = Nothing
                End If
            End If
        End Sub

        Public ReadOnly Property Found() As FoundElement
            Get
                Return _found
            End Get
        End Property

        ''' <summary>
        ''' Cursor for one hit: the action, whether its title or description matched, the property
        ''' whose name or value matched, and the lowercased display value for a value hit (empty for
        ''' a name hit).
        ''' </summary>
        Public Class FoundElement
            Public ActionItem As ActionItem = Nothing
            Public ActionTitle As Boolean = False
            Public ActionDescription As Boolean = False
            Public ActionProperty As CustomProperty = Nothing
            Public ActionPropertyValue As String = ""
        End Class
    End Class

    ''' <summary>
    ''' Job.Save result
    ''' </summary>
    Public Enum Save
        Ok
        Cancel
        [Error]
    End Enum

    ' Called by any thread
    Public Delegate Sub RunStateEventHandler(ByVal sender As Object, ByVal e As RunStateEventArgs)

    ' Called by any thread
    Private Delegate Sub RefreshVariablesCallback()

    ' Called by any thread
    Private Delegate Sub RaiseRunStateEventCallback()

    ' Called by any thread
    Public Delegate Sub ActionSetActiveCallback(ByVal action As ActionItem, ByVal active As Boolean)

    ''' <summary>
    ''' Represents the method that will handle the JobLoaded event
    ''' </summary>
    ''' <remarks>Called by any thread</remarks>
    Public Delegate Sub JobLoadedEventHandler(ByVal sender As Object, ByVal e As JobFileEventArgs)

    ''' <summary>
    ''' Represents the method that will handle the JobSaved event
    ''' </summary>
    ''' <remarks>Called by any thread</remarks>
    Public Delegate Sub JobSavedEventHandler(ByVal sender As Object, ByVal e As JobFileEventArgs)

    ''' <summary>
    ''' Represents the method that will handle the License changed event
    ''' </summary>
    ''' <remarks>Called by any thread</remarks>
    Public Delegate Sub LicenseChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Represents the method that will handle the JobStart event
    ''' </summary>
    ''' <remarks>Called by any thread</remarks>
    Public Delegate Sub JobStartEventHandler(ByVal sender As Object, ByVal e As JobStartEventArgs)

    ''' <summary>
    ''' Represents the method that will handle the JobEnd event
    ''' </summary>
    ''' <remarks>Called by any thread</remarks>
    Public Delegate Sub JobEndEventHandler(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Represents the method that will handle the MenuState event
    ''' </summary>
    ''' <remarks>Called by any thread</remarks>
    Public Delegate Sub MenuStateEventHandler(ByVal sender As Object, ByVal e As MenuStateEventArgs)

    ''' <summary>
    ''' Represents the method that will handle the Message event
    ''' </summary>
    ''' <remarks>Called by any thread</remarks>
    Public Delegate Sub MessageEventHandler(ByVal sender As Object, ByVal e As MessageEventArgs)

    ''' <summary>
    ''' The origin of job. File or embedded xml part of solution file 
    ''' </summary>
    Public Enum JobOriginEnum
        ''' <summary>A file either job or solution file</summary>
        File
        ''' <summary>Job is embedded as xml in solution file</summary>
        Xml
    End Enum
End Class

''' <summary>
''' Drives one kind of run, fixed at construction. The owner handles the events, runs the job on
''' each RunJob, and reports back through RunNext or RunStopped.
''' </summary>
Public Class JobRunner
    ''' <summary>
    ''' Represents the method that will handle the RunJob event of a JobRunner
    ''' </summary>
    ''' <remarks>Called by any thread</remarks>
    Friend Delegate Sub RunJobEventHandler(ByVal sender As Object, ByVal e As RunJobEventArgs)
    ''' <summary>
    ''' Represents the method that will handle the OptJob event of a JobRunner
    ''' </summary>
    ''' <remarks>Called by any thread</remarks>
    Friend Delegate Sub OptJobEventHandler(ByVal sender As Object, ByVal e As OptJobEventArgs)
    ''' <summary>
    ''' Represents the method that will handle the RunEnd event of a JobRunner
    ''' </summary>
    ''' <remarks>Called by any thread</remarks>
    Friend Delegate Sub RunEndEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Represents the method that will handle the Message event of a JobRunner
    ''' </summary>
    ''' <remarks>Called by any thread</remarks>
    Friend Delegate Sub MessageEventHandler(ByVal sender As Object, ByVal e As MessageEventArgs)
    ''' <summary>
    ''' Represents the method that will handle the MenuState event of a JobRunner
    ''' </summary>
    ''' <remarks>Called by any thread</remarks>
    Friend Delegate Sub MenuStateEventHandler(ByVal sender As Object, ByVal e As MenuStateEventArgs)

    ''' <summary>
    ''' The type of a JobRunner
    ''' </summary>
    Public Enum JobRunType
        [Start]
        Filelist
        Folder
        Manual
    End Enum

    ''' <summary>
    ''' Never changes, so a Start or Manual instance never fills the file list, and its runs end at
    ''' the first RunNext.
    ''' </summary>
    Private ReadOnly _type As JobRunType
    ''' <summary>
    ''' Read only to pre-fill the dialogs; changes are written instead to the object handed out by
    ''' the OptJob handler.
    ''' </summary>
    Private ReadOnly _options As Job.JobSaveOptions
    Private ReadOnly _listOfFiles As New List(Of String)
    ''' <summary>
    ''' Zero-based position of the file being run in _listOfFiles.
    ''' </summary>
    Private _activeIndex As Integer

    Friend Event RunJob As RunJobEventHandler
    Friend Event OptJob As OptJobEventHandler
    Friend Event RunEnd As RunEndEventHandler
    Friend Event Message As MessageEventHandler
    Friend Event MenuState As MenuStateEventHandler

    Public Sub New(ByVal type As JobRunType, ByVal options As Job.JobSaveOptions)
        _type = type
        _options = options
    End Sub

    Public Sub Run()
        Select Case _type
            Case JobRunType.Filelist
                ' Files picked here are added to the list, and the shared code after the Select
                ' starts the first of them.
                Dim dlg As New OpenFileDialog
                dlg.DefaultExt = "*.*"
                dlg.Filter = My.Resources.Language.Global_Filter_AllFiles
                dlg.CheckFileExists = True
                dlg.Multiselect = True
                dlg.CheckFileExists = True
                If dlg.ShowDialog() = DialogResult.OK Then
                    For Each file As String In dlg.FileNames
                        _listOfFiles.Add(file)
                    Next
                End If
                dlg = Nothing

            Case JobRunType.Folder
                ' The dialog's Message events are forwarded as this runner's Message event while
                ' it is open, and the handler is removed before the dialog is disposed.
                Using dlg As New OrdnerForm
                    AddHandler dlg.Message, AddressOf Form_Message
                    _listOfFiles.Clear()
                    dlg.txtPath.Text = _options.FolderPath
                    dlg.chkSubfolder.Checked = _options.FolderSubfolder
                    dlg.txtSearchPattern.Text = _options.FolderSearchPattern

                    If dlg.ShowDialog() = DialogResult.OK Then
                        _listOfFiles.AddRange(dlg.ListOfFiles)

                        ' Update options
                        Dim opt As New OptJobEventArgs
                        ' opt.Options stays Nothing until a handler assigns the live options
                        ' object, and the lines below write into it, so an OptJob handler that
                        ' sets it is required.
                        RaiseEvent OptJob(Me, opt)
                        opt.Options.FolderPath = dlg.txtPath.Text
                        opt.Options.FolderSubfolder = dlg.chkSubfolder.Checked
                        opt.Options.FolderSearchPattern = dlg.txtSearchPattern.Text
                    End If

                    RemoveHandler dlg.Message, AddressOf Form_Message
                End Using

            Case JobRunType.Manual
                Using dlg As New ParameterForm
                    _listOfFiles.Clear()
                    dlg.Trigger = _options.ManualTrigger
                    dlg.Parameter = _options.ManualParameter

                    If dlg.ShowDialog() = DialogResult.OK Then
                        ' Update options
                        Dim opt As New OptJobEventArgs
                        RaiseEvent OptJob(Me, opt)
                        opt.Options.ManualTrigger = dlg.Trigger
                        ' The list is cleared and refilled, so the options keep the same list
                        ' object.
                        opt.Options.ManualParameter.Clear()
                        opt.Options.ManualParameter.AddRange(dlg.Parameter)

                        ' Run process
                        Dim parameter As New List(Of Object)
                        ' A separate list is passed to the run, so handlers that change the run's
                        ' parameters do not alter the stored options list.
                        parameter.AddRange(opt.Options.ManualParameter)
                        _activeIndex = 0
                        StartEnabled = False
                        ' A manual run has no file list, so index and count are both 0; the
                        ' following RunNext finds 1 not below 0 and ends the run.
                        RaiseEvent RunJob(Me, New RunJobEventArgs(opt.Options.ManualTrigger, parameter, 0, 0))
                    End If
                End Using

            Case JobRunType.Start
                ' Run process
                _activeIndex = 0
                StartEnabled = False
                ' Nothing as the parameter becomes an empty list inside RunJobEventArgs.
                RaiseEvent RunJob(Me, New RunJobEventArgs("", Nothing, 0, 0))
        End Select

        ' Reached for every type, but only Filelist and Folder put files in the list; each file
        ' becomes one run, started here and continued by RunNext.
        If _listOfFiles.Count > 0 Then
            ' Run process
            _activeIndex = 0
            StartEnabled = False
            ' Each file run uses the trigger "Datei" with the parameters from GetParameterOfFile
            ' and reports its position out of the total, e.g. index 0 of 3.
            RaiseEvent RunJob(Me, New RunJobEventArgs("Datei", GetParameterOfFile(_listOfFiles(_activeIndex)), _activeIndex, _listOfFiles.Count))
        End If
    End Sub

    Private Sub Form_Message(ByVal sender As Object, ByVal e As MessageEventArgs)
        RaiseEvent Message(Me, e)
    End Sub

    ''' <summary>
    ''' Called after a run finishes. With 3 files, the calls after runs 0 and 1 start files 1 and 2;
    ''' the call after run 2 sets the index to 3, re-enables the run menus and raises RunEnd.
    ''' </summary>
    Public Sub RunNext()
        _activeIndex += 1
        If _activeIndex < _listOfFiles.Count Then
            RaiseEvent RunJob(Me, New RunJobEventArgs("Datei", GetParameterOfFile(_listOfFiles(_activeIndex)), _activeIndex, _listOfFiles.Count))
        Else
            StartEnabled = True
            RaiseEvent RunEnd(Me, New EventArgs())
        End If
    End Sub

    ''' <summary>
    ''' Moves the index to the list count, so a later RunNext goes straight to the end branch; e.g.
    ''' stopped at file 1 of 5, the index becomes 5, and the next RunNext makes it 6 and raises
    ''' RunEnd.
    ''' </summary>
    Public Sub RunStopped()
        _activeIndex = _listOfFiles.Count
        StartEnabled = True
    End Sub

    ''' <summary>
    ''' Splits a path into the full path, the folder with a trailing backslash, the name without
    ''' extension, and the extension with its dot; for example C:\data\report.txt gives
    ''' C:\data\report.txt, C:\data\, report and .txt.
    ''' </summary>
    Private Function GetParameterOfFile(ByVal file As String) As List(Of Object)
        '(file,path,filename,extension)
        Return New List(Of Object)(New Object() { _
                                    file, _
                                    CheckBackslash(IO.Path.GetDirectoryName(file)), _
                                    IO.Path.GetFileNameWithoutExtension(file), _
                                    IO.Path.GetExtension(file) _
                                   })
    End Function

    ''' <summary>
    ''' Trailing whitespace is trimmed only when a backslash has to be added; C:\data becomes
    ''' C:\data\ and C:\data\ is returned as it is.
    ''' </summary>
    Private Function CheckBackslash(ByVal path As String) As String
        If Not path.TrimEnd().EndsWith("\") Then
            path = path.TrimEnd() & "\"
        End If
        Return path
    End Function

    ''' <summary>
    ''' Sends the same enabled state for the plain, file-select, folder-select and manual-parameter
    ''' run commands, so they are disabled while a run is active and enabled again when it ends or
    ''' stops.
    ''' </summary>
    Private WriteOnly Property StartEnabled() As Boolean
        Set(ByVal value As Boolean)
            RaiseEvent MenuState(Me, New MenuStateEventArgs(MenuStateEventArgs.MenuEnum.Run, value))
            RaiseEvent MenuState(Me, New MenuStateEventArgs(MenuStateEventArgs.MenuEnum.RunWithFileselect, value))
            RaiseEvent MenuState(Me, New MenuStateEventArgs(MenuStateEventArgs.MenuEnum.RunWithFolderselect, value))
            RaiseEvent MenuState(Me, New MenuStateEventArgs(MenuStateEventArgs.MenuEnum.RunWithManualParameter, value))
            RaiseEvent MenuState(Me, New MenuStateEventArgs(MenuStateEventArgs.MenuEnum.Run, value))
        End Set
    End Property

    ''' <summary>
    ''' Index and Count give the file position and the total for file runs; Start and Manual runs
    ''' pass 0 for both.
    ''' </summary>
    Public Class RunJobEventArgs
        Inherits EventArgs

        Public ReadOnly Trigger As String
        Public ReadOnly Parameter As List(Of Object)
        Public ReadOnly Index As Integer
        Public ReadOnly Count As Integer

        Public Sub New(ByVal trigger As String, ByVal parameter As List(Of Object), ByVal index As Integer, ByVal count As Integer)
            Me.Trigger = trigger
            Me.Parameter = parameter
            Me.Index = index
            Me.Count = count

            ' A missing parameter list becomes an empty one, so handlers can read Parameter
            ' without a Nothing check.
            If Me.Parameter Is Nothing Then Me.Parameter = New List(Of Object)
        End Sub
    End Class

    ''' <summary>
    ''' Options starts as Nothing; an OptJob handler fills it with the options object that Run then
    ''' updates.
    ''' </summary>
    Public Class OptJobEventArgs
        Inherits EventArgs
        Public Options As Job.JobSaveOptions
    End Class
End Class
