' Sends a titled message to a vault user, a user group, or both, chosen by one name. Run takes the
' vault object from the context variable named by EPDM and resolves the recipient, title and body
' text through the context. It then asks the vault's user manager for both a user and a group with
' that name.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports EPDM.Interop.epdm

''' <summary>
''' Send a user notification.
''' </summary>
<Action("{FAC9B98E-E1DD-4667-A09B-B0E899D539F9}",
        Name:="EPDM_SendNotification",
        Title:="TOOL_SEND_NOTIFICATION_TITLE",
        Description:="TOOL_SEND_NOTIFICATION_DESCRIPTION",
        Category:="Global_Category_Tools",
        Position:=1,
        AllowSubAction:=False,
        UseTimeout:=True)>
Public Class clsEPDM_Send_Notification
    Implements IAction

#Region "Properties"

    ''' <summary>
    ''' Names the context variable holding the vault object; an empty value stops Run before any
    ''' lookup.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Global_EPDM_DefaultValue")>
    <Description("Global_EPDM_Description")>
    <DefaultValue("PDMP")>
    <PropertyOrder(0)>
    <Required>
    <Variable(True)>
    Public Property EPDM As String = "PDMP"

    ''' <summary>
    ''' This one name is looked up both as a user and as a group.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("TOOL_SEND_NOTIFICATION_RECIPIENT_TITLE")>
    <Description("TOOL_SEND_NOTIFICATION_RECIPIENT_DESCRIPTION")>
    <PropertyOrder(1)>
    <Required>
    <Variable(False)>
    Public Property Recipient As String = String.Empty

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("TOOL_SEND_NOTIFICATION_TITLE_TITLE")>
    <Description("TOOL_SEND_NOTIFICATION_TITLE_DESCRIPTION")>
    <PropertyOrder(2)>
    <Required>
    <Variable(False)>
    Public Property Title As String = String.Empty

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("TOOL_SEND_NOTIFICATION_BODY_TITLE")>
    <Description("TOOL_SEND_NOTIFICATION_BODY_DESCRIPTION")>
    <PropertyOrder(3)>
    <Required>
    <Variable(False)>
    Public Property Body As String = String.Empty

#End Region

    Public Sub Run(context As Interfaces.IRunContext, options As Interfaces.IRunOptions) Implements Interfaces.IAction.Run

        Try

            If EPDM Is Nothing OrElse EPDM.Length = 0 Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMMissing)
            End If

            Dim vault As IEdmVault10 = context.Variable.Get(EPDM)
            If vault Is Nothing Then Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMObjectError)

            ' The three text properties go through Resolve, while EPDM is used directly as a
            ' variable name.
            Dim recipientName As String = context.Variable.Resolve(Recipient)
            Dim bodyText As String = context.Variable.Resolve(Body)
            Dim titleText As String = context.Variable.Resolve(Title)

            Dim userManager As IEdmUserMgr5 = vault.CreateUtility(EdmUtility.EdmUtil_UserMgr)

            ' When a user and a group share the name, both receive the message; when neither
            ' exists, Run returns without error and nothing is sent.
            Dim u As IEdmUser5 = userManager.GetUser(recipientName)
            If Not u Is Nothing Then u.SendMsg(titleText, bodyText)

            Dim g As IEdmUserGroup5 = userManager.GetUserGroup(recipientName)
            If Not g Is Nothing Then g.SendMsg(titleText, bodyText, True)

        Catch ex As Exception
            ' The error is rewrapped with its message alone, so callers always see an
            ' ApplicationException, whatever the source error was.
            Throw New ApplicationException(ex.Message)
        End Try

    End Sub

End Class
