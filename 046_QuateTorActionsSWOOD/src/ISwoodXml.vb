' Describes a reader for the file named by FileName. Load reads that file, and GetBomElements
' yields elements whose values are looked up by property name and which link to their parent.
Imports System.Collections.Generic

Public Interface ISwoodXml
    Property FileName As String
    Property MetaDataAlias As String
    Property ParentChildAlias As String


    ReadOnly Property BomElementPropertyNames As ICollection(Of String)
    Sub SetBomElementPropertyNames(propertyNames As IEnumerable(Of String))

    Sub Load()
    Function GetBomElements() As IEnumerable(Of ISwoodXmlBomElement)

End Interface

Public Interface ISwoodXmlBomElement
    ReadOnly Property Parent As ISwoodXmlBomElement
    Default ReadOnly Property Item(propertyName As String) As String
End Interface
