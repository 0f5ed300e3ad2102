' Workflow action that makes a named configuration active in the part or assembly active in the
' SOLIDWORKS instance stored in a run variable. Run checks the variable, the configuration name
' and the document type, in that order, before it switches.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

<Action("{80231909-FBA4-4FC9-9559-0EF99F30A765}",
        Name:="SwitchConfiguration",
        Category:="Global_Category_SolidWorks",
        Title:="SwitchConfiguration_Title",
        Description:="SwitchConfiguration_Description",
        UseTimeout:=true,
        Position:=0)>
Public Class SwitchConfiguration
    Implements IAction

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
    <DisplayName("SwitchConfiguration_Configuration_DisplayName")>
    <Description("SwitchConfiguration_Configuration_Description")>
    <PropertyOrder(2)>
    <Variable(False)>
    <Required>
    Public Property Configuration As String = ""

#End Region


    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

        If String.IsNullOrEmpty(SolidWorks) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariableForSolidWorks)
        End If

        If context.Variable.[Get](SolidWorks) Is Nothing Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningSolidWorksInVariable, SolidWorks))
        End If

        Dim swApp As SldWorks
        Dim swDoc As ModelDoc2
        Try
            ' If the object in the variable is not an SldWorks instance, the conversion throws,
            ' and the action reports it as a missing SOLIDWORKS variable.
            swApp = context.Variable.[Get](SolidWorks)
        Catch e As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, SolidWorks))
        End Try

        ' An empty Configuration setting is rejected before the active document is looked at.
        If String.IsNullOrEmpty(Configuration) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariable)
        End If

        swDoc = swApp.ActiveDoc

        If (swDoc Is Nothing) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDocumentOpenToEdit)
        End If

        ' Drawings, documents of type none and SDM documents are rejected. Every other type, parts
        ' and assemblies among them, goes on.
        If swDoc.GetType = swDocumentTypes_e.swDocDRAWING OrElse swDoc.GetType = swDocumentTypes_e.swDocNONE OrElse swDoc.GetType = swDocumentTypes_e.swDocSDM Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoPartOrAssembly)
        End If

        ' The name is resolved twice, once for the check and once for the switch. A Nothing result
        ' from GetConfigurationByName ends in an error, so ShowConfiguration2 is never called with
        ' an unknown name.
        If swDoc.GetConfigurationByName(context.Variable.Resolve(Configuration)) IsNot Nothing Then
            swDoc.ShowConfiguration2(context.Variable.Resolve(Configuration))
        Else
            Throw New ApplicationException(My.Resources.Language.SwitchConfiguration_Msg_NoValidConfigName)
        End If
    End Sub


End Class
