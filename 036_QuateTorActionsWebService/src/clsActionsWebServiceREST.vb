' Runs one REST call as a workflow action. It reads a connection object from the variable named by
' ConnectionVariable, resolves the URL, header and payload texts through the run context, builds a
' WebServiceRequest on the connection's base URL and sends it with TryRequest. The response body
' and status code are written to the variables named by ServiceResponse and RequestResultCode
' before the success flag is checked, so both are set even when the action then fails. On failure
' the error message and response body are logged at error level and the run is stopped with an
' ApplicationException.
Imports System.ComponentModel
Imports QuateTor.Interfaces

<Action("{A2606F1C-1EA9-4FFA-816B-FB4021BF8179}", Name:="WEBSERVICE_REST", Title:="WEBSERVICE_REST_TITLE", Description:="WEBSERVICE_REST_DESCRIPTION", Category:="WEBSERVICE_CATEGORY", Position:=1, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsActionsWebServiceREST
    Implements IAction

#Region "Properties"

    ''' <summary>
    ''' Holds the name of a run variable, not a connection; Run fetches the object stored under this
    ''' name and uses it as the WebServiceConnection.
    ''' </summary>
    <CategoryOrder("GLOBAL_CATEGORY_INPUT", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("WEBSERVICE_REST_CONNECTION")>
    <Description("WEBSERVICE_REST_CONNECTION_DESCRIPTION")>
    <PropertyOrder(0)>
    <Required>
    <Variable(True)>
    <DefaultValue("WebServiceConnection")>
    Public Property ConnectionVariable As String = "WebServiceConnection"

    <CategoryOrder("GLOBAL_CATEGORY_INPUT", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("WEBSERVICE_REST_URL")>
    <Description("WEBSERVICE_REST_URL_DESCRIPTION")>
    <PropertyOrder(1)>
    <Required>
    <Variable(False)>
    Public Property URL As String = String.Empty

    <CategoryOrder("GLOBAL_CATEGORY_INPUT", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("WEBSERVICE_REST_RequestHeaders_DisplayName")>
    <Description("WEBSERVICE_REST_RequestHeaders_Description")>
    <Variable(False)>
    <PropertyOrder(2)>
    Public Property RequestHeaders As String = String.Empty

    <CategoryOrder("GLOBAL_CATEGORY_INPUT", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("WEBSERVICE_REST_COMMAND_TYPE")>
    <Description("WEBSERVICE_REST_COMMAND_TYPE_DESCRIPTION")>
    <PropertyOrder(3)>
    <Required>
    Public Property MethodType As clsWebRequest.eMethod = clsWebRequest.eMethod.GET

    <CategoryOrder("GLOBAL_CATEGORY_INPUT", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("WEBSERVICE_REST_PAYLOAD")>
    <Description("WEBSERVICE_REST_PAYLOAD_DESCRIPTION")>
    <PropertyOrder(4)>
    <Variable(False)>
    Public Property Payload As String = String.Empty

    <CategoryOrder("GLOBAL_CATEGORY_INPUT", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("WEBSERVICE_REST_PAYLOAD_TYPE")>
    <Description("WEBSERVICE_REST_PAYLOAD_TYPE_DESCRIPTION")>
    <PropertyOrder(5)>
    <Required>
    Public Property PayLoadFormat As clsWebRequest.eContentType = clsWebRequest.eContentType.json

    ''' <summary>
    ''' Name of the variable that receives the raw response body, set whether or not the request
    ''' succeeds.
    ''' </summary>
    <CategoryOrder("GLOBAL_CATEGORY_OUTPUT", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("WEBSERVICE_REST_RESPONSE")>
    <Description("WEBSERVICE_REST_RESPONSE_DESCRIPTION")>
    <PropertyOrder(0)>
    <Variable(True)>
    <Required>
    Public Property ServiceResponse As String = "WebServiceRequestResult"


    <CategoryOrder("GLOBAL_CATEGORY_OUTPUT", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("WEBSERVICE_REST_RequestsResultCode_DisplayName")>
    <Description("WEBSERVICE_REST_RequestsResultCode_Description")>
    <DefaultValue(0)>
    <PropertyOrder(1)>
    <Variable(True)>
    <Required>
    Public Property RequestResultCode As String = "WebServiceRequestResultCode"

#End Region

#Region "Methods"

    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run
        Dim oVar As Object
        ' Get rather than Resolve, so the stored object itself is returned instead of text.
        oVar = context.Variable.Get(ConnectionVariable)
        Dim objConnection As WebServiceConnection

        Dim sHeaders As IList(Of KeyValuePair(Of String, String)) = Nothing

        ' Implicit conversion from Object: a variable holding another type fails here with a cast
        ' error, and an unset variable leaves objConnection as Nothing, so the BaseUrl read below
        ' fails.
        objConnection = oVar
        Dim responseCode As Integer
        Dim sCustomErrorMessage As String
        Dim sResponseString As String

        ' sHeaders starts as Nothing and is passed as ParseHeaders' output argument; whatever it
        ' leaves there becomes the request's header list.
        WebServiceConnection.ParseHeaders(context.Variable.Resolve(RequestHeaders), sHeaders)

        Dim objRequest = New WebServiceRequest() With {
        .BaseUrl = objConnection.BaseUrl,
        .Url = context.Variable.Resolve(URL),
        .Method = MethodType,
        .PayLoadFormat = PayLoadFormat,
        .PayLoad = context.Variable.Resolve(Payload),
        .Headers = sHeaders
            }
        ' TryRequest reports success through its return value and fills the status code, error
        ' text and response body through the three output arguments.
        Dim bSuccess As Boolean = objRequest.TryRequest(objConnection, responseCode, sCustomErrorMessage, sResponseString)

        ' Outputs are stored before the failure check so later steps or error handling can still
        ' inspect the server's answer.
        context.Variable.Set(ServiceResponse, sResponseString)
        context.Variable.Set(RequestResultCode, responseCode)

        If Not bSuccess Then
            Dim sError As String = sCustomErrorMessage
            context.Log(IRunContext.LogLevel.Error, sError)
            context.Log(IRunContext.LogLevel.Error, sResponseString)
            ' Thrown only after both log entries, so the response body reaches the log even though
            ' the exception carries only the message.
            Throw New ApplicationException(sError)
        End If
    End Sub

#End Region

End Class
