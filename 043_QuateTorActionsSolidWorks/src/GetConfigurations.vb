' Reads the configuration names and the active configuration name of the active SolidWorks
' document and stores them in run-context variables. Run takes the application object from the
' variable named by SolidWorks. It rejects a missing document and the refused document types, then
' fills each output only when that output's variable name is set. Both outputs default to an empty
' name, so by default nothing is written.
Imports QuateTor.Interfaces
Imports System.ComponentModel
Imports System.ApplicationException
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

<ActionAttribute(
"{FA19F94D-ED66-4A3E-A122-2736E96F834E}",
    Name:="GetConfigurations",
    Title:="GetConfigurations_Title",
    Description:="GetConfigurations_Description",
    Category:="Global_Category_SolidWorks",
    UseTimeout:=True,
    Position:=0)>
Public Class GetConfigurations
    Implements IAction

#Region "Properties"

    <DisplayName("Global_SolidWorks_DisplayName")>
    <Description("Global_SolidWorks_Description")>
    <CategoryOrder("Global_Category_Input", 1)>
    <PropertyOrderAttribute(1)>
    <RequiredAttribute>
    <DefaultValue("SOLIDWORKS")>
    <VariableAttribute(True)>
    Public Property SolidWorks As String = "SOLIDWORKS"

    ''' <summary>
    ''' Empty by default, and Run writes the name list only when a variable name is given here.
    ''' </summary>
    <DisplayName("GetConfigurations_Configurations_DisplayName")>
    <Description("GetConfigurations_Configurations_Description")>
    <CategoryOrder("Global_Category_Output", 2)>
    <PropertyOrderAttribute(1)>
    <VariableAttribute(True)>
    Public Property Configurations As String = ""

    <DisplayName("GetConfigurations_ActiveConfiguration_DisplayName")>
    <Description("GetConfigurations_ActiveConfiguration_Description")>
    <CategoryOrder("Global_Category_Output", 2)>
    <PropertyOrderAttribute(2)>
    <VariableAttribute(True)>
    Public Property ActiveConfiguration As String = ""

#End Region

#Region "Public Methods"

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

        If String.IsNullOrEmpty(SolidWorks) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariableForSolidWorks)
        ' A variable holding Nothing gets its own message here, and an object that is not a
        ' SldWorks is reported by the cast below.
        If context.Variable.Get(SolidWorks) Is Nothing Then Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningSolidWorksInVariable, SolidWorks))

        Dim objSolidworks As SldWorks
        Dim objModelDoc As ModelDoc2

        Try
            objSolidworks = context.Variable.Get(SolidWorks)
        Catch ex As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, SolidWorks))
        End Try

        'Get ModelDoc2.
        objModelDoc = objSolidworks.ActiveDoc

        ' ActiveDoc gives Nothing when no document is open, and this check ends the run with an
        ' error.
        If objModelDoc Is Nothing Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDocumentOpenToEdit)
        ' Drawings and the NONE and SDM document types are refused, so configurations are read
        ' only from the remaining document types, such as parts and assemblies.
        If objModelDoc.GetType = swDocumentTypes_e.swDocDRAWING OrElse
            objModelDoc.GetType = swDocumentTypes_e.swDocNONE OrElse
            objModelDoc.GetType = swDocumentTypes_e.swDocSDM Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoPartOrAssembly)
        End If

        If Not String.IsNullOrEmpty(Configurations) Then
            Dim configNames As String() = objModelDoc.GetConfigurationNames()
            ' The returned array is stored as a List(Of String) through ToList.
            context.Variable.Set(Configurations, configNames.ToList)
        End If

        If Not String.IsNullOrEmpty(ActiveConfiguration) Then

            Dim activeConfig As Configuration = objModelDoc.GetActiveConfiguration

            ' When there is no active configuration, the output variable keeps whatever value it
            ' already had.
            If Not activeConfig Is Nothing Then
                context.Variable.Set(ActiveConfiguration, activeConfig.Name)
            End If

        End If

    End Sub

#End Region

End Class
