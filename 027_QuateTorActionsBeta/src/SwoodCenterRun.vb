' Sends part-creation jobs, built from rows of a MetaData table, to a server reached through
' SCServerConnexion. Run checks and resolves the task ID and copies the connection settings into
' shared SCServerConnexion fields, then calls Process. Process connects, probes the service with
' an empty query, and builds one job per distinct article code through CreateJobQueries. It then
' submits the jobs and logs or throws according to the returned code and status. _context,
' _sqlUtil and _taskID are set along this path and read by the later steps, so Process depends on
' Run having assigned them first.
Imports QuateTor.Interfaces
Imports System.ComponentModel
Imports EFICAD.SWOOD.SWOODCenter.SharedInterfaces
Imports Newtonsoft.Json

<ActionAttribute("{A71F3C3D-EEB3-435F-AF06-0291BB0FB6A8}",
Name:="SwoodCenterRun",
Title:="SwoodCenterRun_Title",
Description:="SwoodCenterRun_Description",
Category:="Beta\SWOOD",
Position:=7,
AllowSubAction:=False,
UseTimeout:=False)>
Public Class SwoodCenterRun
    Implements IAction

    Private _context As IRunContext
    Private _sqlUtil As SqlUtil
    Private _taskID As String

    ''' <summary>
    ''' Run passes the member name, "TCP" or "IPC", to the connection as text, not its number.
    ''' </summary>
    Public Enum ServerType_e
        <Description("SwoodCenterRun_ServerType_TCP")>
        TCP = 0
        <Description("SwoodCenterRun_ServerType_IPC")>
        IPC = 1
    End Enum

    <CategoryOrderAttribute("Global_Category_Input", 1)>
    <DisplayName("Global_DPSTaksID_DisplayName")>
    <Description("Global_DPSTaksID_Description")>
    <PropertyOrder(1)>
    <Required>
    <Variable(False)>
    Public Property DpsTaskId As String = "%GUID%"

    <CategoryOrderAttribute("Global_Category_Datasource", 2)>
    <DisplayName("Global_Datasource_DisplayName")>
    <Description("Global_Datasource_Description")>
    <DefaultValue("Global_Datasource_DefaultValue")>
    <PropertyOrder(1)>
    <Variable(True)>
    <Required>
    Public Property Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue

    <CategoryOrderAttribute("Global_Category_Options", 3)>
    <DisplayName("SwoodCenterRun_ServerType_DisplayName")>
    <Description("SwoodCenterRun_ServerType_Description")>
    <DefaultValue(0)>
    <PropertyOrder(1)>
    <Variable(False)>
    <Required>
    Public Property ServerType As ServerType_e

    <CategoryOrderAttribute("Global_Category_Options", 3)>
    <DisplayName("SwoodCenterRun_IPCName_DisplayName")>
    <Description("SwoodCenterRun_IPCName_Description")>
    <DefaultValue("SwoodCenterRun_IPCName_DefaultValue")>
    <PropertyOrder(2)>
    <Variable(False)>
    <Required>
    Public Property IPCName As String = My.Resources.Language.SwoodCenterRun_IPCName_DefaultValue

    <CategoryOrderAttribute("Global_Category_Options", 3)>
    <DisplayName("SwoodCenterRun_TCPPort_DisplayName")>
    <Description("SwoodCenterRun_TCPPort_Description")>
    <DefaultValue("SwoodCenterRun_TCPPort_DefaultValue")>
    <PropertyOrder(3)>
    <Variable(False)>
    <Required>
    Public Property TCPPort As String = My.Resources.Language.SwoodCenterRun_TCPPort_DefaultValue


    <CategoryOrderAttribute("Global_Category_Options", 3)>
    <DisplayName("SwoodCenterRun_TCPHost_DisplayName")>
    <Description("SwoodCenterRun_TCPHost_Description")>
    <DefaultValue("SwoodCenterRun_TCPHost_DefaultValue")>
    <PropertyOrder(4)>
    <Variable(False)>
    <Required>
    Public Property TCPHost As String = My.Resources.Language.SwoodCenterRun_TCPHost_DefaultValue


    <CategoryOrderAttribute("Global_Category_Options", 3)>
    <DisplayName("SwoodCenterRun_ARTICLECOPY_DisplayName")>
    <Description("SwoodCenterRun_ARTICLECOPY_Description")>
    <PropertyOrder(5)>
    <DefaultValue(False)>
    Public Property ARTICLECOPY As Boolean = False


    <CategoryOrderAttribute("Global_Category_Options", 3)>
    <DisplayName("SwoodCenterRun_TrackPerformance_DisplayName")>
    <Description("SwoodCenterRun_TrackPerformance_Description")>
    <DefaultValue(False)>
    <PropertyOrder(6)>
    Public Property TRACK_PERFORMANCE As Boolean = False

    <CategoryOrderAttribute("Global_Category_Output", 4)>
    <DisplayName("SwoodCenterRun_ArticleCopyPath_DisplayName")>
    <Description("SwoodCenterRun_ArticleCopyPath_Description")>
    <PropertyOrder(1)>
    <Variable(False)>
    Public Property ARTICLECOPY_PATH As String

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        _context = context

        If String.IsNullOrEmpty(Me.DpsTaskId) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDpsTaksId)
        End If
        _taskID = context.Variable.Resolve(Me.DpsTaskId)
        ' These SCServerConnexion fields are shared, so the settings of the latest Run apply to
        ' every later connection in the process.
        SCServerConnexion.SERVER_TYPE = ServerType.ToString
        SCServerConnexion.IPCNAME = IPCName
        ' TCPPort is stored as text and converted here. A non-numeric value throws before any
        ' connection, even when IPC is selected.
        SCServerConnexion.TCPPORT = CInt(TCPPort)
        SCServerConnexion.TCPHOST = TCPHost


        Process()
    End Sub

    ''' <summary>
    ''' Doubles each single quote, so O'Neil becomes O''Neil and the value stays inside the quoted
    ''' SQL literal. Nothing passes through unchanged.
    ''' </summary>
    Private Shared Function SqlQuote(value As String) As String
        If value Is Nothing Then
            Return value
        End If
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Returns Nothing rather than an empty collection when the task has no MetaData rows. Process
    ''' treats Nothing and empty the same way.
    ''' </summary>
    Private Function CreateJobQueries() As SharedJobsQueries

        Dim datasource As Dictionary(Of String, Object) = _context.Variable.Get(Me.Datasource)
        ' Fails the action if the named variable is missing or does not pass
        ' SqlUtil.CheckDatasource.
        If datasource Is Nothing OrElse Not SqlUtil.CheckDatasource(datasource) Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Me.Datasource))
        End If

        ' Creating the descriptor for the execution
        _sqlUtil = New SqlUtil(datasource)
        _sqlUtil.Read("SELECT GUID, DPSGUID, Attribute01, Attribute02, Attribute03 FROM MetaData WHERE GUID='" & SqlQuote(_taskID) & "'", False)

        ' Produces one job per distinct Attribute01 value. For example, rows with codes A, A and B
        ' give two jobs.
        Dim ArticlesCodeList As Data.DataTable = _sqlUtil.Read("SELECT distinct " & "Attribute01" & " FROM MetaData WHERE GUID='" & SqlQuote(_taskID) & "'", False)

        Dim ArticleCode As String

        Dim Jobs As SharedJobsQueries = Nothing

        Dim xmlParameters As System.Data.DataTable

        For Each rowArticleCode As Data.DataRow In ArticlesCodeList.Rows
            ArticleCode = CStr(rowArticleCode("Attribute01"))
            Dim sharedData As New SharedJobData With {.m_SCJobArtCode = ArticleCode}

            ' Each row for this code adds one variable, named by Attribute02 and valued by
            ' Attribute03, typed as a string.
            xmlParameters = _sqlUtil.Read("SELECT GUID, DPSGUID, Attribute01, Attribute02, Attribute03 FROM MetaData WHERE GUID='" & SqlQuote(_taskID) & "'" & " and " & "Attribute01" & " = '" & SqlQuote(ArticleCode) & "'", False)
            For Each xmlvariable In xmlParameters.Rows
                sharedData.AddVariable(xmlvariable("Attribute02"), xmlvariable("Attribute03"), Data.DbType.String)
            Next

            sharedData.m_ClientJobID = _taskID

            If Jobs Is Nothing Then Jobs = New SharedJobsQueries
            Dim SJQ As SharedJobQuery = New SharedJobQuery With {.QueryType = QueryType_e.QT_CreatePartsJob, .m_JobData = sharedData}
            sharedData = Nothing
            ' SavejobsProperty

            If SJQ.m_QueryProperties Is Nothing Then
                SJQ.m_QueryProperties = New Dictionary(Of String, Object)
            End If

            ' The same three option values are copied into the properties of every job.
            SJQ.m_QueryProperties.Item("ARTICLECOPY") = ARTICLECOPY
            SJQ.m_QueryProperties.Item("ARTICLECOPY_PATH") = _context.Variable.Resolve(ARTICLECOPY_PATH)
            SJQ.m_QueryProperties.Item("TRACK_PERFORMANCE") = TRACK_PERFORMANCE


            Jobs.Add(SJQ)
            SJQ = Nothing

        Next


        Return Jobs

    End Function

    ''' <summary>
    ''' Steps run in a fixed order: connect, probe, read the database, submit, then check the
    ''' result. The database is read only after the server has answered the probe.
    ''' </summary>
    Private Sub Process()

        Dim swcs As ICommunicationService

        Try
            swcs = ConnectServer()
        Catch ex As Exception
            ' Connection problems are shown in a message box and end Process without an exception,
            ' so Run returns normally.
            MsgBox("Impossible de se connecter au serveur ", MsgBoxStyle.Exclamation, "SWOODCenter")
            Exit Sub
        End Try

        If swcs Is Nothing Then
            MsgBox("Impossible de se connecter au serveur ", MsgBoxStyle.Exclamation, "SWOODCenter")
            DisconnectConnectServer()
            Exit Sub
        End If

        Try
            ' An empty query serves as a connectivity check. Any exception is reported as a
            ' connection failure and disconnects before the database is touched.
            swcs.ExecuteJobsQueries(Nothing)
        Catch ex As Exception
            MsgBox("Impossible de se connecter au serveur ", MsgBoxStyle.Exclamation, "SWOODCenter")
            DisconnectConnectServer()
            Exit Sub
        End Try


        Try

            Dim shareJobsQueries As SharedJobsQueries = CreateJobQueries()
            Dim jobQuery As SharedJobQuery = Nothing

            If shareJobsQueries IsNot Nothing AndAlso shareJobsQueries.Count > 0 Then


                ' A non-zero result fails the action with that code. The Finally block still
                ' disconnects.
                Dim errorCode As Integer = swcs.ExecuteJobsQueries(shareJobsQueries)
                If errorCode <> 0 Then
                    Throw New ApplicationException("SWOOD Center error code: " & errorCode)
                End If

                ' Only the item at index 1 is inspected, and only when its m_QueryStatus is 1. Its
                ' status and error text are logged, and a non-empty error becomes an exception.
                If shareJobsQueries.Item(1).m_QueryStatus = 1 Then
                    jobQuery = shareJobsQueries.Item(1)
                    _context.Log(IRunContext.LogLevel.Info, "SWOOD Center Status: " & jobQuery.m_JobData.m_SCStatus)
                    _context.Log(IRunContext.LogLevel.Warning, "SWOOD Center Fehlermeldung, falls vorhanden: " & jobQuery.m_JobData.m_SCError)
                    _context.Log(IRunContext.LogLevel.Warning, jobQuery.m_JobData.m_SCError)

                    ' VB string comparison treats Nothing as equal to String.Empty, so a missing
                    ' error text does not throw.
                    If jobQuery.m_JobData.m_SCError <> String.Empty Then
                        Throw New ApplicationException(jobQuery.m_JobData.m_SCError)
                    End If


                End If
            Else
                _context.Log(IRunContext.LogLevel.Info, "Nothing to do. Empty Database.")
            End If
        Catch ex As Exception
            Throw ex
        Finally
            ' Runs on success, on the "nothing to do" path and on every exception, so the
            ' connection is released whichever way the job step ends.
            DisconnectConnectServer()
        End Try
    End Sub


    ''' <summary>
    ''' Turns any exception from SCServerConnexion.ConnectServer into Nothing, so callers see a
    ''' failed connection as a Nothing result.
    ''' </summary>
    Private Function ConnectServer() As ICommunicationService

        Dim swcs As ICommunicationService
        Try
            swcs = SCServerConnexion.ConnectServer()
        Catch ex As Exception
            swcs = Nothing
        End Try

        Return swcs

    End Function

    ''' <summary>
    ''' Returns False instead of throwing when disconnecting fails. This lets it run from the
    ''' Finally block without replacing an exception that is already in flight.
    ''' </summary>
    Private Function DisconnectConnectServer() As Boolean

        Dim result As Boolean

        Try
            result = SCServerConnexion.DisconnectConnectServer()
        Catch ex As Exception
            result = False
        End Try

        Return result

    End Function


End Class
