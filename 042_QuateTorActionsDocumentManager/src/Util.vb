' Wraps the SOLIDWORKS Document Manager API: the constructor obtains an SwDMApplication once and
' keeps it in DocMgr, which GetDocument then uses to open files. GetDocumentType maps a file
' extension to a Document Manager document type, which GetDocument needs before it can call the
' API. Failures to create the application or to open a file become exceptions with localized text.
Imports System.Runtime.InteropServices.Marshal
Imports SwDocumentMgr = SolidWorks.Interop.swdocumentmgr


Public Class Util
    ''' <summary>
    ''' Set by the constructor; GetDocument relies on it being non-Nothing.
    ''' </summary>
    Public Property DocMgr As SwDocumentMgr.SwDMApplication
    Public Sub New()
        DocMgr = GetDocMgr()
    End Sub

    Private Function GetDocMgr() As SwDocumentMgr.SwDMApplication
        Dim docClassFactory As SwDocumentMgr.SwDMClassFactory
        ' The class factory is created late-bound from its COM ProgID, so a missing registration
        ' fails here at run time.
        docClassFactory = CType(CreateObject("SwDocumentMgr.SwDMClassFactory"), SwDocumentMgr.SwDMClassFactory)
        Dim oDocMgr As SwDocumentMgr.SwDMApplication
        oDocMgr = docClassFactory.GetApplication("YOUR_DOCUMENT_MANAGER_LICENSE_KEY") 'DMK
        If oDocMgr IsNot Nothing Then
            ' Zur Kompatibilität des DocMgr zur SolidWorks-Version den richtigen DMK finden
            If oDocMgr.GetLatestSupportedFileVersion() > 7000 Then
                ' When the latest supported file version exceeds 7000, a second application is
                ' requested with a key derived from that version, and it replaces the first one as
                ' the return value.
                oDocMgr = docClassFactory.GetApplication(SOLROTIA.FrameWork.Common.Tools.GetDokumentManagerKey(oDocMgr.GetLatestSupportedFileVersion(), "YOUR_KEY_PASSWORD"))
            End If
        Else
            ' Only a Nothing from the first GetApplication call reaches this throw.
            Throw New NullReferenceException(My.Resources.Language.Util_NoDocMgrObject)
        End If
        Return oDocMgr
    End Function

    Public Function GetDocumentType(ByVal filePath As String) As SolidWorks.Interop.swdocumentmgr.SwDmDocumentType
        Dim ret As SolidWorks.Interop.swdocumentmgr.SwDmDocumentType
        ' ToUpper makes the match case-insensitive: "Bracket.sldprt" gives ".SLDPRT" and a part,
        ' while a name without an extension gives an empty string and falls to unknown.
        Select Case IO.Path.GetExtension(filePath).ToUpper
            Case ".SLDASM" : ret = SwDocumentMgr.SwDmDocumentType.swDmDocumentAssembly
            Case ".SLDPRT" : ret = SwDocumentMgr.SwDmDocumentType.swDmDocumentPart
            Case ".SLDDRW" : ret = SwDocumentMgr.SwDmDocumentType.swDmDocumentDrawing
            Case ".SLDLFP" : ret = SwDocumentMgr.SwDmDocumentType.swDmDocumentPart
            Case Else : ret = SwDocumentMgr.SwDmDocumentType.swDmDocumentUnknown
        End Select
        Return ret
    End Function

    Public Function GetDocument(ByVal filePath As String, openDocReadOnly As Boolean) As SolidWorks.Interop.swdocumentmgr.SwDMDocument
        Dim docType = GetDocumentType(filePath)
        Dim oSearchOpt As SolidWorks.Interop.swdocumentmgr.SwDMSearchOption
        oSearchOpt = DocMgr.GetSearchOptionObject

        'Do not load references because of slow performance.

        If docType = SwDocumentMgr.SwDmDocumentType.swDmDocumentUnknown Then Return Nothing ' no solidworks file
        Dim errcode As SwDocumentMgr.SwDmDocumentOpenError
        ' errcode is filled by the API call and is only read when no document comes back.
        Dim doc As SolidWorks.Interop.swdocumentmgr.SwDMDocument = DocMgr.GetDocument(filePath, docType, openDocReadOnly, errcode)
        If doc Is Nothing Then
            Dim errmsg As String = [Enum].GetName(GetType(SolidWorks.Interop.swdocumentmgr.SwDmDocumentOpenError), errcode)
            If errmsg Is Nothing Then
                Select Case errcode
                    Case SwDocumentMgr.SwDmDocumentOpenError.swDmDocumentOpenErrorFileReadOnly : errmsg = "File is read only"
                    Case SwDocumentMgr.SwDmDocumentOpenError.swDmDocumentOpenErrorNoLicense : errmsg = "No SOLIDWORKS Document Manager API license"
                    Case SwDocumentMgr.SwDmDocumentOpenError.swDmDocumentOpenErrorNone
                    Case SwDocumentMgr.SwDmDocumentOpenError.swDmDocumentOpenErrorFutureVersion : errmsg = "File was created in a version of SOLIDWORKS more recent than the version attempting to open the file"
                End Select
            End If
            Throw New ApplicationException(String.Format(My.Resources.Language.ChangeReference_CouldNotOpenDocument & ": {0} {1}", errmsg, filePath))
        Else
            Return doc
        End If

    End Function
End Class
