' Adds a named child to a JSON text as a workflow action. Run resolves the input JSON, name and
' target path, fetches the value object from the variable named by JSON_Value, and passes them to
' clsJSON.AddObject. The updated document text and the new child's path are then written to the
' variables named by JSON_OUT and JSON_PATH_OUT.
Imports System.ComponentModel
Imports QuateTor.Interfaces

<Action("{5E34E846-0715-45F1-AF3C-6A91E3F1F085}", Name:="JSON_ADD_OBJECT", Title:="JSON_ADD_OBJECT_TITLE", Description:="JSON_ADD_OBJECT_TITLE_DESCRIPTPION", Category:="JSON_CATEGORY", Position:=1, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsJSON_AddObject
    Implements IAction

#Region "Properties"

    <CategoryOrder("GLOBAL_CATEGORY_INPUT", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("JSON_JSON_IN")>
    <Description("JSON_JSON_IN_DESCRIPTION")>
    <PropertyOrder(0)>
    <Variable(False)>
    Public Property JSON_IN As String = String.Empty


    <CategoryOrder("GLOBAL_CATEGORY_INPUT", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("JSON_OBJECT_ADD_NAME")>
    <Description("JSON_OBJECT_ADD_NAME_DESCRIPTION")>
    <PropertyOrder(1)>
    <Variable(False)>
    Public Property JSON_OBJECT_NAME As String = String.Empty

    <CategoryOrder("GLOBAL_CATEGORY_INPUT", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("JSON_PATH_IN")>
    <Description("JSON_PATH_IN_DESCRIPTION")>
    <PropertyOrder(2)>
    <Variable(False)>
    Public Property JSON_PATH As String = String.Empty

    ''' <summary>
    ''' Holds a variable name; the object stored under it decides what is added, with a DataTable or
    ''' List(Of Object) becoming an array and anything else an empty object.
    ''' </summary>
    <CategoryOrder("GLOBAL_CATEGORY_INPUT", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("JSON_VALUE_OBJECT")>
    <Description("JSON_VALUE_OBJECT_DESCRIPTION")>
    <PropertyOrder(3)>
    <Variable(True)>
    Public Property JSON_Value As Object

    <CategoryOrder("GLOBAL_CATEGORY_OUTPUT", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("JSON_JSON_OUT")>
    <Description("JSON_JSON_OUT_DESCRIPTION")>
    <PropertyOrder(0)>
    <Variable(True)>
    Public Property JSON_OUT As String = String.Empty

    <CategoryOrder("GLOBAL_CATEGORY_OUTPUT", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("JSON_PATH_OUT")>
    <Description("JSON_PATH_OUT_DESCRIPTION")>
    <PropertyOrder(1)>
    <Variable(True)>
    Public Property JSON_PATH_OUT As String = String.Empty
#End Region

#Region "Methods"

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Try
            Dim sJSON As String = String.Empty
            Dim sNewJSON As String = String.Empty
            Dim sNewJSON_Name As String = String.Empty
            Dim sNewJSON_Path As String = String.Empty
            Dim sOutPath As String = String.Empty

            ' Empty resolved input gives clsJSON an empty root object to add to.
            sJSON = context.Variable.Resolve(JSON_IN)
            sNewJSON_Name = context.Variable.Resolve(JSON_OBJECT_NAME)
            sNewJSON_Path = context.Variable.Resolve(JSON_PATH)
            Dim oValue As Object
            ' With no value variable set, an empty string is passed, which AddObject turns into an
            ' empty object.
            If JSON_Value Is Nothing Then
                oValue = String.Empty
            Else
                ' Get, not Resolve, so a stored DataTable or list reaches AddObject as an object
                ' rather than as text.
                oValue = context.Variable.Get(CStr(JSON_Value))
            End If

            '**************************

            Dim oJSON As New clsJSON(sJSON)
            ' An empty path adds the child at the root; a path matching nothing makes AddObject
            ' throw.
            sOutPath = oJSON.AddObject(sObjectPath:=sNewJSON_Path, sName:=sNewJSON_Name, oValue:=oValue)
            sNewJSON = oJSON.ToString

            '**************************
            context.Variable.Set(JSON_OUT, sNewJSON)
            ' For example "items" after adding "items" at the root, or "a.items" under path "a".
            context.Variable.Set(JSON_PATH_OUT, sOutPath)
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

End Class
