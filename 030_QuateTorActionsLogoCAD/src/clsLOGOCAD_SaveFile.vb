' Saves one document of a stored LogoCAD object, chosen by its resolved file path. Run checks the
' variable name, fetches the object, resolves FilePath through the context, requires that file to
' exist on disk and then calls SaveDoc with it.
Imports QuateTor.Interfaces
Imports System.IO
Imports System.ComponentModel

<Action("{F4B9F351-8365-4DD6-8021-621D4881B68F}", Name:="LOGOCAD_SaveFile", Title:="SAVE_FILE_TITLE", Description:="SAVE_FILE_DESCRIPTION", Category:="SAVE_FILE_CATEGORY", Position:=2, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsLOGOCAD_SaveFile
    Implements IAction

    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run

        Try
            If Me.LogoCAD Is Nothing OrElse Me.LogoCAD.Length = 0 Then Throw New ApplicationException(My.Resources.Language.GLOBAL_LOGOCAD_MISSING)

            Dim oLogoCAD As GaldaBex.clsLogoCAD
            oLogoCAD = context.Variable.Get(Me.LogoCAD)
            ' Reached when the lookup yields Nothing, for example when no earlier action stored an
            ' object under this name.
            If oLogoCAD Is Nothing Then Throw New ApplicationException(My.Resources.Language.GLOBAL_LOGOCAD_OBJECT_ERROR)

            Dim strFilePath As String
            strFilePath = context.Variable.Resolve(Me.FilePath)

            ' An empty or malformed path also makes File.Exists return False, so it fails here
            ' rather than inside SaveDoc; the message adds the resolved path in parentheses.
            If File.Exists(strFilePath) = False Then Throw New ApplicationException(My.Resources.Language.FILE_OPEN_MESSAGE_SOURCEFILE_MISSING & " (" & strFilePath & ")")

            oLogoCAD.SaveDoc(strFilePath)

        Catch ex As Exception
            ' Rewraps every failure, including the checks above, as an ApplicationException that
            ' carries only the message.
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
    <DisplayName("FILE_SAVE_SOURCEPATH_TITLE")>
    <Description("FILE_SAVE_SOURCEPATH_DESCRIPTION")>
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

End Class
