' Queues a custom job as a new row in the JOBLIST table and returns the row's identity through an
' output variable. Run checks and resolves the job name, then turns Parameter into resolved values
' encoded as <:value:> segments. It reads the connection dictionary written by the Datasource
' action and sends one batch that inserts the row and selects SCOPE_IDENTITY. The connection is
' opened for each call and closed in a Finally block.
Imports System.ComponentModel
Imports Interfaces = QuateTor.Interfaces

<Interfaces.Action("{6F257C3E-85A7-4863-AE7E-15B84948D6FF}", Name:="QuateTorServerJobCreate", Title:="QuateTorServerJobCreate_Title", Description:="QuateTorServerJobCreate_Description", Category:="Global_Category_QuateTorServer", Position:=2, AllowSubAction:=False)>
Public Class QuateTorServerJobCreate
    Implements Interfaces.IAction

    Public Sub New()
        Me.JobName = ""
        Me.Parameter = ""
        Me.User = ""
        Me.Machine = ""
        Me.Priority = 0
        Me.Datasource = My.Resources.Language.Global_Datasource_DefaultValue
        Me.JobId = "%JobID%"
    End Sub

    <Interfaces.CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("QuateTorServerJobCreate_JobName_DisplayName")>
    <Description("QuateTorServerJobCreate_JobName_Description")>
    <Interfaces.PropertyOrder(1)>
    <Interfaces.Required>
    <Interfaces.Variable(False)>
    Public Property JobName As String

    <Interfaces.CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("QuateTorServerJobCreate_Parameter_DisplayName")>
    <Description("QuateTorServerJobCreate_Parameter_Description")>
    <Interfaces.PropertyOrder(2)>
    <Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property Parameter As String





    <Interfaces.CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("QuateTorServerJobCreate_User_DisplayName")>
    <Description("QuateTorServerJobCreate_User_Description")>
    <Interfaces.PropertyOrder(3)>
    <Interfaces.Variable(False)>
    Public Property User As String

    <Interfaces.CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("QuateTorServerJobCreate_Machine_DisplayName")>
    <Description("QuateTorServerJobCreate_Machine_Description")>
    <Interfaces.PropertyOrder(4)>
    <Interfaces.Variable(False)>
    Public Property Machine As String

    <Interfaces.CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("QuateTorServerJobCreate_Priority_DisplayName")>
    <Description("QuateTorServerJobCreate_Priority_Description")>
    <Interfaces.PropertyOrder(5)>
    <Interfaces.Variable(False)>
    Public Property Priority As Integer

    <Interfaces.CategoryOrder("Global_Category_Datasource", 2)>
    <DisplayName("Global_Datasource_DisplayName")>
    <Description("Global_Datasource_Description")>
    <DefaultValue("Global_Datasource_DefaultValue")>
    <Interfaces.PropertyOrder(1)>
    <Interfaces.Required>
    <Interfaces.Variable(True)>
    Public Property Datasource As String



    <Interfaces.CategoryOrder("Global_Category_Output", 3)>
    <DisplayName("QuateTorServerJobCreate_JobId_DisplayName")>
    <Description("QuateTorServerJobCreate_JobId_Description")>
    <DefaultValue("%JobID%")>
    <Interfaces.PropertyOrder(1)>
    <Interfaces.Variable(True)>
    Public Property JobId As String

    Public Sub Run(context As Interfaces.IRunContext, options As Interfaces.IRunOptions) Implements Interfaces.IAction.Run

        ' get jobname
        If String.IsNullOrEmpty(Me.JobName) Then Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoContentsInProperty, My.Resources.Language.QuateTorServerJobCreate_JobName_DisplayName))
        ' The job name is checked twice: the raw property must be filled, and its resolved value
        ' must not be empty. For example, %Name% that resolves to nothing fails the second check.
        Dim resolvedJobName As String = context.Variable.Resolve(Me.JobName)
        If String.IsNullOrEmpty(resolvedJobName) Then Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_VariableHasNoContents, Me.JobName, My.Resources.Language.QuateTorServerJobCreate_JobName_DisplayName))

        ' get parameter
        Dim parameters As Object
        ' This is true only when the whole value is one variable reference with exactly two
        ' percent signs, such as %List%. %A%%B% has four, and a lone % gives length 0 against -1,
        ' so both fall through to the text handling.
        If Me.Parameter.StartsWith("%") AndAlso Me.Parameter.EndsWith("%") AndAlso Me.Parameter.Replace("%", "").Length = Me.Parameter.Length - 2 Then
            ' variable include list
            parameters = context.Variable.Get(Me.Parameter)
        Else
            ' string with nl characters
            If Me.Parameter.Contains(System.Environment.NewLine) Then
                ' Multiline text stays unresolved here because each line is resolved on its own
                ' below.
                parameters = Me.Parameter
            Else
                parameters = context.Variable.Resolve(Me.Parameter)
            End If
        End If

        ' parameter between <: :>
        Dim params As New List(Of String)
        ' String is tested before IEnumerable because a string is itself enumerable and would
        ' otherwise be split into characters. Any other value, including Nothing, leaves the list
        ' empty.
        If TypeOf parameters Is String Then
            For Each line As String In Split(parameters, System.Environment.NewLine)
                params.Add(context.Variable.Resolve(line))
            Next
        ElseIf TypeOf parameters Is System.Collections.IEnumerable Then
            For Each value In CType(parameters, System.Collections.IEnumerable)
                params.Add(context.Variable.Resolve(value))
            Next
        End If
        Dim param As String = String.Empty
        ' Items are joined without separators, so a and b become <:a:><:b:>. An empty list gives
        ' an empty string.
        For Each item In params
            param &= $"<:{item}:>"
        Next

        ' get user
        Dim fromUser As String = context.Variable.Resolve(Me.User)
        Dim fromMachine As String = context.Variable.Resolve(Me.Machine)
        Dim jobPriority As Integer = Me.Priority

        Dim datasourceValues As Dictionary(Of String, Object) = context.Variable.Get(Me.Datasource)
        ' The variable must hold the dictionary stored by the Datasource action, and that
        ' dictionary must pass SqlCommandDatasource.CheckDatasource.
        If datasourceValues Is Nothing OrElse Not SqlCommandDatasource.CheckDatasource(datasourceValues) Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Me.Datasource))
        End If

        Dim newId As Integer = 0
        Dim sql As String = "INSERT INTO JOBLIST "
        sql &= $"(JOB_TYP, JOB_NAME, JOB_PARAMETER, JOB_GETDATE, JOB_GETTIME, JOB_FROMUSER, JOB_FROMMACHINE, JOB_STATE, JOB_PRIORITY) "
        sql &= $" VALUES "
        ' Text values go through Apo2DblApo so that quotes inside the N'' literals are doubled.
        ' Date and time are stored as dd.MM.yyyy and HH:mm strings, the type is fixed to CUST and
        ' the state to 0.
        sql &= $"(N'CUST', N'{Apo2DblApo(resolvedJobName)}', N'{Apo2DblApo(param)}', N'{Format(Now.ToString("dd.MM.yyyy"))}', N'{Format(Now.ToString("HH:mm"))}', N'{Apo2DblApo(fromUser)}', N'{Apo2DblApo(fromMachine)}', 0, {jobPriority})"
        ' The trailing SELECT returns the identity created by this INSERT in the same batch, and
        ' it is read back as the first cell of the result.
        sql &= $"; {vbNewLine} SELECT SCOPE_IDENTITY() AS [SCOPE_IDENTITY];"

        Dim connector As String = datasourceValues("Connector").ToString
        Dim server As Object = datasourceValues("Server")
        Dim database As Object = datasourceValues("Database")
        Dim integratedSecurity As Object = datasourceValues("IntegratedSecurity")
        Dim dbUser As Object = datasourceValues("User")
        Dim password As System.Security.SecureString = datasourceValues("Password")
        ' BuildConnection takes the password as text, so the SecureString is turned back into a
        ' plain string here.
        Dim pwd As String = New System.Net.NetworkCredential(String.Empty, password).Password
        Dim provider As Object = datasourceValues("Provider")

        Dim db As IDatabase = New DatabaseMsSql
        Dim cn As System.Data.IDbConnection
        Try
            cn = db.BuildConnection(provider, server, database, dbUser, pwd, integratedSecurity)
        Catch ex As Exception
            ' A connection failure is rethrown with the localized connection message, and the
            ' original error is kept as the inner exception.
            Throw New ApplicationException(My.Resources.Language.SqlCommand_Run_ConnectionError, ex)
        End Try

        Try
            Dim dt As DataTable = db.Read(cn, sql, 3600)
            ' The timeout is 3600 seconds. With no rows, newId stays 0. A DBNull identity makes
            ' CInt throw, and that error is reported below together with the full statement text.
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then newId = CInt(dt.Rows.Item(0).Item(0))

        Catch ex As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.SqlCommand_Run_SqlError, sql), ex)
        Finally
            ' This runs whether or not the insert succeeded, so the connection opened above is
            ' closed and disposed in both cases.
            cn.Close()
            cn.Dispose()
            System.GC.Collect()
        End Try

        ' An empty JobId skips the output. Otherwise the id is stored as text, and it is 0 if no
        ' row was read.
        If Not String.IsNullOrEmpty(Me.JobId) Then
            context.Variable.Set(Me.JobId, newId.ToString)
        End If

    End Sub

    ''' <summary>
    ''' Doubles each single quote so the value stays inside a T-SQL string literal, so it's becomes
    ''' it''s.
    ''' </summary>
    Private Shared Function Apo2DblApo(ByVal sql As String) As String
        Return Replace(sql, "'", "''")
    End Function
End Class
