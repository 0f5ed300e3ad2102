' Defines a workflow action that collects database connection settings and publishes them as one
' variable for later database actions. Run resolves the text settings through the run context's
' variables and copies the password into a SecureString. It stores everything as a dictionary
' under the variable named by the Datasource property. The job-creation action reads that
' dictionary back by the same keys, so these key names must stay in step with it.
Imports System.ComponentModel
Imports QuateTor.Interfaces

<Action("{6953825A-0C3F-456A-9DAF-3DE5D3C3EC75}", Name:="Datasource", Title:="Datasource_Title", Description:="Datasource_Description", Category:="SqlCommand_Category", Position:=1, AllowSubAction:=False)>
Public Class Datasource
    Implements IAction

    ''' <summary>
    ''' The defaults point at a LocalDB instance with empty credentials and integrated security off.
    ''' Datasource starts with the localized default variable name.
    ''' </summary>
    Public Sub New()
        Me.Connector = DatasourceConnector.MicrosoftSqlServer
        Me.Provider = ""
        Me.Server = "(LocalDB)\MSSQLLocalDB"
        Me.Database = "NordeVo"
        Me.IntegratedSecurity = False
        Me.User = ""
        Me.Password = ""
        Me.Datasource = My.Resources.Language.Datasource_Datasource_DefaultValue
    End Sub

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Datasource_Connector_DisplayName")>
    <Description("Datasource_Connector_Description")>
    <DefaultValue(DatasourceConnector.MicrosoftSqlServer)>
    <PropertyOrder(1)>
    Public Property Connector As DatasourceConnector

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Datasource_Provider_DisplayName")>
    <Description("Datasource_Provider_Description")>
    <PropertyOrder(2)>
    <Variable(False)>
    Public Property Provider As String

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Datasource_Server_DisplayName")>
    <Description("Datasource_Server_Description")>
    <PropertyOrder(3)>
    <Variable(False)>
    Public Property Server As String

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Datasource_Database_DisplayName")>
    <Description("Datasource_Database_Description")>
    <PropertyOrder(4)>
    <Variable(False)>
    Public Property Database As String

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Datasource_IntegratedSecurity_DisplayName")>
    <Description("Datasource_IntegratedSecurity_Description")>
    <PropertyOrder(5)>
    Public Property IntegratedSecurity As Boolean

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Datasource_User_DisplayName")>
    <Description("Datasource_User_Description")>
    <PropertyOrder(6)>
    <Variable(False)>
    Public Property User As String

    ''' <summary>
    ''' PasswordPropertyText masks the value in the property grid, and Run turns the resolved text
    ''' into a SecureString.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Datasource_Password_DisplayName")>
    <Description("Datasource_Password_Description")>
    <PropertyOrder(7)>
    <Variable(False)>
    <PasswordPropertyText(True)>
    Public Property Password As String

    ''' <summary>
    ''' Holds the name of the output variable, not a value. Run refuses to execute when it is empty.
    ''' </summary>
    <CategoryOrder("Global_Category_Output", 2)>
    <DisplayName("Datasource_Datasource_DisplayName")>
    <Description("Datasource_Datasource_Description")>
    <DefaultValue("Datasource_Datasource_DefaultValue")>
    <Required()>
    <Variable(True)>
    <PropertyOrder(1)>
    Public Property Datasource As String

    ''' <summary>
    ''' Members start at 1, and Run stores the number rather than the name, so Odbc is stored as 3.
    ''' </summary>
    Public Enum DatasourceConnector
        <Description("Datasource_Connector_Enum_MicrosoftSqlServer")>
        MicrosoftSqlServer = 1

        <Description("Datasource_Connector_Enum_OleDb")>
        OleDb = 2

        <Description("Datasource_Connector_Enum_Odbc")>
        Odbc = 3
    End Enum

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        If String.IsNullOrEmpty(Me.Datasource) Then
            Throw New ApplicationException(My.Resources.Language.Datasource_Run_NoDatasourceVariable)
        End If

        ' Connector and IntegratedSecurity are stored as given. The text settings are resolved
        ' here, so any variable references in them take their values at the moment this action
        ' runs.
        Dim values As Dictionary(Of String, Object) = New Dictionary(Of String, Object) From {
        {"Connector", CInt(Me.Connector)},
        {"Server", context.Variable.Resolve(Me.Server)},
        {"Database", context.Variable.Resolve(Me.Database)},
        {"IntegratedSecurity", Me.IntegratedSecurity},
        {"User", context.Variable.Resolve(Me.User)},
        {"Provider", context.Variable.Resolve(Me.Provider)}
    }


        ' The resolved password is appended one character at a time, so the dictionary holds it
        ' only as a SecureString. An empty resolved password gives an empty SecureString.
        Dim secPWD As New System.Security.SecureString

        For Each c In context.Variable.Resolve(Me.Password)
            secPWD.AppendChar(c)
        Next

        values.Add("Password", secPWD)

        context.Variable.Set(Me.Datasource, values)
    End Sub
End Class
