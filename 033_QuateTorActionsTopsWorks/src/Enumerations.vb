' Turns TopsWorks result codes into localized text and logs sets of warnings. TopsWorksErrors
' holds one sequential code per failure. TopsWorksWarnings gives each warning its own bit, so
' several can travel in one Long. Each named member except None carries a DescriptionAttribute
' whose text is a key into the Language resources. GetEnumDescription resolves that key, and
' PrintTopsWorksWarnings calls it once per set bit. GeoExport passes its warning mask here, and
' both actions turn a nonzero error code into an exception carrying GetEnumDescription's text.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports QuateTor.Actions.TopsWorks.My.Resources

''' <summary>
''' As a VB Module its members are implicitly shared and reachable without qualification inside the
''' project, which is how the actions call GetEnumDescription and PrintTopsWorksWarnings directly.
''' </summary>
Module Enumerations

	''' <summary>
	''' Works for a constant of any enum type, not just the two below, because it reads the
	''' attribute from the field that defines the constant. A member with an attribute yields the
	''' localized resource text, or the raw key if no text exists. A member without an attribute
	''' yields its name.
	''' </summary>
	Function GetEnumDescription(enumConstant As [Enum]) As String
		' Enum.ToString gives the member name, e.g. NoBends, and GetField with that name finds the
		' public static field that represents the constant in the enum type.
		Dim fi = enumConstant.GetType().GetField(enumConstant.ToString())

		' False ignores inherited attributes; only the first attribute found is used below.
		Dim attr() = DirectCast(fi.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())

		' None in both enums has no attribute, so it takes the Else branch and comes back as
		' "None".
		If attr.Length > 0 Then
			' The Description text is not shown to users directly. It is a resource key such as
			' TopsWorksErrors_NoBends_Description, looked up through the generated Language
			' resource class for the current UI culture.
			Dim text = Language.ResourceManager.GetString(attr(0).Description)
			' GetString returns Nothing for a key that is not in the resources. Treating an empty
			' entry the same way means the user sees the key rather than a blank line.
			If String.IsNullOrEmpty(text) Then
				text = attr(0).Description
			End If
			Return text
		Else
			' Reached for members without a DescriptionAttribute, so the text for such a member is
			' its identifier, not a translated string.
			Return enumConstant.ToString()
		End If
	End Function

	''' <summary>
	''' Codes run in steps of one from &amp;H0 to &amp;H45, so they are distinct values, not bits. A
	''' single code is compared for equality, and the actions treat any value other than None as
	''' failure.
	''' </summary>
	Public Enum TopsWorksErrors
		''' <summary>
		''' Zero means success; the actions skip error handling only for this value.
		''' </summary>
		None = &H0

		' Schwerwiegende Fehler
		<Description("TopsWorksErrors_UnKnown_Description")>
		Unknown = &H1
		<Description("TopsWorksErrors_NoModelDoc_Description")>
		NoModelDoc = &H2
		<Description("TopsWorksErrors_NoSheetMetalFeatures_Description")>
		NoSheetMetalFeatures = &H3
		<Description("TopsWorksErrors_NoFixedFace_Description")>
		NoFixedFace = &H4
		<Description("TopsWorksErrors_DbConnectionOpenFail_Description")>
		DbConnectionOpenFail = &H5
		<Description("TopsWorksErrors_ProdPlaceInitFail_Description")>
		ProdPlaceInitFail = &H6
		<Description("TopsWorksErrors_DbIsNotToPs_Description")>
		DbIsNotToPs = &H7
		<Description("TopsWorksErrors_NoMaterialsForThickness_Description")>
		NoMaterialsForThickness = &H8
		<Description("TopsWorksErrors_DbGetValuesFail_Description")>
		DbGetValuesFail = &H9
		<Description("TopsWorksErrors_DbGetGroupsUpperToolFail_Description")>
		DbGetGroupsUpperToolFail = &HA
		<Description("TopsWorksErrors_DbGetGroupsDieFail_Description")>
		DbGetGroupsDieFail = &HB
		<Description("TopsWorksErrors_DbGetMaterialsFail_Description")>
		DbGetMaterialsFail = &HC
		<Description("TopsWorksErrors_DbGetBendFactorsFail_Description")>
		DbGetBendFactorsFail = &HD
		<Description("TopsWorksErrors_NoBends_Description")>
		NoBends = &HE
		<Description("TopsWorksErrors_SetMaterialFail_Description")>
		SetMaterialFail = &HF
		<Description("TopsWorksErrors_BendFactorOnBendsFail_Description")>
		BendFactorOnBendsFail = &H10
		<Description("TopsWorksErrors_SetBendDirectionFail_Description")>
		SetBendDirectionFail = &H11
		<Description("TopsWorksErrors_DbGetPunchingToolTypes_Description")>
		DbGetPunchingToolTypes = &H12
		<Description("TopsWorksErrors_DbGetPunchingTools_Description")>
		DbGetPunchingTools = &H13
		<Description("TopsWorksErrors_DBGetToolingLists_Description")>
		DBGetToolingLists = &H14
		<Description("TopsWorksErrors_NoDocPART_Description")>
		NoDocPART = &H15
		<Description("TopsWorksErrors_NoSheetMetalPart_Description")>
		NoSheetMetalPart = &H16
		<Description("TopsWorksErrors_NoSheetMetalThickness_Description")>
		NoSheetMetalThickness = &H17
		<Description("TopsWorksErrors_NoPlanarFaceSelected_Description")>
		NoPlanarFaceSelected = &H18
		<Description("TopsWorksErrors_InsertLibFeatureFail_Description")>
		InsertLibFeatureFail = &H19
		<Description("TopsWorksErrors_GeoExportNoPlanarFace_Description")>
		GeoExportNoPlanarFace = &H1A
		<Description("TopsWorksErrors_BendStateNotFolded_Description")>
		BendStateNotFolded = &H1B
		<Description("TopsWorksErrors_BendStateNotFlattened_Description")>
		BendStateNotFlattened = &H1C
		<Description("TopsWorksErrors_ShowConfigFail_Description")>
		ShowConfigFail = &H1D
		<Description("TopsWorksErrors_SetFlattenedFail_Description")>
		SetFlattenedFail = &H1E
		<Description("TopsWorksErrors_FeatureErrors_Description")>
		FeatureErrors = &H1F
		<Description("TopsWorksErrors_NoDocDRAWING_Description")>
		NoDocDRAWING = &H20
		<Description("TopsWorksErrors_NoDrawingViewSelected_Description")>
		NoDrawingViewSelected = &H21
		<Description("TopsWorksErrors_CreateExcelObjectFail_Description")>
		CreateExcelObjectFail = &H22
		<Description("TopsWorksErrors_NoToPsAttributes_Description")>
		NoToPsAttributes = &H23
		<Description("TopsWorksErrors_CreateGeoDocPartFail_Description")>
		CreateGeoDocPartFail = &H24
		<Description("TopsWorksErrors_SetSystemValueNoDimSelected_Description")>
		SetSystemValueNoDimSelected = &H25
		<Description("TopsWorksErrors_SetSystemValueFailUnknownReason_Description")>
		SetSystemValueFailUnknownReason = &H26
		<Description("TopsWorksErrors_SetSystemValueFailNotValidValue_Description")>
		SetSystemValueFailNotValidValue = &H27
		<Description("TopsWorksErrors_SetSystemValueFailDimDriven_Description")>
		SetSystemValueFailDimDriven = &H28
		<Description("TopsWorksErrors_SetSystemValueFailModelMustLoaded_Description")>
		SetSystemValueFailModelMustLoaded = &H29
		<Description("TopsWorksErrors_FileSavingError_Description")>
		FileSavingError = &H2A
		<Description("TopsWorksErrors_NoProdPlaceExist_Description")>
		NoProdPlaceExist = &H2B
		<Description("TopsWorksErrors_ToPsAttributeIsLegacy_Description")>
		ToPsAttributeIsLegacy = &H2C
		<Description("TopsWorksErrors_PFGetPosAndAngleNoSketchFound_Description")>
		PFGetPosAndAngleNoSketchFound = &H2D
		<Description("TopsWorksErrors_PFGetPosAndAngleFail_Description")>
		PFGetPosAndAngleFail = &H2E
		<Description("TopsWorksErrors_FixedFaceFail_Description")>
		FixedFaceFail = &H2F
		<Description("TopsWorksErrors_GeoExportProcessContourEdgeFail_Description")>
		GeoExportProcessContourEdgeFail = &H30
		<Description("TopsWorksErrors_NoSuitableModelDocOpen_Description")>
		NoSuitableModelDocOpen = &H31
		<Description("TopsWorksErrors_CurrentDrawingSheetHasNoViews_Description")>
		CurrentDrawingSheetHasNoViews = &H32
		<Description("TopsWorksErrors_NoModelViewSelected_Description")>
		NoModelViewSelected = &H33
		<Description("TopsWorksErrors_PartDocOpeningError_Description")>
		PartDocOpeningError = &H34
		<Description("TopsWorksErrors_InvalidFileName_Description")>
		InvalidFileName = &H35
		<Description("TopsWorksErrors_NoSuitableSheetmetalPartState_Description")>
		NoSuitableSheetmetalPartState = &H36
		<Description("TopsWorksErrors_SaveToPsAttributeFail_Description")>
		SaveToPsAttributeFail = &H37
		<Description("TopsWorksErrors_MultibodySheetmetalPartNotSupported_Description")>
		MultibodySheetmetalPartNotSupported = &H38
		<Description("TopsWorksErrors_NoToPsWorksSheetmetalPart_Description")>
		NoToPsWorksSheetmetalPart = &H39
		<Description("TopsWorksErrors_ViewDoesNotRefersToModel_Description")>
		ViewDoesNotRefersToModel = &H3A
		<Description("TopsWorksErrors_MultipleSelectedViewsNotSupported_Description")>
		MultipleSelectedViewsNotSupported = &H3B
		<Description("TopsWorksErrors_NoSuitableViewFound_Description")>
		NoSuitableViewFound = &H3C
		<Description("TopsWorksErrors_CreatePlanarFaceProcessValuesFail_Description")>
		CreatePlanarFaceProcessValuesFail = &H3D
		<Description("TopsWorksErrors_BodyDoesNotExist_Description")>
		BodyDoesNotExist = &H3E
		<Description("TopsWorksErrors_FrozenPartsNotSupported_Description")>
		FrozenPartsNotSupported = &H3F
		<Description("TopsWorksErrors_FreezeBarNotEnabled_Description")>
		FreezeBarNotEnabled = &H40
		<Description("TopsWorksErrors_EditFreezeFail_Description")>
		EditFreezeFail = &H41
		<Description("TopsWorksErrors_InvalidFreezeToken_Description")>
		InvalidFreezeToken = &H42
		<Description("TopsWorksErrors_BendTableNotFound_Description")>
		BendTableNotFound = &H43
		<Description("TopsWorksErrors_PartHasErrors_Description")>
		PartHasErrors = &H44
		<Description("TopsWorksErrors_BodiesWithSameFlatPatternFeature_Description")>
		BodiesWithSameFlatPatternFeature = &H45
	End Enum

	''' <summary>
	''' Unlike TopsWorksErrors, every member after None is a distinct power of two from &amp;H1 to
	''' &amp;H8000, so any combination can be ORed into the Long mask that PrintTopsWorksWarnings
	''' tests bit by bit. A new warning needs the next free bit, here &amp;H10000, and a matching
	''' check in that method, or it will never be logged.
	''' </summary>
	Public Enum TopsWorksWarnings
		''' <summary>
		''' A mask of 0 means no warnings; GeoExport does not call PrintTopsWorksWarnings then, so
		''' not even the heading is logged.
		''' </summary>
		None = &H0

		'Schwere Fehler
		<Description("TopsWorksWarnings_OneOrMoreBendsWithoutToPsBend4Attribute_Description")>
		OneOrMoreBendsWithoutToPsBend4Attribute = &H1
		<Description("TopsWorksWarnings_OneOrMoreBendsWithoutProvidedShoulBeValues_Description")>
		OneOrMoreBendsWithoutProvidedShoulBeValues = &H2
		<Description("TopsWorksWarnings_OneOrMoreBendsWithoutActualValuesEqualToShouldBeValues_Description")>
		OneOrMoreBendsWithoutActualValuesEqualToShouldBeValues = &H4
		<Description("TopsWorksWarnings_OneOrMoreEdgeFlangesWithBendOutsideFlangePosition_Description")>
		OneOrMoreEdgeFlangesWithBendOutsideFlangePosition = &H8
		<Description("TopsWorksWarnings_BodiesWithoutToPs4Attribute_Description")>
		BodiesWithoutToPs4Attribute = &H10
		<Description("TopsWorksWarnings_BodiesHaveOnlyOlderToPsAttribute_Description")>
		BodiesHaveOnlyOlderToPsAttribute = &H20
		<Description("TopsWorksWarnings_BendsWithoutBendlines_Description")>
		BendsWithoutBendlines = &H40
		<Description("TopsWorksWarnings_ContoursWithMultipleAttributes_Description")>
		ContoursWithMultipleAttributes = &H80
		<Description("TopsWorksWarnings_PartIsFrozen_Description")>
		PartIsFrozen = &H100
		<Description("TopsWorksWarnings_PartHasNonexistendGrainEdge_Description")>
		PartHasNonexistendGrainEdge = &H200
		<Description("TopsWorksWarnings_BendParameterNotAvailable_Description")>
		BendParameterNotAvailable = &H400

		' Leichte Warnings
		<Description("TopsWorksWarnings_PrefferedToolGroupNotAvailable_Description")>
		PrefferedToolGroupNotAvailable = &H800
		'1st ToolGroup
		<Description("TopsWorksWarnings_BendAllowanceIsReadOnly_Description")>
		BendAllowanceIsReadOnly = &H1000
		<Description("TopsWorksWarnings_PrefferedToolGroupAvailableNotFound_Description")>
		PrefferedToolGroupAvailableNotFound = &H2000
		''' <summary>
		''' Shares its name with a TopsWorksErrors member but has a different value and resource
		''' key, so the two cannot be converted into each other by value.
		''' </summary>
		<Description("TopsWorksWarnings_BodiesWithSameFlatPatternFeature_Description")>
		BodiesWithSameFlatPatternFeature = &H4000
		<Description("TopsWorksWarnings_LibFeaturesNotSuppressed_Description")>
		LibFeaturesNotSuppressed = &H8000
	End Enum

	''' <summary>
	''' Writes one heading line, then one indented line per set bit, in the order of the checks
	''' below rather than numeric order. Bits with no check, such as &amp;H10000, produce no line.
	''' Example: Warnings = &amp;H1001 logs the heading, the OneOrMoreBendsWithoutToPsBend4Attribute
	''' text and the BendAllowanceIsReadOnly text.
	''' </summary>
	Public Sub PrintTopsWorksWarnings(context As IRunContext, Warnings As Long)
		' The heading is logged unconditionally, even for a mask with no known bit set, so callers
		' check for a nonzero mask first.
		context.Log(IRunContext.LogLevel.Warning, Language.Global_Warnings_DisplayName)
		' Warnings is a Long and the Integer flag widens to Long for And. The result is the flag
		' value if that bit is set and 0 otherwise, so > 0 tests one bit. Example: Warnings = &H6
		' passes the &H2 and &H4 checks and fails this &H1 check.
		If (Warnings And CInt(TopsWorksWarnings.OneOrMoreBendsWithoutToPsBend4Attribute)) > 0 Then
			context.Log(IRunContext.LogLevel.Warning, "   " & GetEnumDescription(TopsWorksWarnings.OneOrMoreBendsWithoutToPsBend4Attribute))
		End If

		If (Warnings And CInt(TopsWorksWarnings.OneOrMoreBendsWithoutProvidedShoulBeValues)) > 0 Then
			context.Log(IRunContext.LogLevel.Warning, "   " & GetEnumDescription(TopsWorksWarnings.OneOrMoreBendsWithoutProvidedShoulBeValues))
		End If

		If (Warnings And CInt(TopsWorksWarnings.OneOrMoreBendsWithoutActualValuesEqualToShouldBeValues)) > 0 Then
			context.Log(IRunContext.LogLevel.Warning, "   " & GetEnumDescription(TopsWorksWarnings.OneOrMoreBendsWithoutActualValuesEqualToShouldBeValues))
		End If

		If (Warnings And CInt(TopsWorksWarnings.OneOrMoreEdgeFlangesWithBendOutsideFlangePosition)) > 0 Then
			context.Log(IRunContext.LogLevel.Warning, "   " & GetEnumDescription(TopsWorksWarnings.OneOrMoreEdgeFlangesWithBendOutsideFlangePosition))
		End If

		If (Warnings And CInt(TopsWorksWarnings.BodiesWithoutToPs4Attribute)) > 0 Then
			context.Log(IRunContext.LogLevel.Warning, "   " & GetEnumDescription(TopsWorksWarnings.BodiesWithoutToPs4Attribute))
		End If

		If (Warnings And CInt(TopsWorksWarnings.BodiesHaveOnlyOlderToPsAttribute)) > 0 Then
			context.Log(IRunContext.LogLevel.Warning, "   " & GetEnumDescription(TopsWorksWarnings.BodiesHaveOnlyOlderToPsAttribute))
		End If

		If (Warnings And CInt(TopsWorksWarnings.BendsWithoutBendlines)) > 0 Then
			context.Log(IRunContext.LogLevel.Warning, "   " & GetEnumDescription(TopsWorksWarnings.BendsWithoutBendlines))
		End If

		If (Warnings And CInt(TopsWorksWarnings.ContoursWithMultipleAttributes)) > 0 Then
			context.Log(IRunContext.LogLevel.Warning, "   " & GetEnumDescription(TopsWorksWarnings.ContoursWithMultipleAttributes))
		End If

		If (Warnings And CInt(TopsWorksWarnings.PartIsFrozen)) > 0 Then
			context.Log(IRunContext.LogLevel.Warning, "   " & GetEnumDescription(TopsWorksWarnings.PartIsFrozen))
		End If

		If (Warnings And CInt(TopsWorksWarnings.PartHasNonexistendGrainEdge)) > 0 Then
			context.Log(IRunContext.LogLevel.Warning, "   " & GetEnumDescription(TopsWorksWarnings.PartHasNonexistendGrainEdge))
		End If

		If (Warnings And CInt(TopsWorksWarnings.BendParameterNotAvailable)) > 0 Then
			context.Log(IRunContext.LogLevel.Warning, "   " & GetEnumDescription(TopsWorksWarnings.BendParameterNotAvailable))
		End If

		' From here on the flags belong to the group marked as light warnings in the enum, but
		' they are logged at the same Warning level as the rest.
		If (Warnings And CInt(TopsWorksWarnings.PrefferedToolGroupNotAvailable)) > 0 Then
			context.Log(IRunContext.LogLevel.Warning, "   " & GetEnumDescription(TopsWorksWarnings.PrefferedToolGroupNotAvailable))
		End If

		If (Warnings And CInt(TopsWorksWarnings.BendAllowanceIsReadOnly)) > 0 Then
			context.Log(IRunContext.LogLevel.Warning, "   " & GetEnumDescription(TopsWorksWarnings.BendAllowanceIsReadOnly))
		End If


		If (Warnings And CInt(TopsWorksWarnings.PrefferedToolGroupAvailableNotFound)) > 0 Then
			context.Log(IRunContext.LogLevel.Warning, "   " & GetEnumDescription(TopsWorksWarnings.PrefferedToolGroupAvailableNotFound))
		End If

		If (Warnings And CInt(TopsWorksWarnings.BodiesWithSameFlatPatternFeature)) > 0 Then
			context.Log(IRunContext.LogLevel.Warning, "   " & GetEnumDescription(TopsWorksWarnings.BodiesWithSameFlatPatternFeature))
		End If

		' &H8000 is the highest bit checked. As an Integer literal it is the positive value 32768,
		' so the > 0 test works for it just as for the lower bits.
		If (Warnings And CInt(TopsWorksWarnings.LibFeaturesNotSuppressed)) > 0 Then
			context.Log(IRunContext.LogLevel.Warning, "   " & GetEnumDescription(TopsWorksWarnings.LibFeaturesNotSuppressed))
		End If
	End Sub
End Module
