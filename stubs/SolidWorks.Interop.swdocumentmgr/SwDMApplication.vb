' Stand-in for the Document Manager application (SolidWorks.Interop.swdocumentmgr SwDMApplication):
' opens the CAD host stand-in's document files (see its ModelDoc2: an XML <Document>). Only a licensed
' class factory hands one out, which the stand-in's never does.
Namespace SolidWorks.Interop.swdocumentmgr

    Partial Public Interface SwDMApplication
        Function GetLatestSupportedFileVersion() As Integer
        Function GetSearchOptionObject() As SwDMSearchOption
        Function GetDocument(FullPathName As String, docType As SwDmDocumentType, allowReadOnly As Boolean, ByRef result As SwDmDocumentOpenError) As SwDMDocument
    End Interface

    Partial Public Interface SwDMSearchOption
    End Interface

    Partial Public Class SwDMSearchOptionClass
        Implements SwDMSearchOption
    End Class

    Partial Public Class SwDMApplicationClass
        Implements SwDMApplication

        Friend Sub New()
        End Sub

        Public Function GetLatestSupportedFileVersion() As Integer Implements SwDMApplication.GetLatestSupportedFileVersion
            ' This stub always returns 17000, whereas the Document Manager reports the latest file
            ' version that its own installed release supports.
            Return 17000
        End Function

        Public Function GetSearchOptionObject() As SwDMSearchOption Implements SwDMApplication.GetSearchOptionObject
            Return New SwDMSearchOptionClass()
        End Function

        ''' <summary>
        ''' docType is ignored here, so any file whose root element is &lt;Document&gt; opens as
        ''' whatever type is asked for; the Document Manager instead reads the host's own file
        ''' format.
        ''' </summary>
        Public Function GetDocument(FullPathName As String, docType As SwDmDocumentType, allowReadOnly As Boolean, ByRef result As SwDmDocumentOpenError) As SwDMDocument Implements SwDMApplication.GetDocument
            If Not IO.File.Exists(FullPathName) Then
                result = SwDmDocumentOpenError.swDmDocumentOpenErrorFileNotFound
                Return Nothing
            End If
            Dim xml As XElement
            Try
                xml = XElement.Load(FullPathName)
            Catch ex As Exception
                xml = Nothing
            End Try
            If xml Is Nothing OrElse xml.Name.LocalName <> "Document" Then
                result = SwDmDocumentOpenError.swDmDocumentOpenErrorNonSW
                Return Nothing
            End If
            If Not allowReadOnly AndAlso (IO.File.GetAttributes(FullPathName) And IO.FileAttributes.ReadOnly) <> 0 Then
                result = SwDmDocumentOpenError.swDmDocumentOpenErrorFileReadOnly
                Return Nothing
            End If
            result = SwDmDocumentOpenError.swDmDocumentOpenErrorNone
            Return New SwDMDocumentClass(FullPathName, xml, allowReadOnly)
        End Function

    End Class

End Namespace
