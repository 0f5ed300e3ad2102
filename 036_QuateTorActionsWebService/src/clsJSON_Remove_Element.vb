Imports QuateTor.Interfaces
Imports QuateTor.Interfaces.ActionDirectory

<[Action]("{69865EE4-CD19-4811-84FD-0861DC4A620F}",
          Name:="JSON_REMOVE_ELEMENT",
          Title:="JSON_REMOVE_ELEMENT_TITLE",
          Description:="JSON_REMOVE_ELEMENT_TITLE_DESCRIPTPION",
          Category:="JSON_CATEGORY",
          Position:=1,
          AllowSubAction:=False,
          UseTimeout:=True)>
Public Class clsJSON_Remove_Element
    Implements IAction

#Region "Properties "
    ''' <summary>
    ''' JSON_IN has no Required attribute, so an empty or unresolved value is passed to the clsJSON
    ''' constructor without any check here; only the object name is validated in Run.
    ''' </summary>
    <CategoryOrder("GLOBAL_CATEGORY_INPUT", 1)>
    <DisplayName("JSON_JSON_IN")>
    <Description("JSON_JSON_IN_DESCRIPTION")>
    <PropertyOrder(0)>
    <Variable(False)>
    Public Property JSON_IN As String = String.Empty

    ''' <summary>
    ''' Marked Required, and Run checks it again after resolving because variable expansion can
    ''' still yield blank text.
    ''' </summary>
    <CategoryOrder("GLOBAL_CATEGORY_INPUT", 1)>
    <DisplayName("JSON_ELEMENT_REMOVE_NAME")>
    <Description("JSON_OBJECT_ADD_NAME_DESCRIPTION")>
    <PropertyOrder(1)>
    <Variable(False)>
    <Required>
    Public Property JSON_OBJECT_NAME As String = String.Empty

    ''' <summary>
    ''' Optional; an empty path is passed to RemoveElement unchanged.
    ''' </summary>
    <CategoryOrder("GLOBAL_CATEGORY_INPUT", 1)>
    <DisplayName("JSON_ELEMENT_REMOVE_PATH_IN")>
    <Description("JSON_ELEMENT_REMOVE_PATH_DESCRIPTION")>
    <PropertyOrder(2)>
    <Variable(False)>
    Public Property JSON_PATH As String = String.Empty

    ''' <summary>
    ''' Output properties name the variables to write to: Run uses the property value as the key in
    ''' context.Variable.Set rather than resolving it.
    ''' </summary>
    <CategoryOrder("GLOBAL_CATEGORY_OUTPUT", 2)>
    <DisplayName("JSON_JSON_OUT")>
    <Description("JSON_JSON_OUT_DESCRIPTION")>
    <PropertyOrder(0)>
    <Variable(True)>
    Public Property JSON_OUT As String = String.Empty

    ''' <summary>
    ''' Receives whatever path string RemoveElement returns, unchanged.
    ''' </summary>
    <CategoryOrder("GLOBAL_CATEGORY_OUTPUT", 2)>
    <DisplayName("JSON_PATH_OUT")>
    <Description("JSON_PATH_OUT_DESCRIPTION")>
    <PropertyOrder(1)>
    <Variable(True)>
    Public Property JSON_PATH_OUT As String = String.Empty

#End Region

    ''' <summary>
    ''' Removes one element and writes back both the rewritten document and the path returned by
    ''' RemoveElement.
    ''' </summary>
    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run

        ' Any exception from resolving, parsing or removing ends the run before either output
        ' variable is set.
        Try

            Dim sJson As String = String.Empty
            Dim sResult As String = String.Empty
            Dim sJSON_OBJECT_NAME As String = String.Empty
            Dim sJSON_PATH As String = String.Empty
            Dim sJSON_PATH_OUT As String = String.Empty


            ' Each input is resolved through the run context first, so properties may hold
            ' variable references instead of literal text.
            sJson = context.Variable.Resolve(JSON_IN)
            sJSON_OBJECT_NAME = context.Variable.Resolve(Me.JSON_OBJECT_NAME)
            sJSON_PATH = context.Variable.Resolve(Me.JSON_PATH)

            ' Checked after resolving, because a variable reference can expand to blank text.
            ' Whitespace-only names are rejected too. The message is a resource key, not display
            ' text.
            If sJSON_OBJECT_NAME Is Nothing OrElse sJSON_OBJECT_NAME.Trim = String.Empty Then
                Throw New Exception("JSON_ERROR_MISSING_OBJECTNAME")
            End If

            Dim o As New clsJSON(sJson)
            ' Removal changes the parsed object in place, which is why o.ToString afterwards gives
            ' the edited document.
            sJSON_PATH_OUT = o.RemoveElement(sJSON_OBJECT_NAME, sJSON_PATH)

            ' The whole document after removal is serialized, not only the part that changed.
            sResult = o.ToString

            ' Both outputs are written only after removal and serialization have succeeded, so a
            ' failure leaves them untouched.
            context.Variable.Set(Me.JSON_OUT, sResult)
            context.Variable.Set(Me.JSON_PATH_OUT, sJSON_PATH_OUT)

        Catch ex As Exception
            ' A bare Throw rethrows the same exception with its original stack trace; the Catch
            ' adds no handling.
            Throw
        End Try

    End Sub
End Class
