' Collects the user names of one vault into a context variable. Run takes the vault object from
' the variable named by EPDM and enumerates either the logged-in users or all users through the
' vault's user manager. It keeps only names whose vault matches, then stores the list under the
' name held in UserList.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports EPDM.Interop.epdm

''' <summary>
''' Get the list of users of the given vault
''' </summary>
<Action("{160F9108-2ED5-4404-BD47-4C88CCDDB148}",
        Name:="EPDM_LoginInfo",
        Title:="TOOL_LOGIN_LIST_TITLE",
        Description:="TOOL_LOGIN_LIST_DESCRIPTION",
        Category:="Global_Category_Tools",
        Position:=1,
        AllowSubAction:=False,
        UseTimeout:=True)>
Public Class clsEPDM_LoginList
    Implements IAction

#Region "Properties"

    ''' <summary>
    ''' Holds the name of the context variable that carries the vault object, not the vault's own
    ''' name.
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
    ''' Names the output variable; Run stores a List(Of String) under it, which may be empty.
    ''' </summary>
    <CategoryOrder("Global_Category_Output", 2)>
    <DisplayName("TOOL_LOGIN_LIST_LIST_TITLE")>
    <Description("TOOL_LOGIN_LIST_LIST_DESCRIPTION")>
    <PropertyOrder(0)>
    <Variable(True)>
    Public Property UserList As String = String.Empty

    ''' <summary>
    ''' True switches Run from the full user list to the logged-in users only.
    ''' </summary>
    <CategoryOrder("Global_Category_Options", 3)>
    <DisplayName("TOOL_LOGIN_LIST_ONLY_LOGGEDIN_TITLE")>
    <Description("TOOL_LOGIN_LIST_ONLY_LOGGEDIN_DESCRIPTION")>
    <DefaultValue(False)>
    <PropertyOrder(0)>
    <Variable(True)>
    Public Property OnlyLoggedIN As Boolean = False

#End Region

    Public Sub Run(context As Interfaces.IRunContext, options As Interfaces.IRunOptions) Implements Interfaces.IAction.Run

        Dim users = New List(Of String)()
        Dim vault As IEdmVault10
        Dim userMgr As IEdmUserMgr5
        Dim user As IEdmUser7
        Dim retName As String = String.Empty
        Dim retVault As String = String.Empty

        Try

            If EPDM Is Nothing OrElse EPDM.Length = 0 Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMMissing)
            End If

            vault = context.Variable.Get(EPDM)
            If vault Is Nothing Then Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMObjectError)

            userMgr = vault.CreateUtility(EdmUtility.EdmUtil_UserMgr)

            If OnlyLoggedIN Then
                ' Positions are requested for this vault's name, yet each entry is still checked
                ' against retVault below.
                Dim userPosEnum = userMgr.GetFirstLoggedInUserPosition(vault.Name)

                Do Until userPosEnum.IsNull
                    userMgr.GetNextLoggedInUser(userPosEnum, retName, "", retVault, "")

                    ' The comparison is case-sensitive, so a vault name that differs only in case
                    ' is dropped.
                    If retVault = vault.Name Then
                        users.Add(retName)
                    End If

                Loop
            Else
                Dim userPosEnum = userMgr.GetFirstUserPosition()

                Do Until userPosEnum.IsNull
                    user = userMgr.GetNextUser(userPosEnum)
                    ' Each returned user is kept only if its vault name equals this vault's name
                    ' exactly.
                    If user.Vault.Name = vault.Name Then users.Add(user.Name)
                Loop
            End If

            context.Variable.Set(UserList, users)

        Catch ex As Exception
            ' Any failure, including the two checks at the top, is rethrown with its message only;
            ' the original exception type and inner chain do not carry over.
            Throw New ApplicationException(ex.Message)
        End Try

    End Sub

End Class
