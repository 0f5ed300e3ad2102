' Closes every document held by a LogoCAD object that an earlier action stored in the run
' context's variables, saving them first or not. Run reads the variable name from LogoCAD, fetches
' the object stored under that name, turns the SaveFiles option into a Boolean and passes it to
' CloseAllDocs.
Imports QuateTor.Interfaces
Imports System.ComponentModel

<Action("{763C38E2-8697-4655-9A40-77B55FEF3A98}", Name:="LOGOCAD_CloseAllFile", Title:="CLOSE_ALL_FILE_TITLE", Description:="CLOSE_ALL_FILE_DESCRIPTION", Category:="CLOSE_FILE_CATEGORY", Position:=2, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsLOGOCAD_CloseAllFiles
    Implements IAction

#Region " IAction "

    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run

        Try
            ' An empty name is rejected before any lookup, so a blank property never reaches
            ' context.Variable.Get.
            If Me.LogoCAD Is Nothing OrElse Me.LogoCAD.Length = 0 Then Throw New ApplicationException(My.Resources.Language.GLOBAL_LOGOCAD_MISSING)

            Dim oLogoCAD As GaldaBex.clsLogoCAD
            oLogoCAD = context.Variable.Get(Me.LogoCAD)
            If oLogoCAD Is Nothing Then Throw New ApplicationException(My.Resources.Language.GLOBAL_LOGOCAD_OBJECT_ERROR)

            Dim bSaveFiles As Boolean
            ' CStr turns the Boolean into "True" or "False" before Resolve; CBool converts the
            ' result back and throws if it is not Boolean or numeric text.
            bSaveFiles = CBool(context.Variable.Resolve(CStr(Me.SaveFiles)))

            oLogoCAD.CloseAllDocs(bSaveFiles)

        Catch ex As Exception
            Throw New ApplicationException(ex.Message)
        End Try

    End Sub

#End Region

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

    ''' <summary>
    ''' The initializer, not the DefaultValue attribute, gives new instances True, so the two must
    ''' be kept equal.
    ''' </summary>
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
