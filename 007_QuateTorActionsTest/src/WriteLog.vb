' Writes a configurable message to the run log: on each Run, Text is resolved through the
' context's variable resolver and logged at the selected LogLevel.
Imports System.ComponentModel
Imports QuateTor.Interfaces

<Action("{CB83504F-3A7C-407E-9489-7ECFCB8FFCEF}",
    Name:="WriteLog",
    Title:="WriteLog_Title",
    Category:="TestAction_Catrgory",
    Description:="WriteLog_Description",
    Position:=5)>
Public Class WriteLog
    Implements IAction
    ''' <summary>
    ''' Defaults give an empty message at Info level until the properties are set.
    ''' </summary>
    Public Sub New()
        Me.Text = ""
        Me.LogLevel = LogLevelEnum.Info
    End Sub

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("WriteLog_Text_DisplayName")>
    <Description("WriteLog_Text_Description")>
    <PropertyOrder(1)>
    <Variable(False)>
    Public Property Text As String


    <CategoryOrder("Global_Category_Options", 2)>
    <DisplayName("WriteLog_LogLevel_DisplayName")>
    <Description("WriteLog_LogLevel_Description")>
    <PropertyOrder(1)>
    Public Property LogLevel As LogLevelEnum


    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        ' Resolution happens on every call, so the message reflects variable values at execution
        ' time rather than when Text was assigned.
        context.Log(LogLevel, context.Variable.Resolve(Text))
    End Sub

    ''' <summary>
    ''' The Description strings label the levels, so Warn appears as "Warning".
    ''' </summary>
    Public Enum LogLevelEnum
        <Description("Off")>
        Off
        <Description("Trace")>
        Trace
        <Description("Debug")>
        Debug
        <Description("Info")>
        Info
        <Description("Warning")>
        Warn
        <Description("Error")>
        [Error]
        <Description("Fatal")>
        Fatal
    End Enum
End Class
