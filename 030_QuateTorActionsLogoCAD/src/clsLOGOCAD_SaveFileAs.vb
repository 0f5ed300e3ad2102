' Saves the document of a stored LogoCAD object to a new path in a chosen output format. Run
' fetches the object by the name in LogoCAD, resolves TargetPath and Format through the context,
' creates the target's folder when it is missing and then calls SaveAs with the path and the
' format. Unlike the other file actions, it does not require the target file to exist.
Imports QuateTor.Interfaces
Imports System.IO
Imports System.ComponentModel


<Action("{CA5F84C1-C655-4E45-A565-669F38FB0DB6}", Name:="LOGOCAD_SaveFileAs", Title:="SAVEAS_FILE_TITLE", Description:="SAVEAS_FILE_DESCRIPTION", Category:="SAVEAS_FILE_CATEGORY", Position:=2, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsLOGOCAD_SaveFileAs
    Implements IAction

    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run

        Try
            If Me.LogoCAD Is Nothing OrElse Me.LogoCAD.Length = 0 Then Throw New ApplicationException(My.Resources.Language.GLOBAL_LOGOCAD_MISSING)

            Dim oLogoCAD As GaldaBex.clsLogoCAD
            oLogoCAD = context.Variable.Get(Me.LogoCAD)
            If oLogoCAD Is Nothing Then Throw New ApplicationException(My.Resources.Language.GLOBAL_LOGOCAD_OBJECT_ERROR)

            Dim strTargetPath As String
            strTargetPath = context.Variable.Resolve(Me.TargetPath)

            Dim eFormat As GaldaBex.clsLogoCAD.eOutPutFormat
            ' CStr on an enum yields its underlying number as text, so the resolved text must be
            ' an integer for CInt; CType then casts it without checking that the number is a
            ' defined member.
            eFormat = CType(CInt(context.Variable.Resolve(CStr(Me.Format))), GaldaBex.clsLogoCAD.eOutPutFormat)

            ' For "C:\out\plan" the folder "C:\out" is checked and created if absent. A bare file
            ' name gives an empty folder string and a root path gives Nothing; CreateDirectory
            ' throws on both, which ends in the invalid-path message.
            If Directory.Exists(Path.GetDirectoryName(strTargetPath)) = False Then
                Try
                    Directory.CreateDirectory(Path.GetDirectoryName(strTargetPath))
                Catch ex As Exception
                    ' Replaces the creation error with a fixed message; the outer Catch then
                    ' rewraps it as an ApplicationException.
                    Throw New Exception(My.Resources.Language.SAVEAS_TARGETPATH_INVALID)
                End Try

            End If

            oLogoCAD.SaveAs(strTargetPath, eFormat)

        Catch ex As Exception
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

    Private _TargetPath As String = String.Empty
    <Category("GLOBAL_CATEGORY_INPUT")>
    <DisplayName("SAVEAS_TARGETPATH_TITLE")>
    <Description("SAVEAS_TARGETPATH_DESCRIPTION")>
    <DefaultValue("")>
    <RequiredAttribute()>
    <VariableAttribute(False)>
    Public Property TargetPath As String
        Get
            Return _TargetPath
        End Get
        Set(value As String)
            _TargetPath = value
        End Set
    End Property

    Private _Format As GaldaBex.clsLogoCAD.eOutPutFormat = GaldaBex.clsLogoCAD.eOutPutFormat.Electrical
    <Category("GLOBAL_CATEGORY_INPUT")>
    <DisplayName("SAVEAS_FORMAT_TITLE")>
    <Description("SAVEAS_FORMAT_DESCRIPTION")>
    <DefaultValue(GaldaBex.clsLogoCAD.eOutPutFormat.Electrical)>
    <RequiredAttribute()>
    Public Property Format As GaldaBex.clsLogoCAD.eOutPutFormat
        Get
            Return _Format
        End Get
        Set(value As GaldaBex.clsLogoCAD.eOutPutFormat)
            _Format = value
        End Set
    End Property


End Class
