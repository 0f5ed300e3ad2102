' Copies the action's import settings into user preferences of a running SolidWorks instance,
' whose object is read from a named run-context variable. Run first checks that variable, then
' writes each setting with SetUserPreferenceToggle, SetUserPreferenceIntegerValue or
' SetUserPreferenceDoubleValue. Enum and Boolean properties are passed as integers. Some later
' writes overwrite earlier ones for the same preference, so the order of calls matters. The custom
' tolerance is checked only after most preferences have been written, so a bad tolerance throws
' with those earlier preferences already changed.
Imports QuateTor.Interfaces
Imports System.ComponentModel
Imports System.ApplicationException
Imports SolidWorks.Interop.sldworks

<ActionAttribute(
"{60330820-AE32-4677-8E92-3F2CFD06DF4E}",
    Name:="ImportOptions",
    Title:="ImportOptions_Title",
    Description:="ImportOptions_Description",
    Category:="Global_Category_SolidWorksOptions",
Position:=5,
UseTimeout:=True)>
Public Class ImportOptions
    Implements IAction

#Region "Enumerations"

    ''' <summary>
    ''' Mapped by explicit comparison at the free-curve step: AsSketches writes 0 and As3DCurves
    ''' writes 1 to preference 206.
    ''' </summary>
    Public Enum GeneralImportFreePointCurveEntityOptions
        <Description("ImportOptions_GeneralImportAsSketches_Enum_Resolved")>
        GeneralImportAsSketches
        <Description("ImportOptions_GeneralImportAs3DCurves_Enum_Resolved")>
        GeneralImportAs3DCurves
    End Enum

    ''' <summary>
    ''' Members are passed by position through CInt, so TryFormingSolids is 0, KnitSurfaces 1 and
    ''' DoNotKnit 2; reordering them changes the value written to preference 12.
    ''' </summary>
    Public Enum GeneralImportSurfaceSolidEntityOptions
        <Description("ImportOptions_GeneralImportTryFormingSolids_Enum_Resolved")>
        GeneralImportTryFormingSolids
        <Description("ImportOptions_GeneralImportKnitSurfaces_Enum_Resolved")>
        GeneralImportKnitSurfaces
        <Description("ImportOptions_GeneralImportDoNotKnit_Enum_Resolved")>
        GeneralImportDoNotKnit
    End Enum

    ''' <summary>
    ''' Passed through CInt to preference 205, so FileSpecifiedUnit writes 0 and
    ''' DocumentTemplateSpecifiedUnit writes 1; the member order fixes these values.
    ''' </summary>
    Public Enum GeneralImportUnitsOptions
        <Description("ImportOptions_GeneralImportFileSpecifiedUnit_Enum_Resolved")>
        GeneralImportFileSpecifiedUnit
        <Description("ImportOptions_GeneralImportDocumentTemplateSpecifiedUnit_Enum_Resolved")>
        GeneralImportDocumentTemplateSpecifiedUnit
    End Enum

#End Region

