' Stand-in for the DraftSight automation library's enumerations: the members the project uses.
Public Enum dsDocumentOpenOption_e
    dsDocumentOpenNormal
    dsDocumentOpenReadOnly
End Enum
Public Enum dsEncoding_e
    dsEncodingDefault
End Enum
Public Enum dsDocumentSaveError_e
    dsDocumentSave_Succeeded
    dsDocumentSave_ReadOnly
End Enum
Public Enum dsScaleUnit_e
    dsScaleUnitNoScale
End Enum
Public Enum dsZoomRange_e
    dsZoomSelection
End Enum
Public Enum dsViewDisplayStyle_e
    dsViewHidden
End Enum
Public Enum dsPrintRange_e
    dsPrintRangeWindow
End Enum
Public Enum dsStandardPrintScale_e
    dsStandardPrintScaleMaxGeometry
End Enum
Public Enum dsPrintOrientation_e
    dsPrintOrientationPortrait
    dsPrintOrientationLandscape
End Enum
Public Enum dsGetCommandOptionResult_e
    dsGetCommandOptionResult_Succeeded
End Enum
Public Enum dsCommandOptionPoint2d_e
    dsCmdOptLowerLeft
    dsCmdOptUpperRight
End Enum
