' Logs in to a vault and publishes the connection for the other actions. Run resolves the vault
' name, user and password from the context variables, creates an EdmVault5, and logs in either
' automatically or with the given user and password. The connected vault is stored under the
' variable named by EPDM, which is where the other actions in this project read it with
' context.Variable.Get. When a RootFolderPath name is given, the vault's root folder path is
' stored there too.
Imports QuateTor.Interfaces
Imports EPDM.Interop.epdm
Imports System.ComponentModel

<Action("{F3E819C0-1471-451F-833F-BDD2A7B8E706}", Name:="EPDM verbinden", Title:="Login_Title", Description:="Login_Description", Category:="Global_Category_Connection", Position:=1, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsEPDM_IDFromFilename
    Implements IAction

#Region "Eingäbe Parameter"

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Login_Vault_Title")>
    <Description("Login_Vault_Description")>
    <PropertyOrder(1)>
    <Required>
    <Variable(False)>
    Public Property Vaultname As String = String.Empty

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Login_User_Title")>
    <Description("Login_User_Description")>
    <PropertyOrder(2)>
    <Variable(False)>
    Public Property Username As String = String.Empty


    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Login_Password_Title")>
    <Description("Login_Password_Description")>
    <PropertyOrder(3)>
    <Variable(False)>
    <PasswordPropertyText(True)>
    Public Property Password As String = String.Empty
#End Region

#Region "Eingäbe Optionen"
    <CategoryOrder("Global_Category_Options", 2)>
    <DisplayName("Login_AutoLogin_Title")>
    <Description("Login_AutoLogin_Description")>
    <DefaultValue(False)>
    <PropertyOrder(0)>
    Public Property AutoLogin As Boolean = False
#End Region

#Region "Ausgabe"
    ''' <summary>
    ''' Names the variable that receives the vault object; later actions must use the same name in
    ''' their EPDM input.
    ''' </summary>
    <CategoryOrder("Global_Category_Output", 3)>
    <DisplayName("Global_EPDM_DefaultValue")>
    <Description("Global_EPDM_Description")>
    <DefaultValue("PDMP")>
    <PropertyOrder(1)>
    <Required>
    <Variable(True)>
    Public Property EPDM As String = "PDMP"

    <CategoryOrder("Global_Category_Output", 3)>
    <DisplayName("Login_RootFolderPath_Title")>
    <Description("Login_RootFolderPath_Description")>
    <PropertyOrder(2)>
    <Variable(True)>
    Public Property RootFolderPath As String = String.Empty
#End Region

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Try
            If EPDM Is Nothing OrElse EPDM.Length = 0 Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMMissing)
            End If

            Dim sUsername As String = context.Variable.Resolve(Me.Username)
            Dim sPassword As String = context.Variable.Resolve(Me.Password)
            Dim sVaultname As String = context.Variable.Resolve(Me.Vaultname)

            Dim oVault As New EdmVault5

            If Me.AutoLogin Then
                ' Username and Password are not used here; only the vault name is passed, and 0
                ' gives no parent window.
                oVault.LoginAuto(context.Variable.Resolve(Me.Vaultname), 0)
            Else
                oVault.Login(sUsername, sPassword, sVaultname)
            End If

            context.Variable.Set(EPDM, oVault)
            ' The unresolved property text is checked: empty skips this output, otherwise the text
            ' itself is used as the variable name.
            If Not String.IsNullOrEmpty(Me.RootFolderPath) Then
                context.Variable.Set(Me.RootFolderPath, oVault.RootFolderPath)
            End If
        Catch ex As Exception
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub
End Class
