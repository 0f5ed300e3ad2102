' Pairs a node name with the XML parameter that is checked for it.
Namespace ERP
Friend Interface IParameterToCheck
    ReadOnly Property NodeName As String
    ReadOnly Property Parameter As IXmlParameter
End Interface
End Namespace
