' Sends ME10 the current scale as text such as "1 : 2". Run resolves the property name and
' timeout, builds the scale string in an ME10 local variable, and then sends one command that uses
' INQ_SELECTED_ELEM with the quoted property name and CHANGE_TEXT with that string. Option Strict
' Off permits implicit narrowing and late binding in this file, although the conversions shown are
' explicit.
Option Strict Off
Imports QuateTor.Interfaces
<Action("{9EE97937-99DF-43A5-8A51-2D1DC9C0B2CB}", Name:="ME10_WriteSheetScaleProperty", Title:="ME10_PROPERTY_WRITESHEETSCALE_TITLE", Description:="ME10_PROPERTY_WRITESHEETSCALE_DESCRITPION", Category:="ME10_PROPERTY_WRITESHEETSCALE_CATEGORY", Position:=2, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsME10SheetScaleToProperty : Implements Interfaces.IAction

    Private _ME10 As String = "ME10"
    <Interfaces.CategoryOrder("GLOBAL_CATEGORY_INPUT", 1)>
    <System.ComponentModel.DisplayName("ME10_CONNECTION"), System.ComponentModel.Description("ME10_CONNECTION_DESCRIPTION")>
    <Interfaces.PropertyOrder(0)>
    <System.ComponentModel.DefaultValue("ME10")>
    <Interfaces.Required()>
    <Interfaces.Variable(True)>
    Public Property ME10 As String
        Get
            Return Me._ME10
        End Get
        Set(value As String)
            Me._ME10 = value
        End Set
    End Property

    ''' <summary>
    ''' _PropertyName starts empty. Its resolved value is the only text this action escapes before
    ''' quoting.
    ''' </summary>
    Private _PropertyName As String = ""
    <Interfaces.CategoryOrder("GLOBAL_CATEGORY_INPUT", 1)>
    <System.ComponentModel.DisplayName("ME10_PROPERTYNAME"), System.ComponentModel.Description("ME10_PROPERTYNAME_DESCRIPTION")>
    <Interfaces.PropertyOrder(0)>
    <Interfaces.Required()>
    <Interfaces.Variable(False)>
    Public Property PropertyName() As String
        Get
            Return Me._PropertyName
        End Get
        Set(ByVal value As String)
            Me._PropertyName = value
        End Set
    End Property

    Private _Timeout As String = "60000"
    <Interfaces.CategoryOrder("GLOBAL_CATEGORY_INPUT", 1)>
    <System.ComponentModel.DisplayName("ME10_TIMEOUT"), System.ComponentModel.Description("ME10_TIMEOUT_DESCRIPTION")>
    <Interfaces.PropertyOrder(0)>
    <Interfaces.Required()>
    <Interfaces.Variable(False)>
    Public Property Timeout() As String
        Get
            Return Me._Timeout
        End Get
        Set(ByVal value As String)
            Me._Timeout = value
        End Set
    End Property

    Public Sub Run(ByVal context As Interfaces.IRunContext,
                   ByVal options As Interfaces.IRunOptions) Implements Interfaces.IAction.Run


        Try

            If Me.ME10 Is Nothing OrElse Me.ME10.Length = 0 Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_ME10_MISSING)
            End If
            Dim pServer As NDde.Client.DdeClient = ME10Connection.Get(context, Me.ME10)
            If pServer Is Nothing Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_ME10_OBJECT_ERROR)
            End If

            Dim pPropertyName As String = String.Empty
            ' The name is placed inside single quotes in the final command, so its single
            ' quotes are doubled there.
            pPropertyName = context.Variable.Resolve(Me.PropertyName)

            ' Resolved after the property name, so a bad timeout throws only after that Resolve
            ' call. Each of the four Execute calls waits up to this long.
            Dim intTimeout As Long = CType(context.Variable.Resolve(Me.Timeout), Long)
            pServer.Execute("LOCAL mastab", CType(intTimeout, Integer))
            pServer.Execute("INQ_ENV 6", CType(intTimeout, Integer))
            ' Builds '1 : ' plus STR of 1 divided by the INQ 4 result read after INQ_ENV 6. For
            ' example, a result of 0.5 gives 1/0.5 = 2, so mastab becomes "1 : 2".
            pServer.Execute("LET mastab ('1 : '+STR (1/INQ 4))", CType(intTimeout, Integer))

            ' Reads mastab, so this must follow the LOCAL and LET above. INFOS takes the escaped
            ' name, and CHANGE_TEXT gets mastab together with the INQ 101 result inside the same
            ' command.
            pServer.Execute("INQ_SELECTED_ELEM GLOBAL INFOS ('" & pPropertyName.Replace("'", "''") & "') END CHANGE_TEXT mastab GLOBAL (INQ 101) END", CType(intTimeout, Integer))

        Catch ex As Exception
            ' Only the message is kept in the rethrown exception.
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub
End Class
