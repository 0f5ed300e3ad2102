''' <summary>
''' Column names for task, row, parent and child GUIDs used by the XML import and export, plus an
''' attribute name and value for parent-child rows.
''' </summary>
Module Util

    Public Const CDpsTaskId As String = "GUID"
    Public Const CDpsGuid As String = "DPSGUID"
    Public Const CDpsGuidChild As String = "DPSGUIDChild"
    Public Const CDpsGuidParent As String = "DPSGUIDParent"

    Public Const CParentChildSwoodXmlAttribute As String = "Attribute01"
    Public Const CParentChildSwoodXmlValue As String = "<SWOOD-XML>"

End Module
