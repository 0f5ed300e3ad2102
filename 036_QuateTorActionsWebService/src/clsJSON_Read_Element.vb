' Reads a single value out of a JSON document. Run resolves the JSON text, element name and path
' through the run context, builds a clsJSON from the text and asks GetValue for the value at that
' name and path. It then stores the result in the variable named by VALUE.
Imports QuateTor.Interfaces
Imports QuateTor.Interfaces.ActionDirectory

<[Action]("{FC32ED31-1FD2-4F1F-AD2F-DDEB505C50DF}",
          Name:="JSON_READ_ELEMENT",
          Title:="JSON_READ_ELEMENT_TITLE",
          Description:="JSON_READ_ELEMENT_TITLE_DESCRIPTION",
          Category:="JSON_CATEGORY",
          Position:=1,
          AllowSubAction:=False,
          UseTimeout:=True)>
Public Class clsJSON_Read_Element
    Implements IAction


#Region "Properties "

    <CategoryOrder("GLOBAL_CATEGORY_INPUT", 1)>
    <DisplayName("JSON_JSON_IN")>
    <Description("JSON_JSON_IN_DESCRIPTION")>
    <PropertyOrder(0)>
    <Variable(False)>
    Public Property JSON_IN As String = String.Empty

    <CategoryOrder("GLOBAL_CATEGORY_INPUT", 1)>
    <DisplayName("JSON_READ_ELEMENT_NAME")>
    <Description("JSON_READ_ELEMENT_NAME_DESCRIPTION")>
    <PropertyOrder(1)>
    <Variable(False)>
    Public Property JSON_OBJECT_NAME As String = String.Empty

    <CategoryOrder("GLOBAL_CATEGORY_INPUT", 1)>
    <DisplayName("JSON_ELEMENT_READ_PATH_IN")>
    <Description("JSON_ELEMENT_READ_PATH_IN_DESCRIPTION")>
    <PropertyOrder(2)>
    <Variable(False)>
    Public Property JSON_PATH As String = String.Empty

    ''' <summary>
    ''' VALUE is typed Object and names the output variable, so whatever type GetValue returns goes
    ''' to Set without conversion in this class.
    ''' </summary>
    <CategoryOrder("GLOBAL_CATEGORY_OUTPUT", 2)>
    <DisplayName("JSON_VALUE_OUT")>
    <Description("JSON_VALUE_OUT_DESCRIPTION")>
    <PropertyOrder(0)>
    <Variable(True)>
    Public Property VALUE As Object

#End Region

    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run
        Try

            Dim sJson As String = String.Empty
            Dim sResult As String = String.Empty
            Dim sJSON_OBJECT_NAME As String = String.Empty
            Dim sJSON_PATH As String = String.Empty

            sJson = context.Variable.Resolve(JSON_IN)
            sJSON_OBJECT_NAME = context.Variable.Resolve(Me.JSON_OBJECT_NAME)
            sJSON_PATH = context.Variable.Resolve(Me.JSON_PATH)

            ' A fresh clsJSON is built from the resolved text on every run, so no parsed state
            ' carries from one run to the next.
            Dim o As New clsJSON(sJson)
            Dim oValue = o.GetValue(sJSON_OBJECT_NAME, sJSON_PATH)


            context.Variable.Set(Me.VALUE, oValue)

        Catch ex As Exception
            ' A bare Throw passes any resolve, parse or lookup failure to the caller unchanged.
            Throw
        End Try
    End Sub

End Class
