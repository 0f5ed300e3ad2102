' Runs as a workflow action that reads JSON text and a path from two input properties and resolves
' each through the run context's variables. It hands both to clsJSON to pick out a part of the
' document. The string returned by GetJSONString is written to the variable named by JSON_OUT, and
' the variable named by JSON_PATH_OUT is always set empty.
Imports System.ComponentModel
Imports QuateTor.Interfaces


<Interfaces.Action("{E89A6DA5-8E48-4714-8952-86D4D349555A}", _
                Name:="JSON_SUBSET", _
                Title:="JSON_SUBSET_TITLE", Description:="JSON_SUBSET_DESCRIPTION", Category:="JSON_CATEGORY", Position:=1, AllowSubAction:=False, _
                UseTimeout:=True)> _
Public Class clsJSON_Subset
    Implements Interfaces.IAction

    ''' <summary>
    ''' The value goes through Resolve before use, so it may hold variable references rather than
    ''' literal JSON.
    ''' </summary>
    <PropertyOrder(0), Interfaces.Variable(False), DisplayName("JSON_JSON_IN"), Description("JSON_JSON_IN_DESCRIPTION")>
    <Interfaces.CategoryOrder("GLOBAL_CATEGORY_INPUT", 1)>
    Public Property JSON_IN As String = String.Empty
    <PropertyOrder(2), Interfaces.Variable(False), DisplayName("JSON_SUBSET_PATH_IN"), Description("JSON_SUBSET_PATH_IN_DESCRIPTION")>
    <Interfaces.CategoryOrder("GLOBAL_CATEGORY_INPUT", 1)>
    Public Property JSON_PATH As String = String.Empty

    ''' <summary>
    ''' Used as the target name for context.Variable.Set, not read as data.
    ''' </summary>
    <PropertyOrder(0), Interfaces.Variable(True), DisplayName("JSON_JSON_OUT"), Description("JSON_JSON_OUT_DESCRIPTION")>
    <Interfaces.CategoryOrder("GLOBAL_CATEGORY_OUTPUT", 2)>
    Public Property JSON_OUT As String = String.Empty
    <PropertyOrder(1), Interfaces.Variable(True), DisplayName("JSON_PATH_OUT"), Description("JSON_PATH_OUT_DESCRIPTION")>
    <Interfaces.CategoryOrder("GLOBAL_CATEGORY_OUTPUT", 2)>
    Public Property JSON_PATH_OUT As String = String.Empty

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements Interfaces.IAction.Run
        Try
            Dim STR As String = String.Empty
            Dim STR_RESULT As String = String.Empty
            Dim STR_SUBSET As String = String.Empty
            Dim STR_SUBSET_RESULT As String = String.Empty

            STR = context.Variable.Resolve(JSON_IN)
            STR_SUBSET = context.Variable.Resolve(JSON_PATH)

            Dim JSON As New clsJSON(STR)

            ' The resolved path is applied to the parsed document, and the returned string becomes
            ' the output unchanged.
            STR_RESULT = JSON.GetJSONString(STR_SUBSET)

            context.Variable.Set(JSON_OUT, STR_RESULT)
            context.Variable.Set(JSON_PATH_OUT, String.Empty)
        Catch ex As Exception
            ' Rethrows with the original stack trace, so a failure in resolving, parsing or lookup
            ' reaches the caller before any output variable is written.
            Throw
        End Try
    End Sub

End Class
