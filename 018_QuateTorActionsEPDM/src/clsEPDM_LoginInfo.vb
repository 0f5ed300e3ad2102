' Looks up a vault user by name and copies selected account details into workflow variables. Run
' gets the vault object from the variable named by EPDM, creates the user manager, resolves Name
' and asks for that user. Each output property names a variable, and only outputs whose variable
' name is not empty are written. When no user comes back, every output stays untouched and no
' error is raised. Other failures become an ApplicationException with the original message.
Imports System.ComponentModel
Imports EPDM.Interop.epdm
Imports QuateTor.Interfaces
Imports QuateTor.Actions

<[Action]("{B928EBA7-6A4A-44C3-8E07-F2CEB0D695DA}",
        Name:="EPDM_LoginInfo",
        Title:="TOOL_LOGIN_INFO_TITLE",
        Description:="TOOL_LOGIN_INFO_DESCRIPTION",
        Category:="Global_Category_Tools",
        Position:=1,
        AllowSubAction:=False,
        UseTimeout:=True)>
Public Class clsEPDM_LoginInfo
    Implements IAction

    ''' <summary>
    ''' Starts empty, so Run throws the missing-vault message until a variable name is assigned.
    ''' </summary>
    Private _EPDM As String = String.Empty
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Global_EPDM_DefaultValue")>
    <Description("Global_EPDM_Description")>
    <DefaultValue("PDMP")>
    <PropertyOrder(0)>
    <Required>
    <Variable(True)>
    Public Property EPDM() As String
        Get
            Return _EPDM
        End Get
        Set(ByVal value As String)
            _EPDM = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the user's login name, which Run resolves before the lookup.
    ''' </summary>
    Private _Name As String = String.Empty
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("TOOL_LOGIN_INFO_NAME_TITLE")>
    <Description("TOOL_LOGIN_INFO_NAME_DESCRIPTION")>
    <PropertyOrder(1)>
    <Required>
    <Variable(False)>
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    ''' <summary>
    ''' Like the other output fields, this holds a variable name, and leaving it empty makes Run
    ''' skip this detail.
    ''' </summary>
    Private _FullName As String = String.Empty
    <CategoryOrder("Global_Category_Output", 2)>
    <DisplayName("TOOL_LOGIN_INFO_FULLNAME_TITLE")>
    <Description("TOOL_LOGIN_INFO_FULLNAME_DESCRIPTION")>
    <PropertyOrder(0)>
    <Variable(True)>
    Public Property FullName() As String
        Get
            Return _FullName
        End Get
        Set(ByVal value As String)
            _FullName = value
        End Set
    End Property

    Private _Initials As String = String.Empty
    <CategoryOrder("Global_Category_Output", 2)>
    <DisplayName("TOOL_LOGIN_INFO_INITIALS_TITLE")>
    <Description("TOOL_LOGIN_INFO_INITIALS_DESCRIPTION")>
    <PropertyOrder(1)>
    <Variable(True)>
    Public Property Initials() As String
        Get
            Return _Initials
        End Get
        Set(ByVal value As String)
            _Initials = value
        End Set
    End Property

    Private _UserData As String = String.Empty
    <CategoryOrder("Global_Category_Output", 2)>
    <DisplayName("TOOL_LOGIN_INFO_USERDATA_TITLE")>
    <Description("TOOL_LOGIN_INFO_USERDATA_DESCRIPTION")>
    <PropertyOrder(2)>
    <Variable(True)>
    Public Property UserData() As String
        Get
            Return _UserData
        End Get
        Set(ByVal value As String)
            _UserData = value
        End Set
    End Property

    Private _Email As String = String.Empty
    <CategoryOrder("Global_Category_Output", 2)>
    <DisplayName("LoginInfo_Email_DisplayName")>
    <Description("LoginInfo_Email_Description")>
    <PropertyOrder(3)>
    <Variable(True)>
    Public Property Email() As String
        Get
            Return _Email
        End Get
        Set(ByVal value As String)
            _Email = value
        End Set
    End Property

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Try
            If Me.EPDM Is Nothing OrElse Me.EPDM.Length = 0 Then Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMMissing)

            ' The vault object is cast to IEdmVault10. An object without that interface makes
            ' CType throw, and the outer handler rewraps the error.
            Dim vault As IEdmVault10 = CType(context.Variable.Get(Me.EPDM), IEdmVault10)
            If vault Is Nothing Then Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMObjectError)
            ' The user manager is created from the vault on each run and used only for this single
            ' lookup.
            Dim UserMgr As IEdmUserMgr5 = CType(vault.CreateUtility(EdmUtility.EdmUtil_UserMgr), IEdmUserMgr5)
            Dim MyName As String = context.Variable.Resolve(Me.Name)
            Dim EPDMUser As IEdmUser10 = CType(UserMgr.GetUser(MyName), IEdmUser10)
            ' When GetUser returns Nothing, Run ends quietly, with no output written and no error.
            If Not EPDMUser Is Nothing Then
                ' Each check tests the variable name itself, not a resolved value, so an empty
                ' name means the caller does not want this field.
                If Not String.IsNullOrEmpty(Me.FullName) Then
                    context.Variable.Set(Me.FullName, EPDMUser.FullName)
                End If
                If Not String.IsNullOrEmpty(Me.Initials) Then
                    context.Variable.Set(Me.Initials, EPDMUser.Initials)
                End If
                If Not String.IsNullOrEmpty(Me.UserData) Then
                    context.Variable.Set(Me.UserData, EPDMUser.UserData)
                End If
                If Not String.IsNullOrEmpty(Me.Email) Then
                    context.Variable.Set(Me.Email, EPDMUser.Email)
                End If
            End If

        Catch ex As Exception
            ' A failed cast or user lookup surfaces here as an ApplicationException that carries
            ' only the original message.
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub

End Class
