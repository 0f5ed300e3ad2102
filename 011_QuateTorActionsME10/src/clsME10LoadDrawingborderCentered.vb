Imports System.ComponentModel
Imports NDde.Client
Imports QuateTor.Interfaces

''' <summary>
''' Marks the class as a QuateTor action under a fixed GUID, with AllowSubAction set to False and
''' UseTimeout set to True.
''' </summary>
<QuateTor.Interfaces.ActionAttribute("{3C5B2CA7-F362-4B1D-AC1F-EF635BE3B732}", Name:="ME10_LoadDrawingBorderCentered", Title:="ME10_LOADBORDERFILE_TITLE", Description:="ME10_LOADBORDERFILE_DESCRITPION", Category:="ME10_LOADBORDERFILE_CATEGORY", Position:=2, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsME10LoadDrawingborderCentered
    Implements QuateTor.Interfaces.IAction

    ''' <summary>
    ''' This is the name handed to ME10Connection.Get along with the run context. Run rejects
    ''' Nothing or an empty string before that lookup.
    ''' </summary>
    <QuateTor.Interfaces.CategoryOrderAttribute("GLOBAL_CATEGORY_INPUT", QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.First)>
    <QuateTor.Interfaces.PropertyOrderAttribute(0)>
    <DisplayName("ME10_CONNECTION")>
    <Description("ME10_CONNECTION_DESCRIPTION")>
    <DefaultValue("ME10")>
    <QuateTor.Interfaces.RequiredAttribute()>
    <QuateTor.Interfaces.VariableAttribute(True)>
    Public Property Connection As String = "ME10"

    ''' <summary>
    ''' Resolved through context.Variable.Resolve at run time, then placed unchanged between single
    ''' quotes in the LOAD command.
    ''' </summary>
    <QuateTor.Interfaces.CategoryOrderAttribute("GLOBAL_CATEGORY_INPUT", QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.First)>
    <QuateTor.Interfaces.PropertyOrderAttribute(0)>
    <DisplayName("ME10_BORDERFILEPATH")>
    <Description("ME10_BORDERFILEPATH_DESCRIPTION")>
    <QuateTor.Interfaces.RequiredAttribute()>
    <QuateTor.Interfaces.VariableAttribute(False)>
    Public Property BorderFilePath As String = ""

    ''' <summary>
    ''' Kept as text so it can be resolved at run time. Run converts it with CLng, and each of the
    ''' eight Execute calls gets the same value in milliseconds.
    ''' </summary>
    <QuateTor.Interfaces.CategoryOrderAttribute("GLOBAL_CATEGORY_INPUT", QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.First)>
    <QuateTor.Interfaces.PropertyOrderAttribute(0)>
    <DisplayName("ME10_TIMEOUT")>
    <Description("ME10_TIMEOUT_DESCRIPTION")>
    <QuateTor.Interfaces.RequiredAttribute()>
    <QuateTor.Interfaces.VariableAttribute(False)>
    Public Property Timeout As String = "60000"

    ''' <summary>
    ''' Sends eight commands over one DdeClient in a fixed order. It declares three LOCAL points,
    ''' inquires the environment, stores the two returned points, computes their midpoint, then
    ''' loads the border file at that midpoint.
    ''' </summary>
    Public Sub Run(context As QuateTor.Interfaces.IRunContext, options As QuateTor.Interfaces.IRunOptions) Implements QuateTor.Interfaces.IAction.Run
        Try

            If Me.Connection Is Nothing OrElse Me.Connection.Length = 0 Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_ME10_MISSING)
            End If
            ' A stored object that is not a DdeClient throws InvalidCastException here, which the
            ' Catch below turns into ApplicationException.
            Dim ME10 = DirectCast(ME10Connection.Get(context, Me.Connection), DdeClient)
            If ME10 Is Nothing Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_ME10_OBJECT_ERROR)
            End If

            ' CLng turns "60000" into 60000 ms, while text such as "abc" throws. Execute takes an
            ' Integer timeout, so a value above Integer.MaxValue overflows when the call is made.
            Dim Timeout = CLng(context.Variable.Resolve(Me.Timeout))

            Dim BorderFilePath As String = String.Empty
            BorderFilePath = context.Variable.Resolve(Me.BorderFilePath)

            ' All three names are declared LOCAL before any LET assigns them.
            ME10.Execute("LOCAL Rahmen_ref_Obenrechts", Timeout)

            ME10.Execute("LOCAL Rahmen_ref_Untenlinks", Timeout)
            ME10.Execute("LOCAL Rahmen_ref_Mitte", Timeout)

            ' INQ 101 and INQ 102 in the next two lines read the result of this inquiry, so it
            ' must stay directly before them.
            ME10.Execute("INQ_ENV 7", Timeout)
            ' INQ 101 fills Rahmen_ref_Untenlinks and INQ 102 fills Rahmen_ref_Obenrechts. The
            ' midpoint below adds the two, so its result does not depend on which point is which.
            ME10.Execute("LET Rahmen_ref_Untenlinks(INQ 101)", Timeout)
            ME10.Execute("LET Rahmen_ref_Obenrechts(INQ 102)", Timeout)

            ' Midpoint of the two points. For example, 0,0 and 420,297 give 210,148.5.
            ME10.Execute("LET Rahmen_ref_Mitte ((Rahmen_ref_Untenlinks + Rahmen_ref_Obenrechts) / 2)", Timeout)

            ' The resolved path goes between single quotes, and Rahmen_ref_Mitte is given as the
            ' point where the file is loaded.
            ME10.Execute("LOAD '" & BorderFilePath & "' Rahmen_ref_Mitte", Timeout)

        Catch ex As Exception
            ' Only the message survives; the original exception type and stack trace are not kept.
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub

End Class
