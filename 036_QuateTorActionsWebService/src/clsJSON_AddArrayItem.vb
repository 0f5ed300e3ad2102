' Adds an item to an array inside a JSON document and returns both the edited JSON and a path. Run
' resolves the JSON text, object name and path through the run context, and reads the item from
' the variable that JSON_Value refers to. It passes these to clsJSON.AddArrayItem, then writes the
' serialized document and the returned path into the variables named by the two output properties.
' AddArrayItem must run before ToString, or the output would not contain the new item.
Imports QuateTor.Interfaces
Imports QuateTor.Interfaces.ActionDirectory

<[Action]("{E16A997F-F32A-42D4-81C1-BAE2E2A287FB}",
          Name:="JSON_AddArrayItem",
          Title:="JSON_AddArrayItem_TITLE",
          Description:="JSON_AddArrayItem_TITLE_DESCRIPTION",
          Category:="JSON_CATEGORY",
          Position:=1,
          AllowSubAction:=False,
          UseTimeout:=True)>
Public Class clsJSON_AddArrayItem
    Implements IAction

#Region "Properties"

    <CategoryOrder("GLOBAL_CATEGORY_INPUT", 1)>
    <DisplayName("JSON_JSON_IN")>
    <Description("JSON_JSON_IN_DESCRIPTION")>
    <PropertyOrder(0)>
    <Variable(False)>
    Public Property JSON_IN As String = String.Empty

    <CategoryOrder("GLOBAL_CATEGORY_INPUT", 1)>
    <DisplayName("JSON_ARRAY_OBJECT_ADD_NAME")>
    <Description("JSON_ARRAY_OBJECT_ADD_NAME_DESCRIPTION")>
    <PropertyOrder(1)>
    <Variable(False)>
    Public Property JSON_OBJECT_NAME As String = String.Empty

    <CategoryOrder("GLOBAL_CATEGORY_INPUT", 1)>
    <DisplayName("JSON_PATH_IN")>
    <Description("JSON_PATH_IN_DESCRIPTION")>
    <PropertyOrder(2)>
    <Variable(False)>
    Public Property JSON_PATH As String = String.Empty

    ''' <summary>
    ''' Unlike the three string inputs, this property refers to a variable whose current value
    ''' becomes the array item; it is not resolved as text.
    ''' </summary>
    <CategoryOrder("GLOBAL_CATEGORY_INPUT", 1)>
    <DisplayName("JSON_ARRAY_VALUE_OBJECT_NAME")>
    <Description("JSON_ARRAY_VALUE_OBJECT_NAME_DESCRIPTION")>
    <PropertyOrder(3)>
    <Variable(True)>
    Public Property JSON_Value As Object

    ''' <summary>
    ''' The output properties hold the names of target variables, because Run passes them to
    ''' context.Variable.Set rather than assigning results to them.
    ''' </summary>
    <CategoryOrder("GLOBAL_CATEGORY_OUTPUT", 2)>
    <DisplayName("JSON_JSON_OUT")>
    <Description("JSON_JSON_OUT_DESCRIPTION")>
    <PropertyOrder(0)>
    <Variable(True)>
    Public Property JSON_OUT As String = String.Empty

    <CategoryOrder("GLOBAL_CATEGORY_OUTPUT", 2)>
    <DisplayName("JSON_PATH_OUT")>
    <Description("JSON_PATH_OUT_DESCRIPTION")>
    <PropertyOrder(1)>
    <Variable(True)>
    Public Property JSON_PATH_OUT As String = String.Empty


#End Region

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

        Try
            Dim sJson As String = String.Empty
            Dim sResult As String = String.Empty
            Dim sJSON_OBJECT_NAME As String = String.Empty
            Dim sJSON_PATH As String = String.Empty
            Dim sJSON_PATH_OUT As String = String.Empty

            sJson = context.Variable.Resolve(JSON_IN)
            sJSON_OBJECT_NAME = context.Variable.Resolve(Me.JSON_OBJECT_NAME)
            sJSON_PATH = context.Variable.Resolve(Me.JSON_PATH)

            ' When no value variable is set, an empty string is added as the item instead of
            ' Nothing.
            Dim oValue = If(JSON_Value Is Nothing, String.Empty, context.Variable.Get(JSON_Value))


            Dim o As New clsJSON(sJson)
            ' The string returned here is what ends up in JSON_PATH_OUT, so the caller can learn
            ' where the item was placed.
            sJSON_PATH_OUT = o.AddArrayItem(sJSON_OBJECT_NAME, sJSON_PATH, oValue)

            ' Serializing after the insert means JSON_OUT always reflects the added item.
            sResult = o.ToString

            context.Variable.Set(Me.JSON_OUT, sResult)
            context.Variable.Set(Me.JSON_PATH_OUT, sJSON_PATH_OUT)

        Catch ex As Exception
            ' A bare Throw rethrows the caught exception with its original stack trace, so the try
            ' block adds no handling of its own.
            Throw
        End Try

    End Sub
End Class
