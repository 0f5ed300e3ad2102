' Deletes rows from the MetaData and ParentChild tables of a SQL Server database as a workflow
' action whose settings are edited as attributed properties. Run passes each string setting
' through the run context's variable resolver and checks that the required values are present. It
' then issues two DELETE statements through SqlUtil, either for a single GUID or, with the task id
' "*", for every row. The class is marked obsolete in favour of CleanTempTableDatasource.
Imports System.ComponentModel
Imports QuateTor.Interfaces

<QuateTor.Interfaces.ActionAttribute("{CC7E4339-3871-4C31-9095-8AF720821AB6}", Name:="CleanTempTable", Title:="CleanTempTable_Title", Description:="CleanTempTable_Description", Category:="Update_Category", Position:=1, AllowSubAction:=False, UseTimeout:=False)> _
<Obsolete("Use CleanTempTableDatasource instead")> _
Public Class CleanTempTable
    Implements IAction

    ''' <summary>
    ''' Defaults to the LocalDB instance; Run throws before connecting if this resolves to an empty
    ''' string.
    ''' </summary>
    Private _SqlServer As String = "(localdb)\MSSQLLocalDB"
    <QuateTor.Interfaces.CategoryOrder("Global_Category_Input_Sql", CategoryOrderAttribute.CategoryPosition.First)> _
    <DisplayName("GLOBAL_XML_SQLSERVER")> _
    <Description("GLOBAL_XML_SQLSERVER_DESCRIPTION")> _
    <QuateTor.Interfaces.PropertyOrder(1)> _
    <Required()> _
    <Variable(False)> _
    Public Property SqlServer() As String
        Get
            Return Me._SqlServer
        End Get
        Set(ByVal value As String)
            Me._SqlServer = value
        End Set
    End Property


    Private _SqlDatabase As String = "SOLROTIATools"
    <QuateTor.Interfaces.CategoryOrder("Global_Category_Input_Sql", CategoryOrderAttribute.CategoryPosition.First)> _
    <DisplayName("GLOBAL_XML_SQLDATABASE")> _
    <Description("GLOBAL_XML_SQLDATABASE_DESCRIPTION")> _
    <QuateTor.Interfaces.PropertyOrder(2)> _
    <Required()> _
    <Variable(False)> _
    Public Property SqlDatabase() As String
        Get
            Return Me._SqlDatabase
        End Get
        Set(ByVal value As String)
            Me._SqlDatabase = value
        End Set
    End Property


    ''' <summary>
    ''' When True, Run does not check the user and password, though it still hands both values and
    ''' this flag to SqlUtil.
    ''' </summary>
    Private _IntegratedSecurity As Boolean = True
    <QuateTor.Interfaces.CategoryOrder("Global_Category_Input_Sql", CategoryOrderAttribute.CategoryPosition.First)> _
    <DisplayName("GLOBAL_XML_SQLINTEGRATEDSECURITY")> _
    <Description("GLOBAL_XML_SQLINTEGRATEDSECURITY_DESCRIPTION")> _
    <DefaultValue(True)> _
    <QuateTor.Interfaces.PropertyOrder(3)> _
    Public Property IntegratedSecurity() As Boolean
        Get
            Return Me._IntegratedSecurity
        End Get
        Set(ByVal value As Boolean)
            Me._IntegratedSecurity = value
        End Set
    End Property


    Private _SqlUser As String = ""
    <QuateTor.Interfaces.CategoryOrder("Global_Category_Input_Sql", CategoryOrderAttribute.CategoryPosition.First)> _
    <DisplayName("GLOBAL_XML_SQLUSER")> _
    <Description("GLOBAL_XML_SQLUSER_DESCRIPTION")> _
    <QuateTor.Interfaces.PropertyOrder(4)> _
    <Variable(False)> _
    Public Property SqlUser() As String
        Get
            Return Me._SqlUser
        End Get
        Set(ByVal value As String)
            Me._SqlUser = value
        End Set
    End Property


    Private _SqlPassword As String = ""
    <QuateTor.Interfaces.CategoryOrder("Global_Category_Input_Sql", CategoryOrderAttribute.CategoryPosition.First)> _
    <DisplayName("GLOBAL_XML_SQLPASSWORD")> _
    <Description("GLOBAL_XML_SQLPASSWORD_DESCIRPTION")> _
    <QuateTor.Interfaces.PropertyOrder(5)> _
    <Variable(False)> _
    <PasswordPropertyText(True)> _
    Public Property SqlPassword() As String
        Get
            Return Me._SqlPassword
        End Get
        Set(ByVal value As String)
            Me._SqlPassword = value
        End Set
    End Property

    ''' <summary>
    ''' Either the GUID whose rows are deleted or "*", which removes the WHERE clause so that both
    ''' tables are emptied.
    ''' </summary>
    Private _SolrotiaTaskId As String = ""

    <QuateTor.Interfaces.CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Second), DisplayName("Global_SolrotiaTaskId_DisplayName")>
    <Description("CleanTempTable_SolrotiaTaskId_Description"), PropertyOrder(1), Variable(False), Required()>
    Public Property SolrotiaTaskId() As String
        Get
            Return Me._SolrotiaTaskId
        End Get
        Set(ByVal value As String)
            Me._SolrotiaTaskId = value
        End Set
    End Property