#Region "Properties"

    ''' <summary>
    ''' Holds the name of the context variable that contains the SolidWorks application object, not
    ''' the object itself.
    ''' </summary>
    <DisplayName("Global_SolidWorks_DisplayName")>
    <Description("Global_SolidWorks_Description")>
    <CategoryOrder("Global_Category_Input", 1)>
    <PropertyOrderAttribute(1)>
    <RequiredAttribute>
    <DefaultValue("SOLIDWORKS")>
    <VariableAttribute(True)>
    Public Property SolidWorks As String = "SOLIDWORKS"

    ''' <summary>
    ''' When False, Run also forces toggle 162 on, whatever ImportFreeCurves says.
    ''' </summary>
    <DisplayName("ImportOptions_ImportSolidSurface_DisplayName")>
    <Description("ImportOptions_ImportSolidSurface_Description")>
    <CategoryOrder("ImportOptions_Category_General", 2)>
    <PropertyOrderAttribute(1)>
    <RequiredAttribute>
    <DefaultValue(True)>
    Public Property ImportSolidSurface As Boolean = True

    <DisplayName("ImportOptions_SurfaceSolidEntityOptions_DisplayName")>
    <Description("ImportOptions_SurfaceSolidEntityOptions_Description")>
    <CategoryOrder("ImportOptions_Category_General", 2)>
    <PropertyOrderAttribute(2)>
    <RequiredAttribute>
    <DefaultValue(GeneralImportSurfaceSolidEntityOptions.GeneralImportTryFormingSolids)>
    Public Property SurfaceSolidEntityOptions As GeneralImportSurfaceSolidEntityOptions = GeneralImportSurfaceSolidEntityOptions.GeneralImportTryFormingSolids

    ''' <summary>
    ''' When True, preference 12 is overwritten with 3 after SurfaceSolidEntityOptions has been
    ''' written, so the chosen entity option has no effect. Preference 207 gets 1 when True and 0
    ''' otherwise.
    ''' </summary>
    <DisplayName("ImportOptions_UseBrep_DisplayName")>
    <Description("ImportOptions_UseBrep_Description")>
    <CategoryOrder("ImportOptions_Category_General", 2)>
    <PropertyOrderAttribute(3)>
    <RequiredAttribute>
    <DefaultValue(False)>
    Public Property UseBrep As Boolean = False

    <DisplayName("ImportOptions_ImportFreeCurves_DisplayName")>
    <Description("ImportOptions_ImportFreeCurves_Description")>
    <CategoryOrder("ImportOptions_Category_General", 2)>
    <PropertyOrderAttribute(4)>
    <RequiredAttribute>
    <DefaultValue(False)>
    Public Property ImportFreeCurves As Boolean = False

    <DisplayName("ImportOptions_ImportFreeCurveOptions_DisplayName")>
    <Description("ImportOptions_ImportFreeCurveOptions_Description")>
    <CategoryOrder("ImportOptions_Category_General", 2)>
    <PropertyOrderAttribute(5)>
    <RequiredAttribute>
    <DefaultValue(GeneralImportFreePointCurveEntityOptions.GeneralImportAsSketches)>
    Public Property ImportFreeCurveOptions As GeneralImportFreePointCurveEntityOptions = GeneralImportFreePointCurveEntityOptions.GeneralImportAsSketches

    <DisplayName("ImportOptions_MultBodyAsPart_DisplayName")>
    <Description("ImportOptions_MultBodyAsPart_Description")>
    <CategoryOrder("ImportOptions_Category_General", 2)>
    <PropertyOrderAttribute(6)>
    <RequiredAttribute>
    <DefaultValue(False)>
    Public Property MultBodyAsPart As Boolean = False

    <DisplayName("ImportOptions_CheckAndRepair_DisplayName")>
    <Description("ImportOptions_CheckAndRepair_Description")>
    <CategoryOrder("ImportOptions_Category_General", 2)>
    <PropertyOrderAttribute(7)>
    <RequiredAttribute>
    <DefaultValue(True)>
    Public Property CheckAndRepair As Boolean = True

    ''' <summary>
    ''' One flag feeds two toggles, 291 and 290, which always receive the same value.
    ''' </summary>
    <DisplayName("ImportOptions_AutoRunImportDiagnostics_DisplayName")>
    <Description("ImportOptions_AutoRunImportDiagnostics_Description")>
    <CategoryOrder("ImportOptions_Category_General", 2)>
    <PropertyOrderAttribute(8)>
    <RequiredAttribute>
    <DefaultValue(True)>
    Public Property AutoRunImportDiagnostics As Boolean = True

    ''' <summary>
    ''' Written to preference 141 as 1 or 0, and when True it makes Run require, parse and apply
    ''' CustomToleranceValue.
    ''' </summary>
    <DisplayName("ImportOptions_CustomizedImportTolerance_DisplayName")>
    <Description("ImportOptions_CustomizedImportTolerance_Description")>
    <CategoryOrder("ImportOptions_Category_General", 2)>
    <PropertyOrderAttribute(9)>
    <RequiredAttribute>
    <DefaultValue(False)>
    Public Property CustomizedImportTolerance As Boolean = False

    ''' <summary>
    ''' Kept as text because it may name a variable: Run resolves it and parses the result as a
    ''' number.
    ''' </summary>
    <DisplayName("ImportOptions_CustomToleranceValue_DisplayName")>
    <Description("ImportOptions_CustomToleranceValue_Description")>
    <CategoryOrder("ImportOptions_Category_General", 2)>
    <PropertyOrderAttribute(10)>
    <VariableAttribute(False)>
    <DefaultValue("0.001")>
    Public Property CustomToleranceValue As String = "0.001"

    <DisplayName("ImportOptions_SpecifiedUnit_DisplayName")>
    <Description("ImportOptions_SpecifiedUnit_Description")>
    <CategoryOrder("ImportOptions_Category_Unit", 3)>
    <PropertyOrderAttribute(1)>
    <RequiredAttribute>
    <DefaultValue(GeneralImportUnitsOptions.GeneralImportFileSpecifiedUnit)>
    Public Property SpecifiedUnit As GeneralImportUnitsOptions = GeneralImportUnitsOptions.GeneralImportFileSpecifiedUnit

    <DisplayName("ImportOptions_ImportStepConfigData_DisplayName")>
    <Description("ImportOptions_ImportStepConfigData_Description")>
    <CategoryOrder("ImportOptions_Category_STEP", 4)>
    <PropertyOrderAttribute(1)>
    <RequiredAttribute>
    <DefaultValue(False)>
    Public Property ImportStepConfigData As Boolean = False

    <DisplayName("ImportOptions_ImportUGToolBodies_DisplayName")>
    <Description("ImportOptions_ImportUGToolBodies_Description")>
    <CategoryOrder("ImportOptions_Category_NX", 5)>
    <PropertyOrderAttribute(1)>
    <RequiredAttribute>
    <DefaultValue(False)>
    Public Property ImportUGToolBodies As Boolean = False

#End Region

#Region "Public Methods"

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

        ' Resolved at the start of every run, even when the tolerance will not be used; the result
        ' is checked only when CustomizedImportTolerance is True.
        Dim toleranceValueString As String = context.Variable.Resolve(CustomToleranceValue)
        If String.IsNullOrEmpty(SolidWorks) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariableForSolidWorks)
        If context.Variable.Get(SolidWorks) Is Nothing Then Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningSolidWorksInVariable, SolidWorks))

        Dim objSolidworks As SldWorks

        Try
            ' Assigning the variable's value to SldWorks converts it, so an object of another type
            ' throws here and is rethrown with the variable name.
            objSolidworks = context.Variable.Get(SolidWorks)
        Catch ex As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, SolidWorks))
        End Try

        objSolidworks.SetUserPreferenceToggle(161, ImportSolidSurface)
        ' The enum's position becomes the integer, so KnitSurfaces writes 1.
        objSolidworks.SetUserPreferenceIntegerValue(12, CInt(SurfaceSolidEntityOptions))

        If UseBrep Then
            ' Runs after the entity option has been written and replaces it with 3.
            objSolidworks.SetUserPreferenceIntegerValue(12, 3)
            objSolidworks.SetUserPreferenceIntegerValue(207, 1)

        Else
            objSolidworks.SetUserPreferenceIntegerValue(207, 0)

        End If

        objSolidworks.SetUserPreferenceToggle(162, ImportFreeCurves)
        ' The toggle is first written from ImportFreeCurves, then forced True when
        ' ImportSolidSurface is off; with both set to False, toggle 162 still ends up on.
        If Not ImportSolidSurface Then objSolidworks.SetUserPreferenceToggle(162, True)

        ' The two members are mapped explicitly, so a value outside both leaves preference 206
        ' unchanged.
        If ImportFreeCurveOptions = GeneralImportFreePointCurveEntityOptions.GeneralImportAs3DCurves Then
            objSolidworks.SetUserPreferenceIntegerValue(206, 1)
        ElseIf ImportFreeCurveOptions = GeneralImportFreePointCurveEntityOptions.GeneralImportAsSketches Then
            objSolidworks.SetUserPreferenceIntegerValue(206, 0)
        End If

        objSolidworks.SetUserPreferenceToggle(220, MultBodyAsPart)
        ' Convert.ToInt32 turns the Boolean into 1 for True and 0 for False, because this
        ' preference takes an integer.
        objSolidworks.SetUserPreferenceIntegerValue(140, Convert.ToInt32(CheckAndRepair))
        objSolidworks.SetUserPreferenceToggle(291, AutoRunImportDiagnostics)
        objSolidworks.SetUserPreferenceToggle(290, AutoRunImportDiagnostics)

        objSolidworks.SetUserPreferenceIntegerValue(141, Convert.ToInt32(CustomizedImportTolerance))

        If CustomizedImportTolerance Then

            ' The raw property is checked first and its resolved text second, so an empty setting
            ' and a variable that resolves to empty give different messages.
            If CustomToleranceValue Is Nothing OrElse CustomToleranceValue.Length = 0 Then Throw New ApplicationException(My.Resources.Language.ImportOptions_Msg_NoCustomToleranceValue)
            If String.IsNullOrEmpty(toleranceValueString) Then Throw New ApplicationException(My.Resources.Language.ImportOptions_Msg_NoCustomToleranceValueInVariable)

            Dim toleranceValue As Double

            ' The invariant culture is tried first, so "0.001" means the same on every machine.
            ' The current culture is used only when that fails.
            If Not Double.TryParse(toleranceValueString, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, toleranceValue) AndAlso Not Double.TryParse(toleranceValueString, toleranceValue) Then Throw New ApplicationException(My.Resources.Language.ImportOptions_Msg_CustomToleranceValueConversionFailed)

            ' The parsed number is divided by 1000 before it is stored, so "0.001" becomes
            ' 0.000001 and "5" becomes 0.005.
            objSolidworks.SetUserPreferenceDoubleValue(58, toleranceValue / 1000)
        End If

        ' This write and the remaining ones come after the tolerance check, so they are skipped
        ' when that check throws.
        objSolidworks.SetUserPreferenceIntegerValue(205, CInt(SpecifiedUnit))

        objSolidworks.SetUserPreferenceToggle(183, ImportStepConfigData)
        objSolidworks.SetUserPreferenceToggle(304, ImportUGToolBodies)

    End Sub

#End Region

End Class
