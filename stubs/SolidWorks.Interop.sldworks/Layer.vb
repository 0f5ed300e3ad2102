' Stand-in for the CAD host's layers (SolidWorks.Interop.sldworks LayerMgr, Layer): <Layer Name Visible/> elements.
Namespace SolidWorks.Interop.sldworks

    Partial Public Interface LayerMgr
        Function GetLayer(Name As String) As Object
        Function GetLayerList() As Object
    End Interface

    Partial Public Class LayerMgrClass
        Implements LayerMgr

        Private ReadOnly _doc As ModelDoc2Class

        Friend Sub New(doc As ModelDoc2Class)
            _doc = doc
        End Sub

        Public Function GetLayer(Name As String) As Object Implements LayerMgr.GetLayer
            Dim e = _doc.Xml.Elements("Layer").FirstOrDefault(Function(l) String.Equals(l.Attribute("Name")?.Value, Name, StringComparison.OrdinalIgnoreCase))
            Return If(e Is Nothing, Nothing, New LayerClass(_doc, e))
        End Function

        Public Function GetLayerList() As Object Implements LayerMgr.GetLayerList
            Return _doc.Xml.Elements("Layer").Select(Function(l) l.Attribute("Name").Value).ToArray()
        End Function

    End Class

    Partial Public Interface Layer
        ReadOnly Property Name As String
        Property Visible As Boolean
    End Interface

    Partial Public Class LayerClass
        Implements Layer

        Private ReadOnly _doc As ModelDoc2Class
        Private ReadOnly _xml As XElement

        Friend Sub New(doc As ModelDoc2Class, xml As XElement)
            _doc = doc
            _xml = xml
        End Sub

        Public ReadOnly Property Name As String Implements Layer.Name
            Get
                Return _xml.Attribute("Name").Value
            End Get
        End Property

        Public Property Visible As Boolean Implements Layer.Visible
            Get
                Return _xml.Attribute("Visible")?.Value <> "false"
            End Get
            Set(value As Boolean)
                _xml.SetAttributeValue("Visible", If(value, "true", "false"))
                _doc.Touch()
            End Set
        End Property

    End Class

End Namespace
