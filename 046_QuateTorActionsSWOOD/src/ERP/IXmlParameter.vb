' One parameter definition: name, target table and field, required flag, default, format, options,
' type name and id, and node name.
Namespace ERP
Friend Interface IXmlParameter

    Property Name As String
    Property Table As String
    Property Field As String
    Property Required As Boolean
    Property Defaultvalue As String
    Property Format As String
    Property Options As String
    Property TypeName As String
    Property TypeId As String

    Property NodeName As String
End Interface
End Namespace
