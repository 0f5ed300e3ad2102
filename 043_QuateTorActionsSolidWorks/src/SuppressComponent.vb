' Workflow action that sets the suppression state of one component in the assembly that is active
' in a SOLIDWORKS instance held in a run variable. Run checks its inputs in turn, resolves the
' component name through the run variables and selects the component by name. It changes the
' component's state only when that state differs from the chosen one.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

<Action("{8D658488-2803-431E-B802-216239A5219B}",
        Name:="SuppressComponents",
        Category:="Global_Category_SolidWorks",
        Title:="SuppressComponents_Title",
        Description:="SuppressComponents_Description",
        UseTimeout:=true,
        Position:=0)>
Public Class SuppressComponent
    Implements IAction

    ''' <summary>
    ''' The numeric values go straight to SetSuppression2 and are compared with GetSuppression, so
    ''' they have to stay equal to the state codes those calls use.
    ''' </summary>
    Public Enum MySuppressionState

        <Description("SuppressComponents_Suppressed_Displayname")>
        Suppressed = &H0

        <Description("SuppressComponents_Resolved_Displayname")>
        Resolved = &H3
    End Enum

    ''' <summary>
    ''' Suppressed is set here as the starting value, because the property carries no DefaultValue
    ''' attribute.
    ''' </summary>
    Public Sub New()
        SuppressionState = MySuppressionState.Suppressed
    End Sub

#Region "Properties"

    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("Global_SolidWorks_DisplayName")>
    <Description("Global_SolidWorks_Description")>
    <DefaultValue("SOLIDWORKS")>
    <PropertyOrder(1)>
    <Variable(True)>
    <Required>
    Public Property SolidWorks As String = "SOLIDWORKS"

    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("SuppressComponents_SuppressionState_DisplayName")>
    <Description("SuppressComponents_SuppressionState_Description")>
    <PropertyOrder(2)>
    <Required>
    Public Property SuppressionState As MySuppressionState

    <CategoryOrder("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("SuppressComponents_Component_DisplayName")>
    <Description("SuppressComponents_Component_Description")>
    <PropertyOrder(1)>
    <Variable(False)>
    <Required>
    Public Property Component As String = ""

#End Region

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

        If String.IsNullOrEmpty(SolidWorks) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariableForSolidWorks)
        End If

        If context.Variable.[Get](SolidWorks) Is Nothing Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningSolidWorksInVariable, SolidWorks))
        End If

        Dim swApp As SldWorks
        Dim myComponent As String
        ' The variable holds an untyped object. If that object is not an SldWorks instance, the
        ' conversion throws, and the action reports it as a missing SOLIDWORKS variable.
        Try
            swApp = context.Variable.[Get](SolidWorks)
        Catch e As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, SolidWorks))
        End Try

        If String.IsNullOrEmpty(Component) Then
            Throw New ApplicationException(My.Resources.Language.SuppressComponent_Msg_NoComponent)
        End If

        Dim swDoc As ModelDoc2 = swApp.ActiveDoc

        If (swDoc Is Nothing) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDocumentOpenToEdit)
        End If

        If swDoc.GetType <> swDocumentTypes_e.swDocASSEMBLY Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAssembly)
        End If

        myComponent = context.Variable.Resolve(Component)

        ' SelectByID2 is called with append set to True, so clearing first makes item 1 of the
        ' selection manager the component just selected and not something picked earlier.
        swDoc.ClearSelection2(True)

        swDoc.Extension.SelectByID2(myComponent, "COMPONENT", 0, 0, 0, True, -1, Nothing, 0)

        Dim swComp As Component2 = CType(swDoc.SelectionManager, SelectionMgr).GetSelectedObject6(1, -1)

        ' When no component of that name is found, swComp is Nothing and the action ends without
        ' an error or a change.
        With swComp
            If swComp IsNot Nothing Then
                If .GetSuppression <> SuppressionState Then
                    .SetSuppression2(SuppressionState)
                End If
            End If
        End With
    End Sub


End Class
