' Lets a job tell ViewBox which follow-up steps it wants. The action turns four Boolean options
' into one ActionExecuteEnum flag value and stores it in a run variable with a fixed name.
Imports System.ComponentModel
Imports QuateTor.Interfaces

<Action("{38833703-30FC-4F76-A71B-22E995B10875}",
        Name:="ViewBox Return", Title:="ViewBoxReturn_Title", Description:="ViewBoxReturn_Description", Category:="ViewBox_Category",
        Position:=3, AllowSubAction:=False)>
Public Class ViewBoxReturn : Implements IAction

    ''' <summary>
    ''' Refresh Class Area
    ''' </summary>
    <CategoryOrder("Global_Category_Options", 1)>
    <DisplayName("ViewBoxReturn_RefreshClassArea_DisplayName")>
    <Description("ViewBoxReturn_RefreshClassArea_Description")>
    <DefaultValue(False)>
    <PropertyOrder(1)>
    Public Property RefreshClassArea As Boolean = False

    ''' <summary>
    ''' Refresh link area
    ''' </summary>
    <CategoryOrder("Global_Category_Options", 1)>
    <DisplayName("ViewBoxReturn_RefreshLinkArea_DisplayName")>
    <Description("ViewBoxReturn_RefreshLinkArea_Description")>
    <DefaultValue(False)>
    <PropertyOrder(2)>
    Public Property RefreshLinkArea As Boolean = False

    ''' <summary>
    ''' ViewBox Action Error
    ''' </summary>
    <CategoryOrder("Global_Category_Options", 1)>
    <DisplayName("ViewBoxReturn_Error_DisplayName")>
    <Description("ViewBoxReturn_Error_Description")>
    <DefaultValue(False)>
    <PropertyOrder(3)>
    Public Property [Error] As Boolean = False

    ''' <summary>
    ''' Close ViewBox
    ''' </summary>
    <CategoryOrder("Global_Category_Options", 1)>
    <DisplayName("ViewBoxReturn_CloseViewBox_DisplayName")>
    <Description("ViewBoxReturn_CloseViewBox_Description")>
    <DefaultValue(False)>
    <PropertyOrder(4)>
    Public Property CloseViewBox As Boolean = False

    Public Sub Run(context As QuateTor.Interfaces.IRunContext, options As QuateTor.Interfaces.IRunOptions) Implements IAction.Run
        ' Starts from None and ORs in one flag for each enabled option, so any mix can be
        ' combined. With RefreshClassArea and CloseViewBox set, the result is CreateClassArea Or
        ' CloseWindow; with all four off, it stays None.
        Dim retValue As Global.ViewBox.ActionExecuteEnum = Global.ViewBox.ActionExecuteEnum.None
        If RefreshClassArea Then retValue = retValue Or Global.ViewBox.ActionExecuteEnum.CreateClassArea
        If RefreshLinkArea Then retValue = retValue Or Global.ViewBox.ActionExecuteEnum.CreateLinkArea
        If [Error] Then retValue = retValue Or Global.ViewBox.ActionExecuteEnum.ErrorRunning
        If CloseViewBox Then retValue = retValue Or Global.ViewBox.ActionExecuteEnum.CloseWindow

        ' The variable name is fixed, not configurable, so the value is always found under
        ' ViewBox_ActionExecuteReturn, and a second run in the same context writes to that same
        ' name.
        context.Variable.Set("ViewBox_ActionExecuteReturn", retValue)
    End Sub

End Class
