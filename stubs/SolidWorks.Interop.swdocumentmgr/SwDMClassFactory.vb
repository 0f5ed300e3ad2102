' Stand-in for the Document Manager's class factory (SolidWorks.Interop.swdocumentmgr SwDMClassFactory).
' The Document Manager is licensed by key; this stand-in knows no valid key, so GetApplication refuses
' every key (gives Nothing), as the real factory does for an invalid one.
Imports System.Runtime.InteropServices

Namespace SolidWorks.Interop.swdocumentmgr

    Public Enum SwDmDocumentType
        swDmDocumentUnknown = 0
        swDmDocumentPart = 1
        swDmDocumentAssembly = 2
        swDmDocumentDrawing = 3
    End Enum

    Public Enum SwDmDocumentOpenError
        swDmDocumentOpenErrorNone = 0
        swDmDocumentOpenErrorFail = 1
        swDmDocumentOpenErrorNonSW = 2
        swDmDocumentOpenErrorFileNotFound = 3
        swDmDocumentOpenErrorFileReadOnly = 4
        swDmDocumentOpenErrorNoLicense = 5
        swDmDocumentOpenErrorFutureVersion = 6
    End Enum

    Public Enum SwDmCustomInfoType
        swDmCustomInfoUnknown = 0
        swDmCustomInfoNumber = 3
        swDmCustomInfoDouble = 5
        swDmCustomInfoYesOrNo = 11
        swDmCustomInfoText = 30
        swDmCustomInfoDate = 64
    End Enum

    Public Enum SwDmDocumentSaveError
        swDmDocumentSaveErrorNone = 0
        swDmDocumentSaveErrorFail = 1
        swDmDocumentSaveErrorReadOnly = 2
    End Enum

    Partial Public Interface ISwDMClassFactory
        Function GetApplication(LicenseKey As String) As SwDMApplication
    End Interface

    Partial Public Interface SwDMClassFactory
        Inherits ISwDMClassFactory
    End Interface

    <ProgId("SwDocumentMgr.SwDMClassFactory"), ComVisible(True)>
    Partial Public Class SwDMClassFactoryClass
        Implements SwDMClassFactory

        ''' <summary>No key is valid for the stand-in: the licence check refuses.</summary>
        Public Function GetApplication(LicenseKey As String) As SwDMApplication Implements ISwDMClassFactory.GetApplication
            Return Nothing
        End Function

    End Class

End Namespace
