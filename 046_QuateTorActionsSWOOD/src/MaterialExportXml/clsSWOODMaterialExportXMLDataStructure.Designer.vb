Namespace MaterialExportXml
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.eficad.com//SWOODMat"),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.eficad.com//SWOODMat", IsNullable:=false)>  _
Public Enum AdditionalShapeAllowedEdges_e
    
    None
    
    All
    
    AllStraight
    
    Stock
End Enum

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.eficad.com//SWOODMat"),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.eficad.com//SWOODMat", IsNullable:=false)>  _
Public Enum AdditionalShapeAllowedStockEdges_e
    
    None
    
    Back
    
    Front
    
    Right
    
    Left
    
    All
End Enum

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.eficad.com//SWOODMat"),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.eficad.com//SWOODMat", IsNullable:=false)>  _
Public Enum AdditionalShapePosition_e
    
    Top
    
    Bottom
    
    Center
End Enum

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.eficad.com//SWOODMat"),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.eficad.com//SWOODMat", IsNullable:=false)>  _
Public Enum AdditionalShapeType_e
    
    ProfileRemovedByEdgebander
End Enum

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.eficad.com//SWOODMat"),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.eficad.com//SWOODMat", IsNullable:=false)>  _
Public Enum AdditionalShape_NotAllowedEdgeBehavior_e
    
    None
    
    ProcessWarning
    
    ProcessError
End Enum

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.eficad.com//SWOODMat"),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.eficad.com//SWOODMat", IsNullable:=false)>  _
Public Enum BoardType_e
    
    Panel
    
    Scrap
End Enum

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.eficad.com//SWOODMat"),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.eficad.com//SWOODMat", IsNullable:=false)>  _
Public Enum CostingType_e
    
    Volume
    
    Surface
    
    Linear
    
    Unitary
End Enum

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.eficad.com//SWOODMat"),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.eficad.com//SWOODMat", IsNullable:=false)>  _
Public Enum GrainDirection_e
    
    None
    
    Horizontal
    
    Vertical
End Enum

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.eficad.com//SWOODMat"),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.eficad.com//SWOODMat", IsNullable:=false)>  _
Public Enum LayerType_e
    
    Simple
    
    Frame
End Enum

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.eficad.com//SWOODMat"),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.eficad.com//SWOODMat", IsNullable:=false)>  _
Public Enum MaterialType_e
    
    MainPanel
    
    Laminate
    
    Compound
End Enum

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.eficad.com//SWOODMat"),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.eficad.com//SWOODMat", IsNullable:=false)>  _
Public Enum NestingCorner_e
    
    Lower_Left
    
    Lower_Right
    
    Upper_Left
    
    Upper_Right
End Enum

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.eficad.com//SWOODMat"),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.eficad.com//SWOODMat", IsNullable:=false)>  _
Public Enum NestingDirection_e
    
    X
    
    Y
End Enum
End Namespace
