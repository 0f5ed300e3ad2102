Imports System.ComponentModel
Imports NDde.Client
Imports QuateTor.Interfaces

''' <summary>
''' Registers the class as an action with a fixed GUID, with sub-actions disallowed and a timeout in
''' use.
''' </summary>
<QuateTor.Interfaces.ActionAttribute("{229297F7-8489-443A-B1F5-FC21E5F46203}", Name:="ME10_SendCommand", Title:="ME10_SENDCOMMAND_TITLE", Description:="ME10_SENDCOMMAND_DESCRITPION", Category:="ME10_SENDCOMMAND_CATEGORY", Position:=2, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsME10SendCommand
    Implements QuateTor.Interfaces.IAction

    ''' <summary>
    ''' The same connection-name property as the other ME10 actions. Run rejects Nothing or empty
    ''' and passes any other value to ME10Connection.Get.
    ''' </summary>
    <QuateTor.Interfaces.CategoryOrderAttribute("GLOBAL_CATEGORY_INPUT", QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.First)>
    <QuateTor.Interfaces.PropertyOrderAttribute(0)>
    <DisplayName("ME10_CONNECTION")>
    <Description("ME10_CONNECTION_DESCRIPTION")>
    <DefaultValue("ME10")>
    <QuateTor.Interfaces.RequiredAttribute()>
    <QuateTor.Interfaces.VariableAttribute(True)>
    Public Property Connection As String = "ME10"

    ''' <summary>
    ''' Despite its name, this holds the command text; its display name is ME10_COMMAND. Run
    ''' resolves it and sends the result as the whole DDE command.
    ''' </summary>
    <QuateTor.Interfaces.CategoryOrderAttribute("GLOBAL_CATEGORY_INPUT", QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.First)>
    <QuateTor.Interfaces.PropertyOrderAttribute(0)>
    <DisplayName("ME10_COMMAND")>
    <Description("ME10_COMMAND_DESCRIPTION")>
    <QuateTor.Interfaces.RequiredAttribute()>
    <QuateTor.Interfaces.VariableAttribute(False)>
    Public Property SaveFilePath As String = ""

    <QuateTor.Interfaces.CategoryOrderAttribute("GLOBAL_CATEGORY_INPUT", QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.First)>
    <QuateTor.Interfaces.PropertyOrderAttribute(0)>
    <DisplayName("ME10_TIMEOUT")>
    <Description("ME10_TIMEOUT_DESCRIPTION")>
    <QuateTor.Interfaces.RequiredAttribute()>
    <QuateTor.Interfaces.VariableAttribute(False)>
    Public Property Timeout As String = "60000"

    ''' <summary>
    ''' Sends exactly one command. Nothing is quoted, escaped or wrapped, so the resolved text must
    ''' already be a complete ME10 command.
    ''' </summary>
    Public Sub Run(context As QuateTor.Interfaces.IRunContext, options As QuateTor.Interfaces.IRunOptions) Implements QuateTor.Interfaces.IAction.Run
        Try

            ' Checked first so that a missing name reports GLOBAL_ME10_MISSING instead of reaching
            ' ME10Connection.Get.
            If Me.Connection Is Nothing OrElse Me.Connection.Length = 0 Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_ME10_MISSING)
            End If
            ' The named variable must hold a DdeClient. Any other type throws InvalidCastException
            ' here; an unset one is filled with a new connection to the ME10 service.
            Dim ME10 = DirectCast(ME10Connection.Get(context, Me.Connection), DdeClient)
            If ME10 Is Nothing Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_ME10_OBJECT_ERROR)
            End If

            ' Must resolve to whole milliseconds, for example "60000" for one minute. Non-numeric
            ' text throws here.
            Dim Timeout = CLng(context.Variable.Resolve(Me.Timeout))

            Dim command As String = String.Empty

            command = context.Variable.Resolve(Me.SaveFilePath)

            ' Execute blocks until ME10 accepts the command or the timeout runs out. Any error it
            ' raises, a timeout included, reaches the Catch below.
            ME10.Execute(command, Timeout)

        Catch ex As Exception
            ' Every failure leaves as ApplicationException carrying only the message.
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub

End Class
