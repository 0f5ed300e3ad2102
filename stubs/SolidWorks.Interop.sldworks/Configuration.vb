' Stand-in for the CAD host's configuration and configuration manager
' (SolidWorks.Interop.sldworks Configuration, ConfigurationManager): a <Configuration> element of the document.
Namespace SolidWorks.Interop.sldworks

    Partial Public Interface Configuration
        Property Name As String
        ReadOnly Property CustomPropertyManager As CustomPropertyManager
    End Interface

    Partial Public Class ConfigurationClass
        Implements Configuration

        Private ReadOnly _doc As ModelDoc2Class
        Private ReadOnly _xml As XElement

        Friend Sub New(doc As ModelDoc2Class, xml As XElement)
            _doc = doc
            _xml = xml
        End Sub

        Public Property Name As String Implements Configuration.Name
            Get
                Return _xml.Attribute("Name").Value
            End Get
            Set(value As String)
                If _doc.Xml.Attribute("ActiveConfiguration")?.Value = Name Then _doc.Xml.SetAttributeValue("ActiveConfiguration", value)
                _xml.SetAttributeValue("Name", value)
                _doc.Touch()
            End Set
        End Property

        Public ReadOnly Property CustomPropertyManager As CustomPropertyManager Implements Configuration.CustomPropertyManager
            Get
                Return New CustomPropertyManagerClass(_doc, _xml)
            End Get
        End Property

    End Class

    Partial Public Interface ConfigurationManager
        ReadOnly Property ActiveConfiguration As Configuration
    End Interface

    Partial Public Class ConfigurationManagerClass
        Implements ConfigurationManager

        Private ReadOnly _doc As ModelDoc2Class

        Friend Sub New(doc As ModelDoc2Class)
            _doc = doc
        End Sub

        Public ReadOnly Property ActiveConfiguration As Configuration Implements ConfigurationManager.ActiveConfiguration
            Get
                Return _doc.GetActiveConfiguration()
            End Get
        End Property

    End Class

End Namespace
