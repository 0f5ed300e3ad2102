' Runs one SQL query as a workflow action and stores the result table in a run variable. Run
' checks the statement and the output variable name, then resolves variables in the statement.
' When the resolved text ends in .sql, it loads the query from that file and resolves variables
' again. The Connector property chooses which IDatabase implementation builds the connection and
' executes the query. The connection is closed and disposed whether or not the query succeeds.
Imports System.ComponentModel
Imports QuateTor.Interfaces

<Obsolete("Use SqlCommandDatasource instead")>
<[Action]("{7305D336-1E9E-476B-B4D2-15B01FCFEC5B}", Name:="SQL Command", Title:="SqlCommand_Title", Description:="SqlCommand_Description", Category:="SqlCommand_Category", Position:=2, AllowSubAction:=False)>
Public Class SqlCommand
    Implements IAction

    ''' <summary>
    ''' Values start at 1, so the DefaultValue(1) on Connector means MicrosoftSqlServer.
    ''' </summary>
    Public Enum SqlConnector
        ''' <summary>
        ''' Microsoft SqlClient
        ''' </summary>
        <Description("SqlCommand_SqlConnector_Enum_MicrosoftSqlServer")> MicrosoftSqlServer = 1
        ''' <summary>
        ''' OleDb (any OLE-DB data provider)
        ''' </summary>
        <Description("SqlCommand_SqlConnector_Enum_OleDb")> OleDb = 2
        ''' <summary>
        ''' ODBC (Open Database Connectivity)
        ''' </summary>
        <Description("SqlCommand_SqlConnector_Enum_Odbc")> Odbc = 3
    End Enum

    ''' <summary>
    ''' Connector, Server, Database and IntegratedSecurity get the same values their DefaultValue
    ''' attributes declare, while Datatable gets its localized default name from the resources.
    ''' </summary>
    Public Sub New()
        Connector = SqlConnector.MicrosoftSqlServer
        Server = "(localdb)\MSSQLLocalDB"
        Database = "SOLROTIATools"
        IntegratedSecurity = True
        User = ""
        Password = ""
        SqlStatement = ""
        Datatable = My.Resources.Language.SqlCommand_Datatable_DefaultValue
    End Sub

    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.defaultbox)>
    <DisplayName("SqlCommand_Connector_DisplayName")>
    <Description("SqlCommand_Connector_Description")>
    <DefaultValue(1)>
    <PropertyOrder(1)>
    Public Property Connector As SqlConnector

    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.defaultbox)>
    <DisplayName("SqlCommand_Server_DisplayName")>
    <Description("SqlCommand_Server_Description")>
    <DefaultValue("(localdb)\MSSQLLocalDB")>
    <PropertyOrder(2)>
    <Required>
    <[Variable](False)>
    Public Property Server As String

    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.defaultbox)>
    <DisplayName("SqlCommand_Database_DisplayName")>
    <Description("SqlCommand_Database_Description")>
    <DefaultValue("SOLROTIATools")>
    <PropertyOrder(3)>
    <[Variable](False)>
    Public Property [Database] As String

    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.defaultbox)>
    <DisplayName("SqlCommand_IntegratedSecurity_DisplayName")>
    <Description("SqlCommand_IntegratedSecurity_Description")>
    <DefaultValue(True)>
    <PropertyOrder(4)>
    Public Property IntegratedSecurity As Boolean

    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.defaultbox)>
    <DisplayName("SqlCommand_User_DisplayName")>
    <Description("SqlCommand_User_Description")>
    <PropertyOrder(5)>
    <[Variable](False)>
    Public Property User As String

    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.defaultbox)>
    <DisplayName("SqlCommand_Password_DisplayName")>
    <Description("SqlCommand_Password_Description")>
    <PropertyOrder(6)>
    <PasswordPropertyText(True)>
    <[Variable](False)>
    Public Property Password As String

    ''' <summary>
    ''' Holds either literal SQL or a path to a .sql file. The file dialog lets the user pick a
    ''' file, and Run decides between the two by the extension of the resolved value.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.defaultbox)>
    <DisplayName("SqlCommand_SqlStatement_DisplayName")>
    <Description("SqlCommand_SqlStatement_Description")>
    <PropertyOrder(8)>
    <Required>
    <[File](FileAttribute.FileDialog.Open, "SqlCommand_SqlStatement_DialogTitle", "SqlCommand_SqlStatement_DialogFilter")>
    Public Property SqlStatement As String

    ''' <summary>
    ''' Name of the run variable that receives the result DataTable, not the table itself.
    ''' </summary>
    <CategoryOrder("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.optionbox)>
    <DisplayName("SqlCommand_Datatable_DisplayName")>
    <Description("SqlCommand_Datatable_Description")>
    <DefaultValue("SqlCommand_Datatable_DefaultValue")>
    <PropertyOrder(1)>
    <Required>
    <[Variable](True)>
    Public Property Datatable As String

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        ' Both checks run before any variable resolution, so an empty statement or output name
        ' fails before the database is touched.
        If (SqlStatement Is Nothing OrElse SqlStatement.Length = 0) Then Throw New ApplicationException(My.Resources.Language.SqlCommand_Run_NoSqlStatement)
        If (Datatable Is Nothing OrElse Datatable.Length = 0) Then Throw New ApplicationException(My.Resources.Language.SqlCommand_Run_NoResultListVariable)

        ' Resolving first means a variable that expands to a path such as reports\daily.sql still
        ' switches to file mode. The extension test ignores case.
        Dim sql As String = context.Variable.Resolve(SqlStatement)
        If ((sql.EndsWith(".sql", StringComparison.OrdinalIgnoreCase))) Then
            ' PathCompletion produces the file that is actually read. The not-found message
            ' reports the path as written, not the completed one.
            Dim fileName As String = context.PathCompletion(sql)
            If Not IO.File.Exists(fileName) Then Throw New ApplicationException(String.Format(My.Resources.Language.SqlCommand_Run_SqlFileNotFound, sql))

            sql = IO.File.ReadAllText(fileName, Text.Encoding.Default)
            ' The file text is resolved a second time so that variables written inside the .sql
            ' file are substituted too.
            sql = context.Variable.Resolve(sql)

            ' The verbose log shows the completed file name and the final SQL after substitution.
            context.Log(IRunContext.LogLevel.Verbose, $"{My.Resources.Language.SqlCommand_Title} ({fileName}): {sql}")
        Else
            context.Log(IRunContext.LogLevel.Verbose, $"{My.Resources.Language.SqlCommand_Title}: {sql}")
        End If

        Dim db As IDatabase = Nothing
        Dim cn As IDbConnection
        Dim dt As DataTable = Nothing

        ' Each connector maps to its own IDatabase implementation, and the rest of Run uses only
        ' the interface.
        Select Case Connector
            Case SqlConnector.MicrosoftSqlServer
                db = New DatabaseMsSql()
            Case SqlConnector.OleDb
                db = New DatabaseOleDb()
            Case SqlConnector.Odbc
                db = New DatabaseOdbc()
        End Select

        Try
            ' Connection settings are resolved at run time, and an empty provider string is
            ' passed. Any failure here is rewrapped with a localized connection error that keeps
            ' the original as InnerException.
            cn = db.BuildConnection("", context.Variable.Resolve(Server), context.Variable.Resolve(Me.Database), context.Variable.Resolve(User), context.Variable.Resolve(Password), IntegratedSecurity)
        Catch ex As Exception
            Throw New ApplicationException(My.Resources.Language.SqlCommand_Run_ConnectionError, ex)
        End Try

        Try
            ' A fixed commandTimeout of 3600 is passed. Failures are rewrapped with the SQL text
            ' included in the message.
            dt = db.Read(cn, sql, 3600)
        Catch ex As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.SqlCommand_Run_SqlError, sql), ex)
        Finally
            ' The Finally block closes and disposes the connection whether Read returns or throws,
            ' before any exception propagates.
            cn.Close()
            cn.Dispose()

            GC.Collect()
        End Try

        ' When Read returns Nothing, the output variable is left unchanged rather than cleared.
        If (dt IsNot Nothing) Then context.Variable.Set(Datatable, dt)
    End Sub

End Class
