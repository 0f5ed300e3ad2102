' Declares, as a partial class, the settings of a SolidWorks action: the name of the context
' variable that holds the application object, a top-level-only flag that defaults to True, and the
' name of the variable that receives the result.
Imports QuateTor.Interfaces
Imports System.ComponentModel
Imports System.ApplicationException
Imports SolidWorks.Interop.sldworks

<ActionAttribute(
"{331B99C9-B528-4938-8AD5-ACBDE7C90D4F}",
    Name:="GetComponents",
    Title:="GetComponents_Title",
    Description:="GetComponents_Description",
    Category:="Global_Category_SolidWorks",
    UseTimeout:=True,
    Position:=0)>
Partial Public Class GetComponents
    Implements IAction

#Region "Properties"

    ''' <summary>
    ''' Holds the name of a context variable, not the SolidWorks object itself; it is required, and
    ''' SOLIDWORKS is the default name.
    ''' </summary>
    <DisplayName("Global_SolidWorks_DisplayName")>
    <Description("Global_SolidWorks_Description")>
    <CategoryOrder("Global_Category_Input", 1)>
    <PropertyOrderAttribute(1)>
    <RequiredAttribute>
    <DefaultValue("SOLIDWORKS")>
    <VariableAttribute(True)>
    Public Property SolidWorks As String = "SOLIDWORKS"

    <DisplayName("GetComponents_TopLevelOnly_DisplayName")>
    <Description("GetComponents_TopLevelOnly_Description")>
    <CategoryOrder("Global_Category_Input", 1)>
    <PropertyOrderAttribute(2)>
    <DefaultValue(True)>
    Public Property TopLevelOnly As Boolean = True

    ''' <summary>
    ''' The default output variable name comes from a localized resource string rather than a
    ''' literal.
    ''' </summary>
    <DisplayName("GetComponents_Components_DisplayName")>
    <Description("GetComponents_Components_Description")>
    <CategoryOrder("Global_Category_Output", 2)>
    <PropertyOrderAttribute(1)>
    <VariableAttribute(True)>
    <RequiredAttribute>
    Public Property Components As String = My.Resources.Language.Resultlist_Datatable_DefaultValue


#End Region

End Class
