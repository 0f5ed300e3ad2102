' Workflow action that writes one custom property into the document active in the SOLIDWORKS
' instance held in a run variable. Run resolves the name, configuration and value through the run
' variables and records the resolved name in a run variable. It then passes a CustomProperty built
' from the active document's path to SwxPropertyEditor, which adds or updates the property.
' CustomPropertyType supplies the type choices.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports SolidWorks.Interop.sldworks

<Action("{04DA0311-ED70-4BF9-AECF-75CE74CC58A5}",
        Name:="WriteProperty",
        Category:="Global_Category_SolidWorksProperty",
        Title:="WriteProperty_Title",
        Description:="WriteProperty_Description",
        Position:=25,
        AllowSubAction:=False)>
Public Class WriteProperty
    Implements IAction

    ''' <summary>
    ''' Every setting starts as an empty string, and the type starts as Text, the same value that
    ''' Typ's DefaultValue attribute names.
    ''' </summary>
    Public Sub New()
        Name = String.Empty
        Configuration = String.Empty
        Val = String.Empty
        Typ = CustomPropertyType.Text
    End Sub

#Region "Properties"

    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("Global_SolidWorks_DisplayName")>
    <Description("PropertyActions_SolidWorks_Description")>
    <DefaultValue("SOLIDWORKS")>
    <PropertyOrder(1)>
    <Variable(true)>
    <Required>
    Public Property SolidWorks As String = "SOLIDWORKS"

    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("PropertyActions_Name_DisplayName")>
    <Description("PropertyActions_Name_Description")>
    <PropertyOrder(2)>
    <Required>
    <Variable(False)>
    Public Property Name As String

    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("PropertyActions_Configuration_DisplayName")>
    <Description("PropertyActions_Configuration_Description")>
    <PropertyOrder(3)>
    <Variable(False)>
    Public Property Configuration As String

    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("PropertyActions_Value_DisplayName")>
    <Description("PropertyActions_Value_Description")>
    <PropertyOrder(4)>
    <Variable(False)>
    Public Property Val As String

    <CategoryOrder("Global_Category_Options", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("PropertyActions_Type_DisplayName")>
    <Description("PropertyActions_Type_Description")>
    <DefaultValue(CustomPropertyType.Text)>
    <PropertyOrder(1)>
    <TypeConverter(GetType(CustomPropertyType))>
    Public Property Typ As CustomPropertyType

#End Region

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Dim swApp As SldWorks = Nothing

        If String.IsNullOrEmpty(SolidWorks) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariableForSolidWorks)
        End If

        If context.Variable.[Get](SolidWorks) Is Nothing Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningSolidWorksInVariable, SolidWorks))
        End If

        Try
            swApp = context.Variable.[Get](SolidWorks)
        Catch e As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, SolidWorks))
        End Try

        ' Only the resolved name must be non-empty; an empty configuration or value is passed on
        ' as it is.
        Dim propName = context.Variable.Resolve(Name)
        Dim propConfig As String = context.Variable.Resolve(Configuration)
        Dim propVal As String = context.Variable.Resolve(Val)

        If String.IsNullOrEmpty(propName) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NameEmptyException)

        If context.Variable.[Get](SolidWorks) Is Nothing Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningSolidWorksInVariable, SolidWorks))
        End If

        Try
            swApp = context.Variable.[Get](SolidWorks)
        Catch e As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, SolidWorks))
        End Try

        ' The resolved name is stored before the document is checked or written, so the variable
        ' holds it even when the write then fails.
        context.Variable.[Set]("DateieigenschaftenName", propName)

        Dim swDoc As ModelDoc2 = swApp.ActiveDoc

        If swDoc Is Nothing Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDocumentOpenToEdit)

        Dim editor = New SwxPropertyEditor(swApp)

        ' GetPathName is empty for a document that was never saved, and the editor then uses
        ' ActiveDoc. Typ only matters when the property is new, because an existing one is updated
        ' through Set without a type.
        editor.WriteProperty(New CustomProperty(swDoc.GetPathName(), propName, propVal, propConfig, Me.Typ))
    End Sub

End Class

''' <summary>
''' Property types offered for WriteProperty. The numeric values reach Add2 unchanged as its type
''' argument when a new property is created, so they have to match the codes Add2 accepts.
''' </summary>
Public Enum CustomPropertyType

    <Description("PropertyActions_CustomPropertyType_Enum_Integer")>
    Ganzzahl = 3

    <Description("PropertyActions_CustomPropertyType_Enum_Double")>
    Kommazahl = 5

    <Description("PropertyActions_CustomPropertyType_Enum_Date")>
    Datum = 64

    <Description("PropertyActions_CustomPropertyType_Enum_Text")>
    Text = 30

    <Description("PropertyActions_CustomPropertyType_Enum_Unknown")>
    Unbekannt = 0

    <Description("PropertyActions_CustomPropertyType_Enum_YesNo")>
    JaNein = &HB
End Enum
