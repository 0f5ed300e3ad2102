' Stand-in for the CAD host's constant library (SolidWorks.Interop.swconst):
' the enumerations the project's code names, with the host's numbering where the code relies on it.
Namespace SolidWorks.Interop.swconst

    Public Enum swDocumentTypes_e
        swDocNONE = 0
        swDocPART = 1
        swDocASSEMBLY = 2
        swDocDRAWING = 3
        swDocSDM = 4
        swDocLAYOUT = 5
        swDocIMPORTED_PART = 6
        swDocIMPORTED_ASSEMBLY = 7
    End Enum

    Public Enum swDocTemplateTypes_e
        swDocTemplateTypeNONE = 0
        swDocTemplateTypePART = 1
        swDocTemplateTypeASSEMBLY = 2
        swDocTemplateTypeDRAWING = 3
    End Enum

    Public Enum swSaveAsOptions_e
        swSaveAsOptions_Silent = 1
        swSaveAsOptions_Copy = 2
        swSaveAsOptions_SaveReferenced = 4
        swSaveAsOptions_AvoidRebuildOnSave = 8
        swSaveAsOptions_UpdateInactiveViews = 16
        swSaveAsOptions_DetachedDrawing = 128
    End Enum

    Public Enum swSaveAsVersion_e
        swSaveAsCurrentVersion = 0
    End Enum

    Public Enum swFileSaveError_e
        swGenericSaveError = 1
        swFileNameEmpty = 4096
    End Enum

    Public Enum swFileLoadError_e
        swGenericError = 1
        swFileNotFoundError = 2
        swInvalidFileTypeError = 1024
    End Enum

    Public Enum swFileLoadWarning_e
        swFileLoadWarning_AlreadyOpen = 128
    End Enum

    Public Enum swOpenDocOptions_e
        swOpenDocOptions_Silent = 1
        swOpenDocOptions_ReadOnly = 2
        swOpenDocOptions_ViewOnly = 4
    End Enum

    Public Enum swRunMacroOption_e
        swRunMacroDefault = 0
        swRunMacroUnloadAfterRun = 1
    End Enum

    Public Enum swRunMacroError_e
        swRunMacroError_InvalidArg = 1
        swRunMacroError_MacrosAreDisabled = 2
        swRunMacroError_NotInDesignMode = 3
        swRunMacroError_OnlyCodeModules = 4
        swRunMacroError_OutOfMemory = 5
        swRunMacroError_InvalidProcname = 6
        swRunMacroError_InvalidPropertyType = 7
        swRunMacroError_SuborFuncExpected = 8
        swRunMacroError_BadParms = 9
        swRunMacroError_BadVarType = 10
        swRunMacroError_UserInterrupt = 11
        swRunMacroError_Exception = 12
        swRunMacroError_OverFlow = 13
        swRunMacroError_TypeMismatch = 14
        swRunMacroError_ParmNotOptional = 15
        swRunMacroError_UnknownLCID = 16
        swRunMacroError_Busy = 17
        swRunMacroError_ConnectionTerminated = 18
        swRunMacroError_CallRejected = 19
        swRunMacroError_CallFailed = 20
        swRunMacroError_Zombied = 21
        swRunMacroError_Invalidindex = 22
        swRunMacroError_NoPermission = 23
        swRunMacroError_Reverted = 24
        swRunMacroError_TooManyOpenFiles = 25
        swRunMacroError_DiskError = 26
        swRunMacroError_CantSave = 27
        swRunMacroError_OpenFileFailed = 28
    End Enum

    Public Enum swTiffCompressionScheme_e
        swTiffUncompressed = 0
        swTiffPackbitsCompression = 1
        swTiffGroup4FaxCompression = 2
    End Enum

    Public Enum swTiffImageType_e
        swTiffImageBlackAndWhite = 0
        swTiffImageRGB = 1
    End Enum

    Public Enum swUserPreferenceIntegerValue_e
        swTiffScreenOrPrintCapture = 91
        swTiffImageType = 92
        swTiffCompressionScheme = 93
        swTiffPrintDPI = 94
        swTiffPrintPaperSize = 95
        swTiffPrintScaleFactor = 96
    End Enum

    Public Enum swUserPreferenceDoubleValue_e
        swTiffPrintDrawingPaperHeight = 20
        swTiffPrintDrawingPaperWidth = 21
    End Enum

    Public Enum swCustomInfoType_e
        swCustomInfoUnknown = 0
        swCustomInfoNumber = 3
        swCustomInfoDouble = 5
        swCustomInfoYesOrNo = 11
        swCustomInfoText = 30
        swCustomInfoDate = 64
    End Enum

    Public Enum swCustomInfoAddResult_e
        swCustomInfoAdd_AddedOrChanged = 0
        swCustomInfoAdd_ReplaceValue = 1
        swCustomInfoAdd_DeleteAndAdd = 2
    End Enum

    Public Enum swFeatureError_e
        swFeatureErrorNone = 0
        swFeatureErrorUnknown = 1
    End Enum

    Public Enum swComponentSuppressionState_e
        swComponentSuppressed = 0
        swComponentLightweight = 1
        swComponentFullyResolved = 2
        swComponentResolved = 3
        swComponentFullyLightweight = 4
    End Enum

    ''' <summary>
    ''' Only three selection types are named here, while the host's enumeration names many more, so
    ''' a selection type the host reports outside these has no member in this stub.
    ''' </summary>
    Public Enum swSelectType_e
        swSelNOTHING = 0
        swSelCOMPONENTS = 20
        swSelANNOTATIONTABLES = 98
    End Enum

    Public Enum swBomType_e
        swBomType_PartsOnly = 1
        swBomType_TopLevelOnly = 2
        swBomType_Indented = 3
    End Enum

    Public Enum swNumberingType_e
        swNumberingType_None = 0
        swNumberingType_Detailed = 1
        swNumberingType_Flat = 2
        swIndentedBOMNotSet = 3
    End Enum

    Public Enum swDeleteSelectionOptions_e
        swDelete_Absorbed = 1
        swDelete_Children = 2
    End Enum

    Public Enum swLoadAddinError_e
        swSuccess = 0
        swAddinNotLoaded = 1
        swAddinAlreadyLoaded = 2
    End Enum

    Public Enum swDestroyNotifyType_e
        swDestroyNotifyDestroy = 0
        swDestroyNotifyHidden = 1
    End Enum

    Public Enum swFileSaveTypes_e
        swFileSave = 0
        swFileSaveAs = 1
        swFileSaveAsCopy = 2
        swFileSaveAsCopyAndOpen = 3
    End Enum

    Public Enum swCommandItemType_e
        swMenuItem = 1
        swToolbarItem = 2
    End Enum

    Public Enum swCommandTabButtonTextDisplay_e
        swCommandTabButton_NoText = 0
        swCommandTabButton_TextBelow = 1
        swCommandTabButton_TextHorizontal = 2
    End Enum

    Public Enum swCreateCommandGroupErrors
        swCreateCommandGroup_Success = 0
        swCreateCommandGroup_Failed = 1
        swCreateCommandGroup_IdAlreadyExists = 2
        swCreateCommandGroup_InvalidArgs = 3
    End Enum

End Namespace
