' Adds a named attribute to a JSON document and returns the updated text and a path through
' run-time variables. Run resolves the input JSON, attribute name, target path and value. It
' rejects a blank name, then loads the JSON into a clsJSON object. Next it calls AddAttribute and
' serializes the result with ToString. Both outputs are written only after every step has
' succeeded.
Imports System.ComponentModel
Imports QuateTor.Interfaces

<ActionAttribute("{C220ABA6-A56C-4214-A204-4A05570B2FCA}", Name:="JSON_ADD_ATTRIBUTE", Title:="JSON_ADD_ATTRIBUTE_TITLE", Description:="JSON_ADD_ATTRIBUTE_TITLE_DESCRIPTION", Category:="JSON_CATEGORY", Position:=1, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsJSON_AddAttribute
    Implements IAction

#Region "Properties"

#Region "Properties General"

    Private _JSON_IN As String = String.Empty
    <CategoryOrder("GLOBAL_CATEGORY_INPUT", CategoryOrderAttribute.CategoryPosition.Before_1)>
    <DisplayName("JSON_JSON_IN")>
    <Description("JSON_JSON_IN_DESCRIPTION")>
    <PropertyOrder(0)>
    <Variable(False)>
    Public Property JSON_IN() As String
        Get
            Return _JSON_IN
        End Get
        Set
            _JSON_IN = Value
        End Set
    End Property

    ''' <summary>
    ''' Required by the attribute, and also checked again in Run after resolution, because a
    ''' variable can resolve to blank text.
    ''' </summary>
    Private _JSON_OBJECT_NAME As String = String.Empty
    <CategoryOrder("GLOBAL_CATEGORY_INPUT", CategoryOrderAttribute.CategoryPosition.Before_1)>
    <DisplayName("JSON_ATTRIBUTE_ADD_NAME")>
    <Description("JSON_ATTRIBUTE_ADD_NAME_DESCRIPTION")>
    <PropertyOrder(1)>
    <Required()>
    <Variable(False)>
    Public Property JSON_OBJECT_NAME() As String
        Get
            Return _JSON_OBJECT_NAME
        End Get
        Set
            _JSON_OBJECT_NAME = Value
        End Set
    End Property

    ''' <summary>
    ''' Passed unchanged to AddAttribute as the location of the new attribute. It may be left empty.
    ''' </summary>
    Private _JSON_PATH As String = String.Empty
    <CategoryOrder("GLOBAL_CATEGORY_INPUT", CategoryOrderAttribute.CategoryPosition.Before_1)>
    <DisplayName("JSON_PATH_IN")>
    <Description("JSON_PATH_IN_DESCRIPTION")>
    <PropertyOrder(2)>
    <Variable(False)>
    Public Property JSON_PATH() As String
        Get
            Return _JSON_PATH
        End Get
        Set
            _JSON_PATH = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other fields, it starts as Nothing rather than an empty string.
    ''' </summary>
    Private _JSON_Value As String
    <CategoryOrder("GLOBAL_CATEGORY_INPUT", CategoryOrderAttribute.CategoryPosition.Before_1)>
    <DisplayName("JSON_ATTRIBUTE_VALUE")>
    <Description("JSON_ATTRIBUTE_VALUE_DESCRIPTION")>
    <PropertyOrder(3)>
    <Variable(False)>
    Public Property JSON_Value() As String
        Get
            Return _JSON_Value
        End Get
        Set
            _JSON_Value = Value
        End Set
    End Property

#End Region

#Region "Properties Output"

    ''' <summary>
    ''' Names the variable that receives the serialized JSON after the attribute has been added.
    ''' </summary>
    Private _JSON_OUT As String = String.Empty
    <CategoryOrder("GLOBAL_CATEGORY_OUTPUT", CategoryOrderAttribute.CategoryPosition.Before_2)>
    <DisplayName("JSON_JSON_OUT")>
    <Description("JSON_JSON_OUT_DESCRIPTION")>
    <PropertyOrder(0)>
    <Variable(True)>
    Public Property JSON_OUT() As String
        Get
            Return _JSON_OUT
        End Get
        Set
            _JSON_OUT = Value
        End Set
    End Property

    ''' <summary>
    ''' Names the variable that receives the path string returned by AddAttribute.
    ''' </summary>
    Private _JSON_PATH_OUT As String = String.Empty
    <CategoryOrder("GLOBAL_CATEGORY_OUTPUT", CategoryOrderAttribute.CategoryPosition.Before_2)>
    <DisplayName("JSON_PATH_OUT")>
    <Description("JSON_PATH_OUT_DESCRIPTION")>
    <PropertyOrder(1)>
    <Variable(True)>
    Public Property JSON_PATH_OUT() As String
        Get
            Return _JSON_PATH_OUT
        End Get
        Set
            _JSON_PATH_OUT = Value
        End Set
    End Property

#End Region

#End Region

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Try

            Dim strJSON_In As String = String.Empty
            Dim strJSON_Out As String = String.Empty
            Dim strJSON_OBJECTNAME As String = String.Empty
            Dim strJSON_PATH As String = String.Empty
            Dim strJSON_PATH_OUT As String = String.Empty
            Dim objJSON As clsJSON

            strJSON_In = context.Variable.Resolve(JSON_IN)
            strJSON_OBJECTNAME = context.Variable.Resolve(JSON_OBJECT_NAME)
            strJSON_PATH = context.Variable.Resolve(JSON_PATH)
            ' Held as Object here and converted with CStr only when it is passed to AddAttribute,
            ' so AddAttribute always receives a String.
            Dim Value As Object = context.Variable.Resolve(JSON_Value)

            ' Trim is used only for this test. A name such as "   " is rejected before any JSON is
            ' parsed, while a name with surrounding spaces is passed on untrimmed. The exception
            ' text is the key "JSON_ERROR_MISSING_OBJECTNAME" rather than a sentence.
            If strJSON_OBJECTNAME Is Nothing OrElse strJSON_OBJECTNAME.Trim = String.Empty Then Throw New Exception("JSON_ERROR_MISSING_OBJECTNAME")

            objJSON = New clsJSON(strJSON_In)

            ' AddAttribute changes objJSON in place and returns a path, which is why ToString must
            ' come after it to include the new attribute.
            strJSON_PATH_OUT = objJSON.AddAttribute(strJSON_OBJECTNAME, CStr(Value), strJSON_PATH)
            strJSON_Out = objJSON.ToString()

            ' These two Set calls come after every step that can fail. If parsing or adding
            ' throws, neither output variable is changed.
            context.Variable.Set(JSON_OUT, strJSON_Out)
            context.Variable.Set(JSON_PATH_OUT, strJSON_PATH_OUT)

        Catch ex As Exception
            ' A bare Throw rethrows the same exception with its original stack trace, so callers
            ' see the same error as without the Try block.
            Throw
        End Try

    End Sub

End Class
