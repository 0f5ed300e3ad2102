Imports System.ComponentModel
Imports NDde.Client
Imports QuateTor.Interfaces

''' <summary>
''' Registers the class as an action with a fixed GUID; sub-actions are disallowed and a timeout is
''' used.
''' </summary>
<QuateTor.Interfaces.ActionAttribute("{937F0741-9EC4-4830-8EDD-0EDCA895C0D7}", Name:="ME10_WriteProperty", Title:="ME10_PROPERTY_WRITE_TITLE", Description:="ME10_PROPERTY_WRITE_DESCRITPION", Category:="ME10_PROPERTY_WRITE_CATEGORY", Position:=2, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsME10WriteProperty
    Implements QuateTor.Interfaces.IAction

    <QuateTor.Interfaces.CategoryOrderAttribute("GLOBAL_CATEGORY_INPUT", QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.First)>
    <QuateTor.Interfaces.PropertyOrderAttribute(0)>
    <DisplayName("ME10_CONNECTION")>
    <Description("ME10_CONNECTION_DESCRIPTION")>
    <DefaultValue("ME10")>
    <QuateTor.Interfaces.RequiredAttribute()>
    <QuateTor.Interfaces.VariableAttribute(True)>
    Public Property Connection As String = "ME10"

    ''' <summary>
    ''' Resolved, then placed inside INFOS ('...') with each single quote doubled, so a name like
    ''' a'b is sent as 'a''b'.
    ''' </summary>
    <QuateTor.Interfaces.CategoryOrderAttribute("GLOBAL_CATEGORY_INPUT", QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.First)>
    <QuateTor.Interfaces.PropertyOrderAttribute(0)>
    <DisplayName("ME10_PROPERTYNAME")>
    <Description("ME10_PROPERTYNAME_DESCRIPTION")>
    <QuateTor.Interfaces.RequiredAttribute()>
    <QuateTor.Interfaces.VariableAttribute(False)>
    Public Property PropertyName As String = ""

    ''' <summary>
    ''' Resolved and sent as the CHANGE_TEXT text, with single quotes doubled the same way; an empty
    ''' result is replaced by a single space.
    ''' </summary>
    <QuateTor.Interfaces.CategoryOrderAttribute("GLOBAL_CATEGORY_INPUT", QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.First)>
    <QuateTor.Interfaces.PropertyOrderAttribute(0)>
    <DisplayName("ME10_PROPERTYVALUE")>
    <Description("ME10_PROPERTYVALUE_DESCRIPTION")>
    <QuateTor.Interfaces.RequiredAttribute()>
    <QuateTor.Interfaces.VariableAttribute(False)>
    Public Property PropertyValue As String = ""

    ''' <summary>
    ''' Text that Run converts with CLng and passes to its one Execute call as milliseconds.
    ''' </summary>
    <QuateTor.Interfaces.CategoryOrderAttribute("GLOBAL_CATEGORY_INPUT", QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.First)>
    <QuateTor.Interfaces.PropertyOrderAttribute(0)>
    <DisplayName("ME10_TIMEOUT")>
    <Description("ME10_TIMEOUT_DESCRIPTION")>
    <QuateTor.Interfaces.RequiredAttribute()>
    <QuateTor.Interfaces.VariableAttribute(False)>
    Public Property Timeout As String = "60000"

    ''' <summary>
    ''' Resolves the name, value and timeout, then sends a single command string built from
    ''' INQ_SELECTED_ELEM and CHANGE_TEXT. Nothing reaches ME10 until all three inputs have been
    ''' resolved.
    ''' </summary>
    Public Sub Run(context As QuateTor.Interfaces.IRunContext, options As QuateTor.Interfaces.IRunOptions) Implements QuateTor.Interfaces.IAction.Run
        Try

            If Me.Connection Is Nothing OrElse Me.Connection.Length = 0 Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_ME10_MISSING)
            End If
            ' A stored object of another type throws InvalidCastException here, and the Catch
            ' later rewraps it.
            Dim ME10 = DirectCast(ME10Connection.Get(context, Me.Connection), DdeClient)
            If ME10 Is Nothing Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_ME10_OBJECT_ERROR)
            End If

            ' Name and value are resolved against workflow variables before they are placed in the
            ' command string.
            Dim PropertyValue = context.Variable.Resolve(Me.PropertyValue)
            Dim PropertyName As String = String.Empty
            PropertyName = context.Variable.Resolve(Me.PropertyName)
            ' Resolved after the name and value, so a non-numeric timeout fails only once both are
            ' resolved; "60000" gives 60000 ms.
            Dim Timeout = CLng(context.Variable.Resolve(Me.Timeout))

            ' An empty value is sent as one space, so CHANGE_TEXT never receives '' as its text.
            If PropertyValue.Length = 0 Then
                PropertyValue = " "
            End If

            ' The inquiry and the change travel in one string, so INQ 101 reads the result of this
            ' INQ_SELECTED_ELEM. Splitting this into two Execute calls would separate the change
            ' from its inquiry.
            ME10.Execute("INQ_SELECTED_ELEM GLOBAL INFOS ('" & PropertyName.Replace("'", "''") & "') END CHANGE_TEXT '" & PropertyValue.Replace("'", "''") & "' GLOBAL (INQ 101) END", Timeout)

        Catch ex As Exception
            ' Rethrows with only the message; the inner exception and stack trace are dropped.
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub

End Class
