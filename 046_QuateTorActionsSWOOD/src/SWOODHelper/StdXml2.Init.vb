Namespace SWOODHelper
    Partial Friend MustInherit Class StdXml2

        ''' <summary>Reads the output node of the given type and NAME; each output reads its own sections.</summary>
        Friend MustOverride Sub Init(xmlDoc As Xml.XmlDocument, nodeErp As Xml.XmlElement)

    End Class
End Namespace
