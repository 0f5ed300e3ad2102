' Pauses the running job for a configured number of milliseconds.
Imports System.ComponentModel
Imports QuateTor.Interfaces

<ActionAttribute("{1CA87C69-63C3-4417-8E8B-FEE05D9180BC}", Name:="Sleep", Title:="Sleep_Title", Description:="Sleep_Description", Category:="Global_Category_Commands", Position:=8, AllowSubAction:=False)>
Public Class Sleep
    Implements IAction

    ''' <summary> Wert </summary>
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Sleep_Milliseconds_DisplayName")>
    <Description("Sleep_Milliseconds_Description")>
    <DefaultValue(0)>
    <PropertyOrder(1)>
    <Required>
    Public Property Milliseconds As New Integer

    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run
        ' Blocks the calling thread; 0 only gives up the rest of the time slice, and a negative
        ' value other than -1 throws.
        Threading.Thread.Sleep(Milliseconds)
    End Sub
End Class
