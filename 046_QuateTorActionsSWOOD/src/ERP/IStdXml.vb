' Declares an XML reader: Init hands it an XML document, two of its elements and a root node name.
' ReadNode takes a type, an element and an XPath string, and two checks cover parameters and,
' given two DataTables, columns.
Imports System.Xml

Namespace ERP
Friend Interface IStdXml
    Sub Init(xmlDoc As XmlDocument, xmlRoot As XmlElement, xmlErpStd As XmlElement, xmlRootNode As String)
    Sub ReadNode(typ As IXmlType, mainNode As XmlElement, xpath As String)
    Sub CheckParametersExistsForPre()
    Sub CheckColumnsExistsForPre(dtMetaData As DataTable, dtParentChild As DataTable)

    ReadOnly Property MetaData As IXmlMetaData
    ReadOnly Property ParentChild As IXmlParentChild
    ReadOnly Property ZeilentypProjektdaten As String
    ReadOnly Property ZeilentypPositionsdaten As String
    ReadOnly Property ZeilentypTeiledaten As String
    ReadOnly Property ZeilentypTeiledatenKante As String
    ReadOnly Property ZeilentypTeiledatenTraeger As String

End Interface
End Namespace