#Region "IAction Members"

    Public Sub Run(ByVal context As QuateTor.Interfaces.IRunContext, ByVal options As QuateTor.Interfaces.IRunOptions) Implements QuateTor.Interfaces.IAction.Run

        ' Each string setting is resolved against the context before any check, so the emptiness
        ' tests below see resolved values. IntegratedSecurity is a Boolean and is read directly
        ' without resolution.
        Dim sSqlServer As String = Me.SqlServer : sSqlServer = context.Variable.Resolve(sSqlServer)
        Dim sSqlDatabase As String = Me.SqlDatabase : sSqlDatabase = context.Variable.Resolve(sSqlDatabase)
        Dim sSqlUser As String = Me.SqlUser : sSqlUser = context.Variable.Resolve(sSqlUser)
        Dim sSqlPassword As String = Me.SqlPassword : sSqlPassword = context.Variable.Resolve(sSqlPassword)
        Dim sSolrotiaTaskId As String = Me.SolrotiaTaskId : sSolrotiaTaskId = context.Variable.Resolve(sSolrotiaTaskId)

        If String.IsNullOrEmpty(sSqlServer) Then
            Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_SERVER_NOT_DEFINED)
        End If

        If String.IsNullOrEmpty(sSqlDatabase) Then
            Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_DATABASE_NOT_DEFINED)
        End If

        ' A user and a password are required only with SQL authentication, so empty credentials
        ' are accepted under integrated security.
        If Not IntegratedSecurity Then
            If String.IsNullOrEmpty(sSqlUser) Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_USER_NOT_DEFINED)
            End If

            If String.IsNullOrEmpty(sSqlPassword) Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_PASSWORD_NOT_DEFINED)
            End If
        End If

        ' A required task id is what keeps an unset value from turning into an unfiltered delete;
        ' only an explicit "*" does that.
        If String.IsNullOrEmpty(sSolrotiaTaskId) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoSolrotiaTaskId)
        End If

        Try
            Dim sqlUtil As SqlUtil = New SqlUtil(sSqlServer, sSqlDatabase, sSqlUser, sSqlPassword, Me.IntegratedSecurity)
            ' Doubling single quotes keeps the id inside the SQL literal. For example, the id ab'c
            ' gives " WHERE GUID='ab''c'", while "*" gives an empty string and both DELETEs then
            ' run without a filter.
            Dim paramSolrotiaTaskId = If(sSolrotiaTaskId.Equals("*"), "", String.Format(" WHERE GUID='{0}'", sSolrotiaTaskId.Replace("'", "''")))
            Dim sqlq As String = String.Empty
            ' MetaData is cleared before ParentChild. If the first Execute throws, the second
            ' statement never runs.
            sqlq = "DELETE FROM MetaData" + paramSolrotiaTaskId
            sqlUtil.Execute(sqlq)
            sqlq = "DELETE FROM ParentChild" + paramSolrotiaTaskId
            sqlUtil.Execute(sqlq)
        Catch ex As Exception
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub

#End Region

End Class
