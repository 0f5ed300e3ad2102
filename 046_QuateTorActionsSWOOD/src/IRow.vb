Public Interface ITempDbRow
    ReadOnly Property Id As String
    Default Property Item(propertyName As String) As String

End Interface

''' <summary>
''' A metadata row: its values by property name.
''' </summary>
Public Interface IMetaDataRow
    Inherits ITempDbRow
End Interface

''' <summary>
''' Links a metadata row to the metadata row of its parent.
''' </summary>
Public Interface IParentChildRow
    Inherits ITempDbRow
    ReadOnly Property MetaData As IMetaDataRow
    ReadOnly Property Parent As IMetaDataRow
End Interface
