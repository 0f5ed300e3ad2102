' Closes one document of a stored LogoCAD object, chosen by its resolved file path, saving it
' first or not. Run looks the object up by the name in LogoCAD, resolves FilePath and SaveFiles
' through the context, requires the file to exist on disk and then calls CloseDoc with the save
' flag and the path.
Imports QuateTor.Interfaces
Imports System.IO
Imports System.ComponentModel

<Action("{486615CF-E385-4F8B-815B-A4905DCBADF0}", Name:="LOGOCAD_CloseFile", Title:="CLOSE_FILE_TITLE", Description:="CLOSE_FILE_DESCRIPTION", Category:="CLOSE_FILE_CATEGORY", Position:=2, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsLOGOCAD_CloseFile
    Implements IAction

    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run

        Try

            If Me.LogoCAD Is Nothing OrElse Me.LogoCAD.Length = 0 Then Throw New ApplicationException(My.Resources.Language.GLOBAL_LOGOCAD_MISSING)

            Dim oLogoCAD As GaldaBex.clsLogoCAD
            oLogoCAD = context.Variable.Get(Me.LogoCAD)
            If oLogoCAD Is Nothing Then Throw New ApplicationException(My.Resources.Language.GLOBAL_LOGOCAD_OBJECT_ERROR)

            Dim strFilePath As String
            ' Resolved before the save flag and the existence check, so the missing-file message
            ' shows the path after resolution.
            strFilePath = context.Variable.Resolve(FilePath)

            Dim bSaveFiles As Boolean
            bSaveFiles = CBool(context.Variable.Resolve(CStr(Me.SaveFiles)))

            ' File.Exists also returns False for an empty or malformed path, so the default empty
            ' FilePath fails here, and the message ends in " ()".
            If File.Exists(strFilePath) = False Then Throw New ApplicationException(My.Resources.Language.FILE_OPEN_MESSAGE_SOURCEFILE_MISSING & " (" & strFilePath & ")")

            oLogoCAD.CloseDoc(bSaveFiles, strFilePath)

        Catch ex As Exception
            ' Any failure, including the ones thrown above, reaches the caller as an
            ' ApplicationException with only the original message; the original type and inner
            ' exception are not kept.
            Throw New ApplicationException(ex.Message)
        End Try


    End Sub

    Private _LogoCAD As String = "LogoCAD"
    <Category("GLOBAL_CATEGORY_INPUT")>
    <DisplayName("GLOBAL_LOGOCAD")>
    <Description("GLOBAL_LOGOCAD_DESCRIPTION")>
    <DefaultValue("LogoCAD")>
    <RequiredAttribute()>
    <VariableAttribute(True)>
    Public Property LogoCAD As String
        Get
            Return _LogoCAD
        End Get
        Set(value As String)
            _LogoCAD = value
        End Set
    End Property

    Private _FilePath As String = String.Empty
    <Category("GLOBAL_CATEGORY_INPUT")>
    <DisplayName("FILE_CLOSE_SOURCEPATH_TITLE")>
    <Description("FILE_CLOSE_SOURCEPATH_DESCRIPTION")>
    <DefaultValue("")>
    <RequiredAttribute()>
    <VariableAttribute(False)>
    Public Property FilePath As String
        Get
            Return _FilePath
        End Get
        Set(value As String)
            _FilePath = value
        End Set
    End Property

    Private _SaveFiles As Boolean = True
    <Category("GLOBAL_CATEGORY_OPTIONS")>
    <DisplayName("FILE_CLOSE_SAVEFILES_TITLE")>
    <Description("FILE_CLOSE_SAVEFILES_DESCRIPTION")>
    <DefaultValue(True)>
    <VariableAttribute(False)>
    Public Property SaveFiles As Boolean
        Get
            Return _SaveFiles
        End Get
        Set(value As Boolean)
            _SaveFiles = value
        End Set
    End Property


End Class
