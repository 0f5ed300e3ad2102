' Sends a fixed sequence of ME10 commands over a DDE connection to reduce a drawing to its model
' geometry. Run looks up the DdeClient stored under the Connection name in the run context and
' resolves the per-command timeout. It then issues each command in turn, waiting for each to
' return before sending the next. Any failure, including a missing connection, surfaces as an
' ApplicationException that carries only the original message.
Imports System.ComponentModel
Imports NDde.Client
Imports QuateTor.Interfaces

<QuateTor.Interfaces.ActionAttribute("{C5894EA5-5862-40D6-AD96-E9138375972B}", Name:="ME10_ModelFreistellen", Title:="ME10_REDUCETOMODEL_TITLE", Description:="ME10_REDUCETOMODEL_DESCRITPION", Category:="ME10_REDUCETOMODEL_CATEGORY", Position:=2, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsME10ModelFreistellen
    Implements QuateTor.Interfaces.IAction

    <QuateTor.Interfaces.CategoryOrderAttribute("GLOBAL_CATEGORY_INPUT", QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.First)>
    <QuateTor.Interfaces.PropertyOrderAttribute(0)>
    <DisplayName("ME10_CONNECTION")>
    <Description("ME10_CONNECTION_DESCRIPTION")>
    <DefaultValue("ME10")>
    <QuateTor.Interfaces.RequiredAttribute()>
    <QuateTor.Interfaces.VariableAttribute(True)>
    Public Property Connection As String = "ME10"

    <QuateTor.Interfaces.CategoryOrderAttribute("GLOBAL_CATEGORY_INPUT", QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.First)>
    <QuateTor.Interfaces.PropertyOrderAttribute(0)>
    <DisplayName("ME10_TIMEOUT")>
    <Description("ME10_TIMEOUT_DESCRIPTION")>
    <QuateTor.Interfaces.RequiredAttribute()>
    <QuateTor.Interfaces.VariableAttribute(False)>
    Public Property Timeout As String = "60000"

    Public Sub Run(context As QuateTor.Interfaces.IRunContext, options As QuateTor.Interfaces.IRunOptions) Implements QuateTor.Interfaces.IAction.Run
        Try

            ' An empty or unset name is rejected before any lookup, so ME10Connection.Get never
            ' sees it.
            If Me.Connection Is Nothing OrElse Me.Connection.Length = 0 Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_ME10_MISSING)
            End If
            ' DirectCast throws if the stored object is not a DdeClient. A Nothing result falls to
            ' the check below instead.
            Dim ME10 = DirectCast(ME10Connection.Get(context, Me.Connection), DdeClient)
            If ME10 Is Nothing Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_ME10_OBJECT_ERROR)
            End If

            ' Resolved through the context so Timeout may name a variable. The default 60000 gives
            ' each Execute call its own 60-second limit, not one shared by the whole sequence.
            Dim Timeout = CLng(context.Variable.Resolve(Me.Timeout))

            ' If any command throws, the ones after it are not sent and the drawing is left partly
            ' processed.
            ME10.Execute("DELETE_HATCH ALL CONFIRM", Timeout)
            ME10.Execute("DELETE SELECT ALL SUBTRACT", Timeout)
            ME10.Execute("WHITE CYAN RED CONFIRM", Timeout)
            ME10.Execute("END", Timeout)
            ME10.Execute("DELETE SELECT TEXTS ALL CONFIRM", Timeout)
            ME10.Execute("END", Timeout)
            ME10.Execute("DRAWING_SCALE 1", Timeout)
            ME10.Execute("WINDOW FIT", Timeout)
            ' The temporary part 'bspli' created here is deleted by that same name after
            ' CONVERT_SPLINE. These steps must keep this order, and the name must match the later
            ' DELETE.
            ME10.Execute("INIT_PART 'bspli'", Timeout)
            ME10.Execute("BSPLINE 0,0 1,1 2,3", Timeout)
            ME10.Execute("END", Timeout)
            ME10.Execute("EDIT_PART TOP", Timeout)
            ME10.Execute("CONVERT_SPLINE MAX_RADIUS 0 GLOBAL ALL", Timeout)
            ME10.Execute("END", Timeout)
            ME10.Execute("DELETE 'bspli'", Timeout)
            ' The three cleanup commands share the tolerance 0.5, so changing it means changing
            ' all three strings.
            ME10.Execute("CLEAN_CLOSE_POINTS 0.5 CONFIRM", Timeout)
            ME10.Execute("CLEAN_STAGGERED_GEOMETRY 0.5 CONFIRM", Timeout)
            ME10.Execute("CLEAN_DUPLICATE_GEOMETRY 0.5 CONFIRM", Timeout)
            ME10.Execute("CHANGE_COLOR", Timeout)
            ME10.Execute("GREEN SELECT ALL SUBTRACT CYAN RED CONFIRM END", Timeout)

        Catch ex As Exception
            ' Rewrapping keeps only the message text of the original exception.
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub

End Class
