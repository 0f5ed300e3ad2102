' Stand-in for the CAD host's assembly document (SolidWorks.Interop.sldworks AssemblyDoc):
' its components are the document's <Component> elements.
Imports SolidWorks.Interop.swconst

Namespace SolidWorks.Interop.sldworks

    Partial Public Interface AssemblyDoc
        Inherits DocEvents
        Function GetComponents(ToplevelOnly As Boolean) As Object
        Function GetComponentCount(ToplevelOnly As Boolean) As Integer
    End Interface

    Partial Public Class AssemblyDocClass
        Inherits ModelDoc2Class
        Implements AssemblyDoc

        Friend Sub New(app As SldWorksClass, xml As XElement, path As String)
            MyBase.New(app, xml, path)
        End Sub

        Public Overrides Function [GetType]() As Integer
            Return swDocumentTypes_e.swDocASSEMBLY
        End Function

        Friend Function ComponentElements(topLevelOnly As Boolean) As IEnumerable(Of XElement)
            Return If(topLevelOnly, Xml.Elements("Component"), Xml.Descendants("Component"))
        End Function

        Public Function GetComponents(ToplevelOnly As Boolean) As Object Implements AssemblyDoc.GetComponents
            Dim comps = ComponentElements(ToplevelOnly).Select(Function(e) CObj(New Component2Class(Me, e))).ToArray()
            Return If(comps.Length = 0, Nothing, comps)
        End Function

        Public Function GetComponentCount(ToplevelOnly As Boolean) As Integer Implements AssemblyDoc.GetComponentCount
            Return ComponentElements(ToplevelOnly).Count()
        End Function

    End Class

End Namespace
