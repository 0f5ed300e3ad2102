' Enumerates the value types a document property can be written as; each member's Description
' holds a resource key for its label, and Unbekannt takes the zero value.
Imports System.ComponentModel


Public Enum CustomPropertyType
    <Description("DocumentManager_CustomPropertyType_Enum_Integer")> Ganzzahl = 3
    <Description("DocumentManager_CustomPropertyType_Enum_Double")> Kommazahl = 5
    <Description("DocumentManager_CustomPropertyType_Enum_Date")> Datum = 64
    <Description("DocumentManager_CustomPropertyType_Enum_Text")> Text = 30
    <Description("DocumentManager_CustomPropertyType_Enum_Unknown")> Unbekannt = 0
    <Description("DocumentManager_CustomPropertyType_Enum_YesNo")> JaNein = 11
End Enum
