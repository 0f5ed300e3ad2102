Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports SolidWorks.Interop.sldworks

''' <summary>
''' Registers the action under a fixed GUID, with resource keys for its title, description and
''' category; Position sets its place within that category.
''' </summary>
<Action("{B4DB9990-B245-4E8D-A91E-E814B7B52347}", Name:="GetPIDFromSWX",
        Title:="GetPIDFromSWX_Title", Description:="GetPIDFromSWX_Description", Category:="Global_Category_SolidWorksApplication", Position:=4)>
Public Class GetPIDFromSWX
    Implements IAction
#Region "Properties"

    ''' <summary>
    ''' Names the run-context variable expected to hold the SolidWorks application object; defaults
    ''' to "SOLIDWORKS".
    ''' </summary>
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Global_SolidWorks_DisplayName")>
    <Description("Global_SolidWorks_Description")>
    <DefaultValue("SOLIDWORKS")>
    <PropertyOrder(1), Variable(True), Required()>
    Public Property SolidWorks As String = "SOLIDWORKS"

    ''' <summary>
    ''' Names the run-context variable that receives the process ID; defaults to "PID".
    ''' </summary>
    <CategoryOrder("Global_Category_Output", 2)>
    <DisplayName("GetPIDFromSWX_Variable_DisplayName")>
    <Description("GetPIDFromSWX_Variable_Description")>
    <DefaultValue("PID")>
    <PropertyOrder(1), Variable(True), Required()>
    Public Property Variable As String = "PID"

#End Region


#Region "Implementation of IAction"

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

        ' Rejects a null or empty input name before the context is read.
        If String.IsNullOrEmpty(SolidWorks) Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, SolidWorks))
        End If

        ' An empty output name is refused here, since there would be nowhere to store the ID.
        If Variable Is Nothing OrElse Variable.Length = 0 Then
            Throw New ApplicationException(My.Resources.Language.GetPIDFromSWX_Msg_VariableNameNotSubmitted)
        End If

        ' The SolidWorks variable must already hold the application object, as stored by
        ' OpenSWX; an empty entry fails here before any cast is tried.
        If context.Variable.[Get](SolidWorks) Is Nothing Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningSolidWorksInVariable, SolidWorks))
        End If
        ' A failed cast or a failed process-ID call is reported with the same message as an empty
        ' variable.
        Try
            Dim swApp As SldWorks = DirectCast(context.Variable.[Get](SolidWorks), SldWorks)
            ' GetProcessID is read from the live application object and stored under the output
            ' variable's name.
            context.Variable.Set(Variable, swApp.GetProcessID)
        Catch e As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningSolidWorksInVariable, SolidWorks))
        End Try

    End Sub


#End Region
End Class
