' Defines a configurable action whose work is done by an external job file run through
' QuateTor.Interop.Job. Icon and IconGuid read and write the same _iconGuid field, so the icon is
' edited by name but held as a guid, and Picture and GetPicture turn that guid back into a bitmap.
' Execute resolves the job path, loads the job and passes it the caller's ActionInformation as
' positional parameters. It returns the flags the job writes back, with the Error flag added when
' the run fails.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports QuateTor.Interop.Job
Imports ViewBox.My.Resources

Public Class Action
    Implements IViewBox
    Implements ICloneable

    <Browsable(False)>
    Public Property Tag As String = ""

    Public Property Guid As String = "" Implements IViewBox.Guid

    <Browsable(False)>
    Public Property Folder As String = ""

    Public Property Name As String = "" Implements IViewBox.Name

    Public Property Description As String = "" Implements IViewBox.Description

    <Browsable(False), IgnoreSave()>
    Public ReadOnly Property Picture() As Bitmap
        Get
            ' The size comes from ActionList.ActionsSettings, whose setters keep each side between
            ' 8 and 64.
            Return GetPicture(ActionList.ActionsSettings.PictureWidth, ActionList.ActionsSettings.PictureHeight)
        End Get
    End Property

    ''' <summary>
    ''' Falls back to the Button_16x resource when no guid is set, IconList does not know the guid,
    ''' or the icon yields Nothing; that fallback is returned at its own size, not at width and
    ''' height.
    ''' </summary>
    Public Function GetPicture(width As Integer, height As Integer) As Bitmap

        Dim bmp As Bitmap = Nothing
        If Not String.IsNullOrEmpty(_iconGuid) Then
            Dim iconItem As Icon = IconList.GetIconByGuid(_iconGuid)
            If iconItem IsNot Nothing Then
                bmp = iconItem.Picture(width, height)
            End If
        End If
        If bmp Is Nothing Then
            Return My.Resources.Button_16x
        Else
            Return bmp
        End If

    End Function

    Private _iconGuid As String = ""

    <Category("Action_Category_Appearance"),
    DisplayName("Action_Icon_DisplayName"),
    Description("Action_Icon_Description"),
    Required(),
    IgnoreSave(),
    ListIcons()>
    Public Property Icon() As String
        Get
            ' Shows the icon's name rather than the stored guid, so a guid that no longer matches
            ' an icon shows as an empty string.
            If String.IsNullOrEmpty(_iconGuid) = False Then
                Dim iconItem As Icon = IconList.GetIconByGuid(_iconGuid)
                If iconItem IsNot Nothing Then
                    Return iconItem.Name
                End If
            End If
            Return ""
        End Get
        Set(value As String)

            ' An empty or unknown name clears the guid rather than keeping the previous icon.
            If String.IsNullOrEmpty(value) Then
                _iconGuid = ""
                Return
            End If
            Dim iconItem As Icon = IconList.GetIconByName(value)
            If iconItem Is Nothing Then
                _iconGuid = ""
                Return
            End If
            _iconGuid = iconItem.Guid
        End Set
    End Property

    ''' <summary>
    ''' Raw access to the same field with no lookup, so a guid that IconList does not know is
    ''' accepted here.
    ''' </summary>
    <Browsable(False)>
    Public Property IconGuid() As String
        Get
            Return _iconGuid
        End Get
        Set(value As String)
            _iconGuid = value
        End Set
    End Property

    Private _job As String = ""

    <Category("ActionJob_Catergory_Job"),
    DisplayName("ActionJob_Job_DisplayName"),
    Description("ActionJob_Job_Description"),
    DefaultValue(""),
    Required(),
    File(FileAttribute.FileDialog.OpenFileDialog, "ActionJob_Job_DialogTitle", "ActionJob_Job_DialogFilter")>
    Public Property Job() As String
        Get
            Return _job
        End Get
        Set(value As String)
            _job = value
        End Set
    End Property

    ''' <summary>
    ''' Returns 0 without the Error flag when the file is missing, the job is not OK after loading,
    ''' or the user declines to run it with unloaded actions.
    ''' </summary>
    Public Function Execute(options As ActionInformation) As ActionExecuteEnum

        Dim execute_return As ActionExecuteEnum = 0

        'run job
        Using currentJob = New QuateTor.Interop.Job(False, ViewBoxSettings.PathToQuateTor)

            If currentJob IsNot Nothing Then

                Dim filename As String = _job
                filename = Environment.ExpandEnvironmentVariables(filename)
                ' Example: C:\Jobs\a.job has root C:\ and is used as is; Jobs\a.job has an empty
                ' root, and \Jobs\a.job has root \ and loses its leading slashes, so both become
                ' full paths under the application's directory.
                Dim path As String = IO.Path.GetPathRoot(filename)
                If path.Length <= 1 Then filename = IO.Path.GetFullPath(IO.Path.Combine(My.Application.Info.DirectoryPath, If(path = "\", filename.TrimStart("\"c, "/"c), filename)))
                If IO.File.Exists(filename) = False Then

                    MsgBox(String.Format(Language.Msg_ExecutingJob_JobNotFound, filename), MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, Language.Global_Title)
                    Return 0

                Else

                    currentJob.Load(filename, True)
                    If currentJob.JobOk Then

                        If currentJob.HasNotLoadedActions Then
                            ' DefaultButton2 preselects No, so pressing Enter cancels the run.
                            Dim answer = MsgBox(Language.Msg_ExecutingJob_JobHasNotLoadedActions, MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question, Language.Global_Title)
                            If answer = MsgBoxResult.No Then
                                Return 0
                            End If
                        End If

                        Dim run_result As QuateTor.Interop.Job.JobRunResult
                        Try

                            currentJob.LogFileId = currentJob.GetNewLogFileId("")
                            With currentJob
                                ' The order of these Add calls fixes each value's position: the
                                ' two area guids, the two guid lists, connection and calling as
                                ' integer strings, then the entry assembly's local path.
                                .Parameter.Add(options.ClassAreaGuid)
                                .Parameter.Add(options.LinkAreaGuid)
                                .Parameter.Add(options.ClassAreaDpsGuids)
                                .Parameter.Add(options.ConnectedGuids)
                                .Parameter.Add(CInt(options.Connection).ToString)
                                .Parameter.Add(CInt(options.Calling).ToString)
                                .Parameter.Add(New Uri(Assembly.GetEntryAssembly.CodeBase).LocalPath)
                                run_result = .Run()
                            End With

                            'read output parameter
                            Dim value As Object = currentJob.VariableGet("ViewBox_ActionExecuteReturn")
                            If value IsNot Nothing Then
                                ' Val reads the leading number of the value's text, so "3" gives
                                ' 3; a missing variable leaves 0, and Or then adds the Error flag
                                ' to whatever the job returned.
                                execute_return = Val(value)
                            End If

                            If run_result.Error IsNot Nothing Then
                                execute_return = execute_return Or ActionExecuteEnum.Error
                                MsgBox(Language.Msg_ErrorExecutingJob & ": " & vbCrLf & vbCrLf & run_result.Error.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, Language.Global_Title)
                            End If

                        Catch ex As Exception

                            ' The exception is not shown to the user; only the Error flag reports
                            ' it.
                            execute_return = execute_return Or ActionExecuteEnum.Error
                            Exit Try

                        End Try

                    End If
                End If
            End If
        End Using

        Return execute_return

    End Function

    ''' <summary>
    ''' MemberwiseClone makes a shallow copy, and every field here is a string, so the copy shares
    ''' no state that can change in place.
    ''' </summary>
    Private Function CloneIntern() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

    Public Function Clone() As IViewBox Implements IViewBox.Clone
        Return TryCast(CloneIntern(), IViewBox)
    End Function

End Class
