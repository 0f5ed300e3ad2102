' Stand-in for the CAD host's part document (SolidWorks.Interop.sldworks PartDoc).
Imports SolidWorks.Interop.swconst

Namespace SolidWorks.Interop.sldworks

    Partial Public Interface PartDoc
        Inherits DocEvents
    End Interface

    Partial Public Class PartDocClass
        Inherits ModelDoc2Class
        Implements PartDoc

        Friend Sub New(app As SldWorksClass, xml As XElement, path As String)
            MyBase.New(app, xml, path)
        End Sub

        Public Overrides Function [GetType]() As Integer
            Return swDocumentTypes_e.swDocPART
        End Function

    End Class

End Namespace
