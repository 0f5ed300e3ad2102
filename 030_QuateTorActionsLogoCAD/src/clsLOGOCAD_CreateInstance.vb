' Creates a new LogoCAD object and stores it in the run context's variables under the name given
' by LogoCAD. Later actions look it up by that name, so this action has to run before them with
' the same name.
Imports QuateTor.Interfaces
Imports System.ComponentModel

<Action("{EE1639CB-1161-44FE-B527-E4637398B626}", Name:="LOGOCAD_CreateInstance", Title:="OPEN_LOGOCAD_TITLE", Description:="OPEN_LOGOCAD_DESCRIPTION", Category:="OPEN_LOGOCAD_CATEGORY", Position:=2, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsLOGOCAD_CreateInstance
    Implements IAction

    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run

        Try

            ' Checks the backing field, which holds the same value the LogoCAD property returns.
            If msLogoCAD Is Nothing OrElse msLogoCAD.Length = 0 Then Throw New ApplicationException(My.Resources.Language.GLOBAL_LOGOCAD_MISSING)

            Dim oLogoCAD As GaldaBex.clsLogoCAD
            oLogoCAD = New GaldaBex.clsLogoCAD

            context.Variable.Set(Me.LogoCAD, oLogoCAD)

        Catch ex As Exception
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub

    Private msLogoCAD As String = "LogoCAD"
    <Category("GLOBAL_CATEGORY_OUTPUT")>
    <DisplayName("GLOBAL_LOGOCAD")>
    <Description("GLOBAL_LOGOCAD_DESCRIPTION")>
    <DefaultValue("LogoCAD")>
    <RequiredAttribute()>
    <VariableAttribute(True)>
    Public Property LogoCAD As String
        Get
            Return msLogoCAD
        End Get
        Set(value As String)
            msLogoCAD = value
        End Set
    End Property

End Class
