' Stand-in for the CAD host's constant library (SolidWorks.Interop.swconst): the enumerations of the
' beta actions (pack and go, sheet formats).
Namespace SolidWorks.Interop.swconst

    Public Enum swPackAndGoSaveStatus_e
        swPackAndGoSave_Success = 0
        swPackAndGoSave_Failed = 1
    End Enum

    Public Enum swDwgPaperSizes_e
        swDwgPaperA4size = 6
        swDwgPaperA4sizeVertical = 7
        swDwgPaperA3size = 8
        swDwgPaperA2size = 9
        swDwgPaperA1size = 10
        swDwgPaperA0size = 11
        swDwgPapersUserDefined = 12
    End Enum

    Public Enum swDwgTemplateData_e
        swDwgTemplateCustom = 12
    End Enum

End Namespace
